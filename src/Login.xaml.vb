Partial Public Class Login

    ''' <summary>
    ''' پر کردن اولیه ی فیلد های نام کاربری و رمز عبور
    ''' </summary>
    Private Sub Login_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        txtNamKarbari.Text = My.Settings.NamKarbariSMS
        txtRamzOboor.Password = My.Settings.RamzSMS
    End Sub

    ''' <summary>
    ''' درگ کردن پنجره
    ''' </summary>
    Private Sub Login_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    ''' <summary>
    ''' قبول مشخصات و ذخیره ی آن 
    ''' </summary>
    Private Sub btnZakhireh_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnZakhireh.Click
        My.Settings.NamKarbariSMS = txtNamKarbari.Text
        My.Settings.RamzSMS = txtRamzOboor.Password
        My.Settings.Save()
        Me.DialogResult = True
    End Sub

    ''' <summary>
    ''' ایجاد یک حساب کاربری و فعالسازی آن
    ''' </summary>
    Private Sub btnIjadHesab_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnIjadHesab.Click
        Try
            System.Diagnostics.Process.Start(My.Settings.URLHesabKarbari)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' انتخاب کردن کل متن نام کاربری
    ''' </summary>
    Private Sub txtNamKarbari_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtNamKarbari.GotFocus
        txtNamKarbari.SelectAll()
        SubVaFuncEshteraky.TaghirZaban(False)
    End Sub

    ''' <summary>
    ''' انتخاب کردن کل متن رمز عبور
    ''' </summary>
    Private Sub txtRamzOboor_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtRamzOboor.GotFocus
        txtRamzOboor.SelectAll()
        SubVaFuncEshteraky.TaghirZaban(False)
    End Sub

End Class
