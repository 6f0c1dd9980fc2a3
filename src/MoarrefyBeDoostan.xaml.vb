' Sends a recommendation from the user to a friend's email through a web service and reports the
' outcome in a status text block and visual states. The button handler checks both email boxes,
' switches to the "Farayand" state and passes all four text boxes to Moaarefy, which makes the
' call and chooses the "Tavajoh" or "None" state. The service call runs on the UI thread, so each
' status change is followed by DoEvents to get it painted before the window blocks or returns.
Imports System.Windows

Partial Public Class MoarrefyBeDoostan

    Private Sub Moaarefy(ByVal EmailDoost As String, ByVal EmailKarbar As String, ByVal NamKarbar As String, ByVal NevshtehKarbar As String)
        Dim WebService As New ServiceSunCal.WebServiceSunCalendar
        Dim Javab As String = Nothing
        Dim Berozresani As Boolean = False
        Try
            Me.txtbInfo.Text = "در حال ارسال معرفی برنامه"
            ' Without this, the status text would not appear until the blocking service call had
            ' finished.
            Forms.Application.DoEvents()

            Javab = WebService.Moaarefi(EmailDoost, NamKarbar, EmailKarbar, NevshtehKarbar)

            ' The reply is an integer code: "-3" throws here and is shown through
            ' TabdilBargashtySMSBeTozih(-3), zero or above counts as success, and a non-numeric
            ' reply throws on CInt and ends up showing the unknown-error text.
            If CInt(Javab) < 0 Then Throw New Exception
        Catch Ine As Net.WebException
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            Me.txtbInfo.Text = "عدم وجود ارتباط"
            Forms.Application.DoEvents()
            Exit Sub

        Catch ex As Exception
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            ' Javab is still Nothing when the call failed before returning, so this is treated as no
            ' connection.
            If Not Javab Is Nothing Then
                Try
                    Me.txtbInfo.Text = TabdilBargashtySMSBeTozih(CInt(Javab))
                Catch
                    Me.txtbInfo.Text = "خطای نا مشخص"
                End Try
            Else
                Me.txtbInfo.Text = "عدم وجود ارتباط"
            End If
            Forms.Application.DoEvents()
            Exit Sub
        End Try
        ' This point is reached only on success; the friend's email is cleared, but the user's own
        ' fields are kept for the next send.
        Javab = Nothing
        WebService = Nothing
        TaghirZaban(True)
        VisualStateManager.GoToElementState(LayoutRoot, "None", True)
        Me.txtbInfo.Text = "ممنون از این که به گسترش برنامه کمک می کنید ."
        Forms.Application.DoEvents()
        Me.txtEmailDoost.Text = Nothing
    End Sub

    Private Sub txtEmailDoost_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtEmailDoost.GotFocus
        TaghirZaban(False)
        Me.txtEmailDoost.SelectAll()
    End Sub

    Private Sub txtEmailKarbar_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtEmailKarbar.GotFocus
        TaghirZaban(False)
        Me.txtEmailKarbar.SelectAll()
    End Sub

    Private Sub txtNamKarbar_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtNamKarbar.GotFocus
        TaghirZaban(True)
        Me.txtNamKarbar.SelectAll()
    End Sub

    Private Sub txtPayamKarbar_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtPayamKarbar.GotFocus
        TaghirZaban(True)
        Me.txtPayamKarbar.SelectAll()
    End Sub

    Private Sub btnBefrest_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBefrest.Click
        ' An email is rejected only if it is empty or has no "@", so "a@b" passes. Name and
        ' message are not checked.
        If Me.txtEmailDoost.Text = Nothing Or Not Me.txtEmailDoost.Text.Contains("@") Or Me.txtEmailKarbar.Text = Nothing Or Not Me.txtEmailKarbar.Text.Contains("@") Then
            MessageBox.Show("صحت ایمیل دوستتان و خودتان را بررسی کنید .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        Else
            Me.txtbInfo.Text = "در حال برقراری ارتباط ..."
            VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
            Forms.Application.DoEvents()
            Moaarefy(Me.txtEmailDoost.Text, Me.txtEmailKarbar.Text, Me.txtNamKarbar.Text, Me.txtPayamKarbar.Text)
        End If
    End Sub

    Private Sub MoarrefyBeDoostan_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' Dragging anywhere on the window moves it.
        Me.DragMove()
    End Sub

End Class
