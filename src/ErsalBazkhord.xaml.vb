' Runs a borderless feedback window that sends a user's email, name and message to a remote web
' service. The send button first validates the input and switches to the "Farayand" visual state,
' then calls ErsalBeServer synchronously on the UI thread. ErsalBeServer appends the Windows name,
' bitness and executable path to the message before sending. The service's result code decides
' whether the form clears the message and thanks the user, or shows "Tavajoh" with an error text.
Imports System.Windows
Partial Public Class ErsalBazkhord

    ''' <summary>
    ''' Builds the key by joining platform, major and minor as decimal digits. For example, platform
    ''' 2 with version 6.1 gives "261", which maps to "Windows 7". Any key not in the table, such as
    ''' 2100 from version 10.0, returns "Unknown".
    ''' </summary>
    Private Shared ReadOnly Property GerftanNamWindows() As String
        Get
            Dim os = System.Environment.OSVersion
            Dim platform As Integer = os.Platform
            Dim major As Integer = os.Version.Major
            Dim minor As Integer = os.Version.Minor
            Dim servicePack As String = (os).ServicePack

            Dim os_dic As New Dictionary(Of Integer, String)() From { _
                {0, "Windows 3.1"}, _
                {140, "Windows 95"}, _
                {1410, "Windows 98"}, _
                {1490, "Windows ME"}, _
                {2351, "Windows NT 3.51"}, _
                {240, "Windows 4.0"}, _
                {250, "Windows 2000"}, _
                {251, "Windows XP"}, _
                {252, "Windows 2003"}, _
                {260, "Windows Vista/Server 2008"}, _
                {261, "Windows 7"}, _
                {262, "Windows 8"}, _
                {-1, "Unknown"} _
            }

            Dim key As Integer = Integer.Parse(String.Format("{0}{1}{2}", platform, major, minor))
            Dim name As String = ""

            If os_dic.TryGetValue(key, name) Then
                ' The service-pack string is appended directly after the name, so an empty service
                ' pack leaves just the name.
                Return String.Format("{0}{1}", name, servicePack)
            End If

            Return os_dic(-1)
        End Get
    End Property

    Private Sub ErsalBeServer(ByVal EmailKarbar As String, ByVal NamKarbar As String, ByVal MatnBazkhord As String)
        Dim ServiceSendEmail As New ServiceSunCal.WebServiceSunCalendar
        Dim lastError As String = Nothing
        Dim errorOccur As Boolean = False
        ' The subject carries the running assembly's version, so each report can be matched to a
        ' build.
        Dim SubjectBazkhord As String = "باز خورد" & "-" & My.Application.Info.Version.ToString
        Try

            txtbInfo.Text = "در حال ارسال بازخورد"
            ' DoEvents lets the status text repaint before the blocking web call below.
            Forms.Application.DoEvents()

            If Environment.Is64BitOperatingSystem Then
                MatnBazkhord += ControlChars.Cr & String.Format("{0} {1}", GerftanNamWindows, "x64") & ControlChars.Cr & System.Windows.Application.ResourceAssembly.Location
            Else
                MatnBazkhord += ControlChars.Cr & String.Format("{0} {1}", GerftanNamWindows, "x86") & ControlChars.Cr & System.Windows.Application.ResourceAssembly.Location
            End If

            lastError = ServiceSendEmail.ErsalBazkhord(EmailKarbar, NamKarbar, SubjectBazkhord, MatnBazkhord)

            ' The service returns its status as a string. A negative value, or text that CInt
            ' cannot convert, drops into the general Catch.
            If CInt(lastError) < 0 Then
                Throw New Exception
            End If

        Catch ex As Net.WebException
            ' A WebException means the request never got a usable reply, so no result code is
            ' shown.
            VisualStateManager.GoToElementState(Me.LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            Forms.Application.DoEvents()
            Exit Sub

        Catch ex As Exception

            VisualStateManager.GoToElementState(Me.LayoutRoot, "Tavajoh", True)
            If lastError IsNot Nothing Then
                Try
                    ' The numeric code is converted to a message. If it is not numeric, the second
                    ' CInt throws again and the fallback text is shown instead.
                    txtbInfo.Text = TabdilBargashtySMSBeTozih(CInt(lastError))
                Catch
                    txtbInfo.Text = "خطای نا مشخص"
                End Try
            Else
                txtbInfo.Text = "عدم وجود ارتباط"
            End If

            Forms.Application.DoEvents()
            Exit Sub
        End Try

        ' This point is reached only on success, since both Catch blocks exit early. Only the
        ' message box is cleared, so the email and name stay for the next report.
        lastError = Nothing
        ServiceSendEmail = Nothing
        TaghirZaban(True)
        VisualStateManager.GoToElementState(Me.LayoutRoot, "None", True)
        txtbInfo.Text = "ممنون از بازخوردتان در صورت نیاز با شما تماس خواهیم گرفت ."
        Forms.Application.DoEvents()
        txtMatnBazkhrod.Text = Nothing
    End Sub

    Private Sub txtEmailKarbar_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtEmailKarbar.GotFocus
        TaghirZaban(False)
        txtEmailKarbar.SelectAll()
    End Sub

    Private Sub txtNamKarbar_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtNamKarbar.GotFocus
        TaghirZaban(True)
        txtNamKarbar.SelectAll()
    End Sub

    Private Sub txtMatnBazkhrod_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtMatnBazkhrod.GotFocus
        TaghirZaban(True)
        txtMatnBazkhrod.SelectAll()
    End Sub

    Private Sub btnErsal_Click(sender As Object, e As RoutedEventArgs) Handles btnErsal.Click
        ' In VB an empty string compares equal to Nothing, so a blank box fails here. The only
        ' email check is that an "@" is present.
        If txtEmailKarbar.Text = Nothing Or Not txtEmailKarbar.Text.Contains("@") Then
            MessageBox.Show("صحت ایمیلتان را بررسی کنید .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
            Return
        End If
        If txtMatnBazkhrod.Text = Nothing Then
            MessageBox.Show("لطفا متن بازخورد را وارد کنید .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
            Return
        End If

        txtbInfo.Text = "در حال برقراری ارتباط ..."
        VisualStateManager.GoToElementState(Me.LayoutRoot, "Farayand", True)
        Forms.Application.DoEvents()
        ErsalBeServer(txtEmailKarbar.Text, txtNamKarbar.Text, txtMatnBazkhrod.Text)

    End Sub

    ''' <summary>
    ''' Lets the window be dragged by holding the left button anywhere on it.
    ''' </summary>
    Private Sub ErsalBazkhord_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub btnKhorooj_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnKhorooj.Click
        Me.Close()
    End Sub

End Class
