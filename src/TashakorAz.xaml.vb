' Shows a dialog whose text, tbmarquee, scrolls up through canMain without end, and imgHamy01
' opens a web page. The dialog closes with DialogResult False when it is deactivated, clicked or
' exited. Setting DialogResult throws when the window is not a shown dialog or is already closing,
' so each close swallows that error.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Public Class TashakorAz

    Private Sub TashakorAz_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        Try
            DialogResult = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnKhorooj_Click(sender As Object, e As RoutedEventArgs) Handles btnKhorooj.Click
        Try
            DialogResult = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TashakorAz_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        BottomToTopMarquee()
    End Sub

    Private Sub TashakorAz_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Try
            DialogResult = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BottomToTopMarquee()

        Dim rms As Double = canMain.ActualWidth - tbmarquee.ActualWidth
        tbmarquee.Margin = New Thickness(rms / 2, 0, 0, 0)

        Dim anim As New Animation.DoubleAnimation()
        ' Bottom goes from minus the text height, just below the canvas, to the canvas height,
        ' just past its top: text 200 high on a 400 canvas travels 600 units in 30 seconds.
        anim.From = tbmarquee.ActualHeight * -1
        anim.To = canMain.ActualHeight
        anim.RepeatBehavior = RepeatBehavior.Forever
        anim.Duration = New Duration(TimeSpan.Parse("0:0:30"))
        tbmarquee.BeginAnimation(Controls.Canvas.BottomProperty, anim)
    End Sub


    Private Sub imgHamy01_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles imgHamy01.MouseDown
        Try
            Process.Start("http://www.sponsor.example/")
        Catch ex As Exception
        End Try
    End Sub

End Class
