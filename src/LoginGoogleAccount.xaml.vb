' Shows and saves the Google account name and password kept in My.Settings. On load both fields
' are filled, the password through DataProtector.Decrypt; the save button stores the password
' through DataProtector.Encrypt and then persists the settings.
Imports System.Windows
Imports System.Windows.Input

Public Class LoginGoogleAccount

    Private Sub Login_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtNamKarbari.Text = My.Settings.NamKarbariHesabGoogle
        txtRamzOboor.Password = DataProtector.Decrypt(My.Settings.RamzHesabGoogle)
    End Sub

    Private Sub Login_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' Dragging anywhere on the window moves it.
        Me.DragMove()
    End Sub

    Private Sub btnZakhireh_Click(sender As Object, e As RoutedEventArgs) Handles btnZakhireh.Click
        My.Settings.NamKarbariHesabGoogle = txtNamKarbari.Text
        My.Settings.RamzHesabGoogle = DataProtector.Encrypt(txtRamzOboor.Password)
        My.Settings.Save()
        ' Closing with True tells the caller of ShowDialog that the settings were saved.
        DialogResult = True
    End Sub

    Private Sub txtNamKarbari_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtNamKarbari.GotFocus
        txtNamKarbari.SelectAll()
        SubVaFuncEshteraky.TaghirZaban(False)
    End Sub

    Private Sub txtRamzOboor_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtRamzOboor.GotFocus
        txtRamzOboor.SelectAll()
        SubVaFuncEshteraky.TaghirZaban(False)
    End Sub
     
End Class
