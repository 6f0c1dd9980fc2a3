' Stand-in for WPF's PresentationCore, built only for the tests: Mono has no WPF, and the app's
' settings class declares properties of type System.Windows.Media.Color, so loading My.Settings
' needs this type to resolve. It holds the four channels and nothing else.
Namespace System.Windows.Media
    Public Structure Color
        Public Property A As Byte
        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte
    End Structure
End Namespace
