Imports System.Windows.VisualStateManager

Partial Public Class EtelaatHesab
    ''' <summary>
    ''' Fetches the account record with the saved SMS username and password and fills the text
    ''' blocks from it. A network failure and any other exception take different paths, and each
    ''' path switches LayoutRoot to its own visual state.
    ''' </summary>
    Private Sub GerftanEtelaat()
        Dim ser As New ServiceSunCal.WebServiceSunCalendar
        Dim user As New ServiceSunCal.UserItem

        Try

            user = ser.GerftanEtelaatKarbar(My.Settings.NamKarbariSMS, My.Settings.RamzSMS)
            txtbEtebar.Text = String.Format("{0} {1}", user.Etebar, "تومان")
            txtbPayanOzvyat.Text = BargardandanTarikh(user.TarikhPayan, False)
            txtbShoroOzvyat.Text = BargardandanTarikh(user.TarikhShoro, False)
            ' IIf returns Object, and here both branches are string literals, so Text receives one
            ' of two fixed labels.
            txtbSMSFlash.Text = IIf(user.SMSFlash, "فعال", "غیر فعال")
            txtbSMSGoroohy.Text = IIf(user.SMSGoroohy, "فعال", "غیر فعال")
            txtbTarefehFarsi.Text = String.Format("{0} {1}", user.QymatFarsi, "تومان")
            txtbTarefehLatin.Text = String.Format("{0} {1}", user.QymatLatin, "تومان")
            txtbTedadPayamErsali.Text = user.TedadErsaly
            txtbVazyeat.Text = IIf(user.SMSNatijeh, "فعال", "غیر فعال")
        Catch ex As Net.WebException
            GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            System.Windows.Forms.Application.DoEvents()
            Return

        Catch ex As Exception
            GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "نام یا رمز عبور صحیح نمی باشد"

            Dim lo As New Login
            lo.Top = Me.Top
            lo.Left = Me.Left
            lo.Owner = Me.Parent
            ' Modal; after login the data is not fetched again until the button is pressed.
            lo.ShowDialog()

            Return
        End Try
        ' Reached only when the Try block completes, because both Catch blocks return first.
        GoToElementState(LayoutRoot, "None", True)
        txtbInfo.Text = "اطلاعات دریافت شد ."
        System.Windows.Forms.Application.DoEvents()

        ser = Nothing
        user = Nothing
    End Sub

    Private Sub EtelaatHesab_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' DragMove needs the left button to be down, which this handler guarantees.
        Me.DragMove()
    End Sub

    Private Sub btnDaryaft_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDaryaft.Click
        txtbInfo.Text = "در حال برقراری ارتباط ..."
        GoToElementState(LayoutRoot, "Farayand", True)
        ' Pumps pending messages so the progress text can appear before the blocking web call.
        System.Windows.Forms.Application.DoEvents()
        ' The service call runs on the UI thread and blocks it until the call returns or throws.
        GerftanEtelaat()
    End Sub

    Private Sub btnKhorooj_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnKhorooj.Click
        Me.Close()
    End Sub
End Class
