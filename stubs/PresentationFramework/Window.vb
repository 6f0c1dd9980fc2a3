' Stand-in for WPF's PresentationFramework, built only for the tests: Mono has no WPF, and My.Computer
' lives in a module whose My.Windows class takes System.Windows.Window as a type constraint, so the
' type must resolve before the logic that uses My.Computer can run. It is an empty class.
Namespace System.Windows
    Public Class Window
    End Class
End Namespace
