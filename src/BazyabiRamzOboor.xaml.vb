' Runs a password-recovery window: the button handler checks that an email was typed, then Bazyabi
' calls the web service synchronously on the UI thread. Each outcome sets a visual state on
' LayoutRoot and a status message in txtbInfo, and DoEvents after each change lets the window
' repaint while the call blocks.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Partial Public Class BazyabiRamzOboor

    Sub New()
        Me.InitializeComponent()
        ' Called with False here and with True only after a successful recovery in Bazyabi.
        TaghirZaban(False)
    End Sub

    Private Sub BazyabiRamzOboor_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        MyBase.DragMove()
    End Sub

    Private Sub btnKhorooj_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnKhorooj.Click
        Me.Close()
    End Sub

    Private Sub btnBazyabiRamzOboor_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBazyabiRamzOboor.Click

        ' In VB, comparing a String to Nothing with = also matches an empty string, so an empty
        ' box stops here.
        If txtMail.Text = Nothing Then
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "ایمیل را وارد کنید"
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If

        txtbInfo.Text = "در حال برقراری ارتباط ..."
        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        System.Windows.Forms.Application.DoEvents()

        Bazyabi(txtMail.Text)

    End Sub

    Private Sub Bazyabi(ByVal email As String)
        Dim ws As New ServiceSunCal.WebServiceSunCalendar
        Dim Javab As String = Nothing
        Dim res As Boolean = False

        Try
            txtbInfo.Text = "در حال بازیابی رمز عبور ..."
            System.Windows.Forms.Application.DoEvents()

            ' The email is passed as both arguments, and the reply is parsed with CInt. A negative
            ' value is thrown so that it reaches the general Catch, which looks up its
            ' description.
            Javab = ws.BazyabiRamzOboor(email, email)

            If CInt(Javab) < 0 Then
                Throw New Exception
            End If

        Catch ex As Net.WebException
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As Exception
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            ' Javab still Nothing means no reply arrived, so it is reported as no connection.
            If Javab IsNot Nothing Then
                ' A non-numeric reply fails CInt both above and here, so it ends with the
                ' unknown-error message.
                Try
                    txtbInfo.Text = TabdilBargashtySMSBeTozih(CInt(Javab))
                Catch
                    txtbInfo.Text = "خطای نا مشخص"
                End Try
            Else
                txtbInfo.Text = "عدم وجود ارتباط"
            End If
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End Try

        Javab = Nothing
        ws = Nothing
        TaghirZaban(True)
        VisualStateManager.GoToElementState(LayoutRoot, "None", True)
        txtbInfo.Text = "رمز عبور به ایمیل شما ارسال شد ."
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
