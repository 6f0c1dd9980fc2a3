' A WPF window for editing eight calendar colours. It loads each colour from My.Settings into a
' working field and paints the matching rectangle with it. Clicking a rectangle opens a Windows
' Forms colour picker and updates that rectangle and its field. Only the OK button writes the
' fields back to settings and saves them, so closing the window any other way leaves the stored
' colours unchanged.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes

Class TaghirRangHayTaghvim
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Field initializers have already run by this point, so each rectangle shows the stored
        ' setting as its starting colour.
        rectRangKhathayJodaKonandeh.Fill = New SolidColorBrush(RangKhathayJodaKonandeh)
        rectRangNevshtehEmrooz.Fill = New SolidColorBrush(RangNevshtehEmrooz)
        rectRangNevshtehTaghvim.Fill = New SolidColorBrush(RangNevshtehTaghvim)
        rectRangOnvanJary.Fill = New SolidColorBrush(RangOnvanJary)
        rectRangTatyl.Fill = New SolidColorBrush(RangTatyl)
        rectRangZaminehEmrooz.Fill = New SolidColorBrush(RangZaminehEmrooz)
        rectRangZaminehGheyrJary.Fill = New SolidColorBrush(RangZaminehGheyrJary)
        rectRangZaminehTaghvim.Fill = New SolidColorBrush(RangZaminehTaghvim)
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' These are working copies, read once when the window is created; edits stay here until OK is
    ''' clicked.
    ''' </summary>
    Dim RangKhathayJodaKonandeh As Color = My.Settings.RangKhathayJodaKonandeh
    Dim RangNevshtehEmrooz As Color = My.Settings.RangNevshtehEmrooz
    Dim RangNevshtehTaghvim As Color = My.Settings.RangNevshtehTaghvim
    Dim RangOnvanJary As Color = My.Settings.RangOnvanJary
    Dim RangTatyl As Color = My.Settings.RangTatyl
    Dim RangZaminehEmrooz As Color = My.Settings.RangZaminehEmrooz
    Dim RangZaminehGheyrJary As Color = My.Settings.RangZaminehGheyrJary
    Dim RangZaminehTaghvim As Color = My.Settings.RangZaminehTaghvim
    ''' <summary>
    ''' Uses whichever Rectangle raised the event, so one handler can serve all eight swatches.
    ''' </summary>
    Private Sub rectRang_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim sen As Rectangle = sender
        Dim rangdialogue As New System.Windows.Forms.ColorDialog
        ' If the user cancels, nothing changes.
        If rangdialogue.ShowDialog = Forms.DialogResult.OK Then
            ' Copies each ARGB channel to turn the Windows Forms colour into a WPF Color, then
            ' keeps it in Tag so the fill and the field below share one value.
            sen.Tag = Color.FromArgb(rangdialogue.Color.A, rangdialogue.Color.R, rangdialogue.Color.G, rangdialogue.Color.B)
            sen.Fill = New SolidColorBrush(sen.Tag)
            ' Picks the field by a substring of the rectangle's name: a rectangle named
            ' rectRangTatyl updates only RangTatyl. A rectangle whose name matches none of these
            ' gets a new fill, but no field or setting changes.
            If sen.Name.Contains("RangKhathayJodaKonandeh") Then
                RangKhathayJodaKonandeh = sen.Tag
            ElseIf sen.Name.Contains("RangNevshtehEmrooz") Then
                RangNevshtehEmrooz = sen.Tag
            ElseIf sen.Name.Contains("RangNevshtehTaghvim") Then
                RangNevshtehTaghvim = sen.Tag
            ElseIf sen.Name.Contains("RangOnvanJary") Then
                RangOnvanJary = sen.Tag
            ElseIf sen.Name.Contains("RangTatyl") Then
                RangTatyl = sen.Tag
            ElseIf sen.Name.Contains("RangZaminehEmrooz") Then
                RangZaminehEmrooz = sen.Tag
            ElseIf sen.Name.Contains("RangZaminehGheyrJary") Then
                RangZaminehGheyrJary = sen.Tag
            ElseIf sen.Name.Contains("RangZaminehTaghvim") Then
                RangZaminehTaghvim = sen.Tag
            End If
            sen = Nothing
        End If
        rangdialogue = Nothing
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        My.Settings.RangKhathayJodaKonandeh = RangKhathayJodaKonandeh
        My.Settings.RangNevshtehEmrooz = RangNevshtehEmrooz
        My.Settings.RangNevshtehTaghvim = RangNevshtehTaghvim
        My.Settings.RangOnvanJary = RangOnvanJary
        My.Settings.RangTatyl = RangTatyl
        My.Settings.RangZaminehEmrooz = RangZaminehEmrooz
        My.Settings.RangZaminehGheyrJary = RangZaminehGheyrJary
        My.Settings.RangZaminehTaghvim = RangZaminehTaghvim
        ' Save persists the values; setting the properties alone keeps them only for the current
        ' session.
        My.Settings.Save()
        ' After saving, the working fields are reset to the default Color.
        RangKhathayJodaKonandeh = New Color
        RangNevshtehEmrooz = New Color
        RangNevshtehTaghvim = New Color
        RangOnvanJary = New Color
        RangTatyl = New Color
        RangZaminehEmrooz = New Color
        RangZaminehGheyrJary = New Color
        RangZaminehTaghvim = New Color
        ' Setting DialogResult closes a window opened with ShowDialog and reports OK to the
        ' caller.
        DialogResult = True
    End Sub
End Class
