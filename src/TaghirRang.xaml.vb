' Modal color picker: each change button opens a Windows Forms ColorDialog, stores the chosen
' color in a public field and previews it on btnPishNamayesh. The caller reads RangZamineh and
' RangNevshteh after ShowDialog returns True.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class TaghirRang
    Public RangZamineh As Color
    Public RangNevshteh As Color

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        ' In WPF, setting DialogResult on a window opened with ShowDialog closes it and returns
        ' this value to the caller.
        Me.DialogResult = True
    End Sub

    Private Sub btnLaghv_Click(sender As Object, e As RoutedEventArgs) Handles btnLaghv.Click
        Me.DialogResult = False
    End Sub

    Private Sub btnTaghirRangNevshteh_Click(sender As Object, e As RoutedEventArgs) Handles btnTaghirRangNevshteh.Click
        Dim cd As New System.Windows.Forms.ColorDialog
        If cd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Copies the ARGB channels because the dialog returns a System.Drawing.Color, which
            ' differs from the WPF Media Color.
            RangNevshteh = Color.FromArgb(cd.Color.A, cd.Color.R, cd.Color.G, cd.Color.B)
            btnPishNamayesh.Foreground = New SolidColorBrush(RangNevshteh)
        End If
        cd = Nothing
    End Sub

    Private Sub btnTaghirRangZamineh_Click(sender As Object, e As RoutedEventArgs) Handles btnTaghirRangZamineh.Click
        Dim cd As New System.Windows.Forms.ColorDialog
        If cd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            RangZamineh = Color.FromArgb(cd.Color.A, cd.Color.R, cd.Color.G, cd.Color.B)
            ' The preview shows this color as the button's border, not its background.
            btnPishNamayesh.BorderBrush = New SolidColorBrush(RangZamineh)
        End If
        cd = Nothing
    End Sub
End Class
