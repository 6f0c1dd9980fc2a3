Imports System.Windows.Media.Imaging
Public Class NamayeshRokhdad
    Inherits List(Of ItemNamyeshRokhdad)

    ''' <summary>
    ''' Loads an Item's Aks, a file name under .\Rokhdadha\Images\; Nothing when it has none.
    ''' The picture is read in full at once, so the file is not kept open.
    ''' </summary>
    Public Shared Function KhandanAks(ByVal Aks As String) As BitmapImage
        If String.IsNullOrEmpty(Aks) Then Return Nothing
        Dim mAks As New BitmapImage
        mAks.BeginInit()
        mAks.CacheOption = BitmapCacheOption.OnLoad
        mAks.UriSource = New Uri(IO.Path.GetFullPath(".\Rokhdadha\Images\" & Aks))
        mAks.EndInit()
        Return mAks
    End Function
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
