Imports System.Windows

Partial Public Class TaghirRamzOboor

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SubVaFuncEshteraky.TaghirZaban(False)
    End Sub

#Region "SMS"
    ''' <summary>
    ''' تغییر رمز کاربر
    ''' </summary>
    ''' <param name="RamzQably">رمز محبور قبلی</param>
    ''' <param name="RamzJadid">رمز عبور جدید</param>
    Private Sub TaghirRamz(ByVal RamzQably As String, ByVal RamzJadid As String)
        Dim Servis_SunCal As New ServiceSunCal.WebServiceSunCalendar
        Dim Javab As String = Nothing
        Dim ghableVorod As Boolean = False

        Try
            txtbInfo.Text = "در حال تغییر رمز عبور ..."
            System.Windows.Forms.Application.DoEvents()
            Javab = Servis_SunCal.TavizRamzOboor(My.Settings.NamKarbariSMS, RamzQably, RamzJadid)
            If CInt(Javab) < 0 Then Throw New Exception
        Catch ex As Net.WebException
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            If Javab IsNot Nothing Then
                Try
                    txtbInfo.Text = SubVaFuncEshteraky.TabdilBargashtySMSBeTozih(CInt(Javab))
                    If Javab = TavabeSMS.BargashtiTavabeSMS.Login Then ghableVorod = True : GoTo pas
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
        Servis_SunCal = Nothing

        ' Later SMS and account calls send the stored password.
        My.Settings.RamzSMS = RamzJadid
        My.Settings.Save()

        SubVaFuncEshteraky.TaghirZaban(True)
        Me.DialogResult = True

pas:    If ghableVorod = True Then
            Dim f As New Login
            f.Top = Me.Top
            f.Left = Me.Left
            f.Owner = Parent
            f.ShowDialog()

            txtRamzQably.Clear()
        End If
    End Sub
#End Region

#Region "Form"
    
    ''' <summary>
    ''' درگ کردن پنجره
    ''' </summary>
    Private Sub TaghirRamzOboor_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub
    ''' <summary>
    ''' دکمه ی تغییر رمز 
    ''' </summary>
    ''' <remarks>در این بخش بررسی میشه که رمزهای جدید یکسان هستن یا خیر و در صورت وجود مشکل  پنجه ی خطا باز می شه
    ''' اگر مشکلی وجود نداشت پنجه ی اعلانات بالای پنجه یاز شده و شروع به انجام تغییر رمز میکند
    ''' </remarks>
    Private Sub btnTaghirRamz_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnTaghirRamz.Click

        If txtRamzJadid.Password <> txtRamzJadidTekrar.Password Then
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "رمزهای جدید ورودی یکسان نیستند ."
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If
        txtbInfo.Text = "در حال برقراری ارتباط ..."

        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        System.Windows.Forms.Application.DoEvents()

        TaghirRamz(txtRamzQably.Password, txtRamzJadid.Password)
    End Sub

#End Region

End Class
