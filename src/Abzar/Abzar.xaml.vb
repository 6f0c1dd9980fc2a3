' Checking one of four radio buttons loads the matching tool page into AbzarFrame by a relative
' URI. When DOWNLOAD is not defined, pressing F1 inside the frame opens the help topic chosen by
' which page name appears in the frame's current content.
Imports System.Windows
Public Class Abzar

    Private Sub rbHesabgarHa_Checked(sender As Object, e As RoutedEventArgs) Handles rbHesabgarHa.Checked
        AbzarFrame.Navigate(New Uri("Abzar\HesabgarHa.xaml", UriKind.RelativeOrAbsolute))
    End Sub

    Private Sub rMoroorgarRokhdad_Checked(sender As Object, e As RoutedEventArgs) Handles rMoroorgarRokhdad.Checked
        AbzarFrame.Navigate(New Uri("Abzar\MoroorgarRokhdad.xaml", UriKind.RelativeOrAbsolute))
    End Sub

    Private Sub rOwghat_Checked(sender As Object, e As RoutedEventArgs) Handles rOwghat.Checked
        AbzarFrame.Navigate(New Uri("Abzar\Owghat.xaml", UriKind.RelativeOrAbsolute))
    End Sub

    Private Sub rPayamResan_Checked(sender As Object, e As RoutedEventArgs) Handles rPayamResan.Checked
        AbzarFrame.Navigate(New Uri("Abzar\PayamResan\PayamResan.xaml", UriKind.RelativeOrAbsolute))
    End Sub
#If Not DOWNLOAD Then
    Private Sub AbzarFrame_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles AbzarFrame.PreviewKeyDown
        If e.Key = Input.Key.F1 Then
            ' The content's string form is tested against each page name in turn, and the first
            ' match picks the topic passed to AvardanHelp.
            If AbzarFrame.Content.ToString.Contains("HesabgarHa") Then
                AvardanHelp("Topic_HesabgarHa.htm")

            ElseIf AbzarFrame.Content.ToString.Contains("MoroorgarRokhdad") Then
                AvardanHelp("Topic_MororgarRokhdad.htm")

            ElseIf AbzarFrame.Content.ToString.Contains("Owghat") Then
                AvardanHelp("Topic_OwghatSharee.htm")

            ElseIf AbzarFrame.Content.ToString.Contains("PayamResan") Then
                AvardanHelp("Topic_PayamResan.htm")

            End If
            ' F1 is marked handled even when no name matched, so it never reaches the hosted page;
            ' other keys pass through.
            e.Handled = True

        End If
    End Sub
#End If
End Class
