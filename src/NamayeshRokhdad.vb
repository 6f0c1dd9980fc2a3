Imports System.Windows.Media.Imaging
Public Class NamayeshRokhdad
    Inherits List(Of ItemNamyeshRokhdad)
End Class

Public Class ItemNamyeshRokhdad
    Public Property Onvan As String
    Public Property Tag As String = Nothing
    Public Property Aks As BitmapImage

    ''' <summary>
    ''' Keeps the passed BitmapImage reference itself; Tag may be Nothing.
    ''' </summary>
    Public Sub New(ByVal OnvanRokhdad As String, ByVal TagRokhdad As String, _
                   ByVal AksRokhdad As BitmapImage)
        Me.Onvan = OnvanRokhdad
        Me.Tag = TagRokhdad
        Me.Aks = AksRokhdad
    End Sub
End Class
