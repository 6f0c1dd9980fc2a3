' A pop-up window that, once loaded, places itself in the bottom-right corner of the screen work
' area, shows a caption for the selected prayer time and city from saved settings, and may play a
' chosen audio file. It closes through the exit button or through the media-ended handler.
Imports System.Windows
Imports System.Windows.Controls


Public Class NamayeshOwghatSharee

    Private Sub AmadehSazi()

        ' Only values 0 to 4 set a caption; any other value leaves the text as defined in markup.
        Select Case My.MySettings.Default.KodamOwghatSharee
            Case 0
                '   AzanSobh
                txtOwghatSharee.Text = String.Format("{0} {1} {2} {3}", "اذان", "صبح", "به افق", My.MySettings.Default.ShahrEntekhaby)
            Case 1
                '   TolooeAfabSobh
                txtOwghatSharee.Text = String.Format("{0} {1} {2}", "طلوع", "خورشید به افق", My.MySettings.Default.ShahrEntekhaby)
            Case 2
                '   AzanZohr
                txtOwghatSharee.Text = String.Format("{0} {1} {2} {3}", "اذان", "ظهر", "به افق", My.MySettings.Default.ShahrEntekhaby)
            Case 3
                '   GhoroobAfabZohor
                txtOwghatSharee.Text = String.Format("{0} {1} {2}", "غروب", "خورشید به افق", My.MySettings.Default.ShahrEntekhaby)
            Case 4
                '   AzanMaghreb
                txtOwghatSharee.Text = String.Format("{0} {1} {2} {3}", "اذان", "مغرب", "به افق", My.MySettings.Default.ShahrEntekhaby)
        End Select

        ' A value of "0" means no audio, and selections 1 and 3 never play audio; otherwise the
        ' setting is used as a file name under the relative Azan folder.
        If My.MySettings.Default.Azan <> "0" Then
            If My.MySettings.Default.KodamOwghatSharee = 1 Or My.MySettings.Default.KodamOwghatSharee = 3 Then ''  Tolooe Afab Sobh Or  ''  Ghorub Afab Zohr
            Else
                mediaElement1.Source = New Uri("./Azan/" & My.MySettings.Default.Azan,
                                                       UriKind.RelativeOrAbsolute)
                mediaElement1.Play()
            End If
        End If

    End Sub

    Private Sub NamayeshOwghatSharee_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' WorkArea excludes the taskbar, so with Right 1920 and Width 300, Left becomes 1620.
        Dim workingArea As System.Windows.Rect = SystemParameters.WorkArea
        Me.Left = workingArea.Right - Me.Width
        Me.Top = workingArea.Bottom - Me.Height
        Me.Tag = "Hast"

        AmadehSazi()

    End Sub

    Private Sub btnKhorooj_Click(sender As Object, e As RoutedEventArgs) Handles btnKhorooj.Click
        Close()
    End Sub

    Private Sub mediaElement1_MediaEnded_1(sender As Object, e As RoutedEventArgs)
        ' Closing here ends the window as soon as playback finishes.
        Me.Close()
    End Sub
End Class
