Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Threading
Imports Microsoft.Win32

''' <summary>
''' TaskTray owns the notification-area icon and its context menu, and it is the hub for the other
''' windows. Its constructor builds the icon, the menu, the data folder and the timers, then opens
''' the startup window. A one-minute DispatcherTimer drives reminder checks and prayer-time alerts,
''' and system time and power events trigger the same refreshes early. Open windows are found again
''' by scanning Application.Current.Windows rather than by keeping references. Each tray-opened
''' window reports back through a Closed handler.
''' </summary>
Public Class TaskTray
    ''' <summary>
    ''' Starts True, so the periodic FlushMemory calls in the timer and time-change handlers run
    ''' until a window is opened from the tray. NamyeshMainWindow and the prayer-time window set it
    ''' to False, and both Closed handlers set it back.
    ''' </summary>
    Private AzHafezehKharejKon As Boolean = True
#Region "System Tray"
    ''' <summary>
    ''' Windows are created here, so this must run on the WPF UI thread. The DispatcherTimers
    ''' created in InitializeComponent tick on the dispatcher of that thread, and their first tick,
    ''' which is the first reminder and prayer-time check, comes one minute after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' HookEvents must run after InitializeComponent, because the menu items it wires up are
        ' created there.
        HookEvents()

        ' This turns off the HTTP 100-Continue handshake for every request the process sends
        ' through ServicePointManager.
        System.Net.ServicePointManager.Expect100Continue = False
        ' PowerModeChanged and TimeChanged are static SystemEvents events, so these subscriptions
        ' keep this TaskTray referenced for as long as they stay attached.
        AddHandler SystemEvents.PowerModeChanged, AddressOf Me.SystemEvents_PowerModeChanged
        'طی بازگشت سیستم عامل از حالت صبر
        AddHandler SystemEvents.TimeChanged, AddressOf Me.ZamanTaghirKard

        ' Upgrade copies user settings from the previous version's config. Clearing the flag and
        ' saving makes this happen once.
        If My.Settings.TanzimatUpdate = True Then
            My.Settings.Upgrade()
            My.Settings.TanzimatUpdate = False
            My.Settings.Save()
        End If

        'نمایش میز کتاب و ایجاد رشته برای دانلود ورژن جدید به صورت خاموش
        Dim t As System.Threading.Thread

        ' At startup only one of the two windows is opened. The mini calendar comes back after the
        ' book window closes.
        If My.Settings.NamyehMizKetabHengamRahandazi = True Then
            ' The book window is constructed from the PostehEntekhaby setting, and Show is not
            ' called on it here. Its Closed event is what later brings the pinned mini calendar
            ' back.
            Dim mizKetab As New Abyat(My.Settings.PostehEntekhaby)
            ' NamyeshMizKetab sets this flag too. Setting it here keeps the menu's book item from
            ' constructing a second window while this one is open.
            AbyatHast = True
            AddHandler mizKetab.Closed, AddressOf Me.WindowAbyat_Closed
        Else
            ' The mini calendar opens at start only when it is pinned and the book window is not
            ' part of startup.
            If My.Settings.PinMinCal = True Then
                Dim taghvimKoochak As New wMinCal
                ' wMinCal raises NamyeshSafhehAsli to ask the tray to open the home page, and the
                ' handler is the same one the home menu item uses.
                AddHandler taghvimKoochak.NamyeshSafhehAsli, AddressOf NamyeshSafhehAsli
                AddHandler taghvimKoochak.Closed, AddressOf Me.Window_Closed
                taghvimKoochak.Show()
            End If
        End If

        ' The updater is launched off the UI thread so the ten-second wait does not delay the
        ' tray.
        t = New System.Threading.Thread(AddressOf StartSilent)
        ' The thread is started and not kept. StartSilent runs once: it sleeps, launches the
        ' updater and then returns, which ends the thread.
        t.Start()

    End Sub

    ''' <summary>
    ''' Any failure to start the updater, including a missing file, is ignored.
    ''' </summary>
    Private Shared Sub StartSilent()
        Try
            ' 10000 milliseconds gives the ten-second delay before the updater starts.
            Thread.Sleep(10000)
            Dim updater As System.Diagnostics.Process
            ' The executable path joins the Windows Forms StartupPath, which is the folder of the
            ' running program, with the updater file name. "/silent" is passed as its command
            ' line.
            updater = System.Diagnostics.Process.Start(System.IO.Path.Combine( _
                 System.Windows.Forms.Application.StartupPath, "updater.exe"), "/silent")
            ' Close only releases this process handle; the updater keeps running.
            updater.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handler for SystemEvents.TimeChanged, raised when the system time is changed. It brings
    ''' every time-dependent piece up to date at once instead of waiting for the next minute tick:
    ''' the shared current Shamsi date fields, due reminders, the next prayer-time event and the
    ''' pinned mini calendar.
    ''' </summary>
    Private Sub ZamanTaghirKard(ByVal s As Object, ByVal e As EventArgs)
        'در صورت تغییر زمان

        SalJary = Shamsi.GetYear(Now)
        ' SalJary, MahJary and RoozJary are shared date fields. They are also written by the
        ' minute timer and by the icon hover handler.
        MahJary = Shamsi.GetMonth(Now)
        RoozJary = Shamsi.GetDayOfMonth(Now)
        ' Reminders that became due because the clock jumped forward are shown now rather than on
        ' the next tick.
        GerftanPayamha()
        ' Nothing sets the stored time to the default DateTime, which is earlier than any current
        ' minute. The call below therefore always recomputes the next event for the new clock.
        My.Settings.OwghatShareeBaady = Nothing
        My.Settings.Save()
        ' With the stored time cleared, NamyeshOwghatSharee takes its recompute branch, searches
        ' forward from the new clock and saves the next event.
        NamyeshOwghatSharee()

        ' The calendar is only looked for when pinned. An unpinned calendar opened by a left click
        ' is not refreshed here.
        If My.Settings.PinMinCal = True Then
            Dim taghvimKoochak As wMinCal = Nothing
            For Each v As Window In System.Windows.Application.Current.Windows
                ' The match is a substring test on the ToString text. The first matching window is
                ' cast to wMinCal and refreshed, and Exit For stops the scan, so at most one
                ' calendar is refreshed.
                If v.ToString().Contains("wMinCal") Then
                    taghvimKoochak = CType(v, wMinCal)
                    taghvimKoochak.RefreshMinCal()
                    Exit For
                End If
            Next
        End If

        ' AzHafezehKharejKon is False while a window opened from the tray is up. It is set back to
        ' True in Window_Closed and WindowAbyat_Closed.
        If AzHafezehKharejKon = True Then
            FlushMemory()
        End If
    End Sub

    ''' <summary>
    ''' On Resume the pinned mini calendar is refreshed and due reminders are shown at once. The
    ''' shared date fields and the next prayer time are not touched here; the next minute tick
    ''' recomputes them.
    ''' </summary>
    Private Sub SystemEvents_PowerModeChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.PowerModeChangedEventArgs)
        Select Case e.Mode
            Case PowerModes.Resume
                'در صورت بازگشت از حالت صبر سیستم
                If My.Settings.PinMinCal = True Then
                    Dim taghvimKoochak As wMinCal = Nothing
                    For Each v As Window In System.Windows.Application.Current.Windows
                        If v.ToString().Contains("wMinCal") Then
                            taghvimKoochak = CType(v, wMinCal)
                            taghvimKoochak.RefreshMinCal()
                            Exit For
                        End If
                    Next
                End If

                GerftanPayamha()

            ' StatusChange is matched but does nothing, and Suspend has no case, so both leave
            ' state unchanged.
            Case PowerModes.StatusChange

        End Select
    End Sub

    Public Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()


        SysTrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MainMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        MainMenu.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.KhoroojToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.SafhehAsliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.YadavariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModireyatYadavariHaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SabtYadavariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TanzimatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.KetabKhanehToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.DaftarTelephoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.HamahangSaziToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MizKetabMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.AbzarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()

        Me.DarbarehToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()


        Me.TarikhToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        'زیر مجموعه منو تاریخ
        Me.t1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t6ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t9ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t10ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t11ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.t13ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()


        Me.MainMenu.SuspendLayout()


        SysTrayIcon.ContextMenuStrip = Me.MainMenu

        Dim streamIcon As Stream = System.Windows.Application.GetResourceStream(New Uri("pack://application:,,,/SunCalendar;component/Resources/suncalendartray.ico")).Stream
        If Not (streamIcon Is Nothing) Then
            SysTrayIcon.Icon = New System.Drawing.Icon(streamIcon)
        End If

        AddHandler SysTrayIcon.MouseClick, AddressOf Me.SysTrayIcon_MouseClick
        AddHandler SysTrayIcon.MouseMove, AddressOf Me.SysTrayIcon_MouseMove

        SysTrayIcon.Visible = True

        FileManKojast = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.ProductName

        If Debugger.IsAttached Then
            FileManKojast = "."
        End If

        Dim dispatcherTimer As New DispatcherTimer()
        AddHandler dispatcherTimer.Tick, AddressOf dispatcherTimer_Tick
        dispatcherTimer.Interval = New TimeSpan(0, 1, 0)
        dispatcherTimer.Start()

        If My.Settings.DaghighehYekbar > 0 Then

            Dim dispatcherTimerYekbar As New DispatcherTimer()
            AddHandler dispatcherTimerYekbar.Tick, AddressOf dispatcherTimerYekbar_Tick
            dispatcherTimerYekbar.Interval = New TimeSpan(0, My.Settings.DaghighehYekbar, 0)
            dispatcherTimerYekbar.Start()

        End If

        BuildMenu()

        AddHandler Me.MainMenu.Opening, AddressOf Me.NamayeshMainMenu

        MainMenu.ResumeLayout(False)

        If My.Computer.FileSystem.FileExists(FileManKojast & "\" & "Yadavariha\FehrestEntezar.xml") = False Then

            My.Computer.FileSystem.CreateDirectory(FileManKojast)
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "Abzar\PayamResan")
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "DaftarTelephone")
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "OwghatSharee")
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "SMS")
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "Yadavariha")
            My.Computer.FileSystem.CreateDirectory(FileManKojast & "\" & "GoogleCalendar")

            Dim XDocumentTemp As XDocument = New XDocument( _
                New XDeclaration("1.0", "utf-8", Nothing), Nothing _
            )

            Dim NamespaceVar As XNamespace
            NamespaceVar = XNamespace.Get("http://tempuri.org/PayamResan.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "PayamResan", New XAttribute("xmlns", NamespaceVar.NamespaceName), "")))

            XDocumentTemp.Save(FileManKojast & "\" & "Abzar\PayamResan\PayamResan.xml")

            XDocumentTemp = New XDocument( _
                New XDeclaration("1.0", "utf-8", Nothing), Nothing _
            )

            XDocumentTemp.Add((New XElement("DaftarTelephone", New XElement("Gorooh", ""), New XElement("Ashkhas", ""))))


            XDocumentTemp.Save(FileManKojast & "\" & "DaftarTelephone\DaftarTelephone.xml")

            XDocumentTemp = New XDocument( _
              New XDeclaration("1.0", "utf-8", Nothing), Nothing _
              )

            NamespaceVar = XNamespace.Get("http://tempuri.org/ToolVaArzShahrha.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "ToolVaArzShahrha", New XAttribute("xmlns", NamespaceVar.NamespaceName),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اراک"), New XAttribute("Tool", "49.7"), New XAttribute("Arz", "34.09")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اردبیل"), New XAttribute("Tool", "48.3"), New XAttribute("Arz", "38.25")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ارومیه"), New XAttribute("Tool", "45.07"), New XAttribute("Arz", "37.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اصفهان"), New XAttribute("Tool", "51.64"), New XAttribute("Arz", "32.68")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اهواز"), New XAttribute("Tool", "48.68"), New XAttribute("Arz", "31.32")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ایلام"), New XAttribute("Tool", "46.42"), New XAttribute("Arz", "33.64")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ابرکوه"), New XAttribute("Tool", "53.2"), New XAttribute("Arz", "31.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ابهر"), New XAttribute("Tool", "49.13"), New XAttribute("Arz", "36.09")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "احمدی"), New XAttribute("Tool", "56.42"), New XAttribute("Arz", "27.56")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "الیگودرز"), New XAttribute("Tool", "49.45"), New XAttribute("Arz", "33.25")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "امیرآباد"), New XAttribute("Tool", "46.16"), New XAttribute("Arz", "33.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "انارک"), New XAttribute("Tool", "53.4"), New XAttribute("Arz", "33.25")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اندیمشک"), New XAttribute("Tool", "48.21"), New XAttribute("Arz", "32.27")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اردکان - سپیدان"), New XAttribute("Tool", "52.05"), New XAttribute("Arz", "30.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "اردکان"), New XAttribute("Tool", "53.59"), New XAttribute("Arz", "32.19")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ایرانشهر"), New XAttribute("Tool", "60.4"), New XAttribute("Arz", "27.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آبادان"), New XAttribute("Tool", "48.2"), New XAttribute("Arz", "30.22")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آباده"), New XAttribute("Tool", "52.4"), New XAttribute("Arz", "31.08")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آمل"), New XAttribute("Tool", "52.2"), New XAttribute("Arz", "36.23")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آقاجری"), New XAttribute("Tool", "49.5"), New XAttribute("Arz", "30.42")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آسیابک"), New XAttribute("Tool", "50.3"), New XAttribute("Arz", "35.19")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آستانه"), New XAttribute("Tool", "49.59"), New XAttribute("Arz", "37.17")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آذرشهر"), New XAttribute("Tool", "45.59"), New XAttribute("Arz", "37.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "آذران"), New XAttribute("Tool", "47.16"), New XAttribute("Arz", "37.25")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بجنورد"), New XAttribute("Tool", "57.33"), New XAttribute("Arz", "37.47")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرعباس"), New XAttribute("Tool", "56.29"), New XAttribute("Arz", "27.19")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرخمیر"), New XAttribute("Tool", "55.35"), New XAttribute("Arz", "26.57")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بوشهر"), New XAttribute("Tool", "50.84"), New XAttribute("Arz", "28.97")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بیرجند"), New XAttribute("Tool", "59.21"), New XAttribute("Arz", "32.86")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بابل"), New XAttribute("Tool", "52.5"), New XAttribute("Arz", "36.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بابلسر"), New XAttribute("Tool", "52.45"), New XAttribute("Arz", "36.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بافق"), New XAttribute("Tool", "55.25"), New XAttribute("Arz", "31.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "باختران"), New XAttribute("Tool", "46.3"), New XAttribute("Arz", "34")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بالاده - فارس"), New XAttribute("Tool", "51.56"), New XAttribute("Arz", "29.17")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بالاده - مازندران"), New XAttribute("Tool", "51.48"), New XAttribute("Arz", "36.12")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرانزلی"), New XAttribute("Tool", "49.3"), New XAttribute("Arz", "37.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندر چارک"), New XAttribute("Tool", "54.2"), New XAttribute("Arz", "26.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندردیلم"), New XAttribute("Tool", "50.1"), New XAttribute("Arz", "30.05")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرامام"), New XAttribute("Tool", "49.05"), New XAttribute("Arz", "30.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرلنگه"), New XAttribute("Tool", "54.58"), New XAttribute("Arz", "26.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرماهشهر"), New XAttribute("Tool", "49.1"), New XAttribute("Arz", "30.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بندرترکمن"), New XAttribute("Tool", "54.1"), New XAttribute("Arz", "37")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "باقرآباد"), New XAttribute("Tool", "51.58"), New XAttribute("Arz", "33.02")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بستک"), New XAttribute("Tool", "54.25"), New XAttribute("Arz", "27.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بهبهان"), New XAttribute("Tool", "50.15"), New XAttribute("Arz", "30.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بهشهر"), New XAttribute("Tool", "53.35"), New XAttribute("Arz", "36.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بیجار"), New XAttribute("Tool", "47.35"), New XAttribute("Arz", "35.52")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بینالود"), New XAttribute("Tool", "58.3"), New XAttribute("Arz", "36.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "برازجان"), New XAttribute("Tool", "51.1"), New XAttribute("Arz", "29.22")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بروجرد"), New XAttribute("Tool", "48.5"), New XAttribute("Arz", "33.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "بستان آباد"), New XAttribute("Tool", "46.5"), New XAttribute("Arz", "37.5")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "پارسیان"), New XAttribute("Tool", "53.04"), New XAttribute("Arz", "27.12")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تبریز"), New XAttribute("Tool", "46.28"), New XAttribute("Arz", "38.08")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تهران"), New XAttribute("Tool", "51.41"), New XAttribute("Arz", "35.7")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تفرش"), New XAttribute("Tool", "49.57"), New XAttribute("Arz", "34.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تفت"), New XAttribute("Tool", "54.14"), New XAttribute("Arz", "31.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تاج آباد"), New XAttribute("Tool", "54.24"), New XAttribute("Arz", "30.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تالش"), New XAttribute("Tool", "48.58"), New XAttribute("Arz", "37.58")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تیران"), New XAttribute("Tool", "51.8"), New XAttribute("Arz", "32.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تنکابن"), New XAttribute("Tool", "51.12"), New XAttribute("Arz", "36.45")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "تربت جام"), New XAttribute("Tool", "60.35"), New XAttribute("Arz", "35.16")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جگین"), New XAttribute("Tool", "57.13"), New XAttribute("Arz", "27.17")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جهرم"), New XAttribute("Tool", "53.31"), New XAttribute("Arz", "28.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جاجرم"), New XAttribute("Tool", "56.27"), New XAttribute("Arz", "36.58")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جمیل آباد"), New XAttribute("Tool", "48.28"), New XAttribute("Arz", "34.24")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جراحی"), New XAttribute("Tool", "48.48"), New XAttribute("Arz", "30.49")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جاسک"), New XAttribute("Tool", "57.45"), New XAttribute("Arz", "25.38")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جیحون آباد"), New XAttribute("Tool", "48.59"), New XAttribute("Arz", "34.58")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جلفا-آذربایجان شرقی"), New XAttribute("Tool", "45.38"), New XAttribute("Arz", "38.57")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "جلفا-اصفهان"), New XAttribute("Tool", "51.37"), New XAttribute("Arz", "32.58")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "چابهار"), New XAttribute("Tool", "60.4"), New XAttribute("Arz", "25.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "چناران"), New XAttribute("Tool", "59.06"), New XAttribute("Arz", "36.39")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "حاجی آباد"), New XAttribute("Tool", "55.55"), New XAttribute("Arz", "28.19")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "حیدر آباد"), New XAttribute("Tool", "55.38"), New XAttribute("Arz", "30.33")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خلخال"), New XAttribute("Tool", "48.32"), New XAttribute("Arz", "37.37")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خارک"), New XAttribute("Tool", "50.28"), New XAttribute("Arz", "29.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خاش"), New XAttribute("Tool", "61.15"), New XAttribute("Arz", "28.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خاتون آباد"), New XAttribute("Tool", "55.25"), New XAttribute("Arz", "30.01")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خمین"), New XAttribute("Tool", "50.07"), New XAttribute("Arz", "33.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خرم آباد - لرستان"), New XAttribute("Tool", "48.34"), New XAttribute("Arz", "33.46")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خرم آباد -  خراسان"), New XAttribute("Tool", "57.57"), New XAttribute("Arz", "35.06")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خرمشهر"), New XAttribute("Tool", "48.15"), New XAttribute("Arz", "30.29")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خسرو آباد - خوزستان"), New XAttribute("Tool", "48.25"), New XAttribute("Arz", "30.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خور"), New XAttribute("Tool", "58.18"), New XAttribute("Arz", "32.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خوی"), New XAttribute("Tool", "45"), New XAttribute("Arz", "38.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "خورموج"), New XAttribute("Tool", "51.3"), New XAttribute("Arz", "28.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دماوند"), New XAttribute("Tool", "52"), New XAttribute("Arz", "35.47")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دامغان"), New XAttribute("Tool", "54.17"), New XAttribute("Arz", "36.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "داراب"), New XAttribute("Tool", "54.3"), New XAttribute("Arz", "28.5")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دهلران"), New XAttribute("Tool", "47.16"), New XAttribute("Arz", "32.41")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دلیجان"), New XAttribute("Tool", "50.4"), New XAttribute("Arz", "33.59")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دزفول"), New XAttribute("Tool", "48.3"), New XAttribute("Arz", "32.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "دیوان دره"), New XAttribute("Tool", "47.02"), New XAttribute("Arz", "35.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "رشت"), New XAttribute("Tool", "49.59"), New XAttribute("Arz", "37.28")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "رفسنجان"), New XAttribute("Tool", "56.05"), New XAttribute("Arz", "30.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "رام هرمز"), New XAttribute("Tool", "49.35"), New XAttribute("Arz", "31.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "رامسر"), New XAttribute("Tool", "50.41"), New XAttribute("Arz", "36.53")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ری"), New XAttribute("Tool", "51.25"), New XAttribute("Arz", "35.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "رضوان"), New XAttribute("Tool", "56.06"), New XAttribute("Arz", "27.34")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "زاهدان"), New XAttribute("Tool", "60.86"), New XAttribute("Arz", "29.5")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "زنجان"), New XAttribute("Tool", "48.5"), New XAttribute("Arz", "36.68")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "زابل"), New XAttribute("Tool", "61.32"), New XAttribute("Arz", "31")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "زاهدان- فارس"), New XAttribute("Tool", "53.52"), New XAttribute("Arz", "28.46")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "زرند-کرمان"), New XAttribute("Tool", "56.34"), New XAttribute("Arz", "30.46")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ساری"), New XAttribute("Tool", "53.06"), New XAttribute("Arz", "36.57")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سمنان"), New XAttribute("Tool", "53.39"), New XAttribute("Arz", "35.58")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سنندج"), New XAttribute("Tool", "47"), New XAttribute("Arz", "35.31")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سبزوار"), New XAttribute("Tool", "57.4"), New XAttribute("Arz", "36.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سقز"), New XAttribute("Tool", "46.2"), New XAttribute("Arz", "36.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سراب"), New XAttribute("Tool", "47.4"), New XAttribute("Arz", "37.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سربیشه"), New XAttribute("Tool", "59.4"), New XAttribute("Arz", "32.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "سلطان آباد - خراسان"), New XAttribute("Tool", "59.58"), New XAttribute("Arz", "34.13")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "شهرکرد"), New XAttribute("Tool", "50.86"), New XAttribute("Arz", "32.33")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "شیراز"), New XAttribute("Tool", "52.52"), New XAttribute("Arz", "29.62")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "عباس آباد"), New XAttribute("Tool", "58.23"), New XAttribute("Arz", "33.34")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "علی آباد - یزد"), New XAttribute("Tool", "53.49"), New XAttribute("Arz", "31.41")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "فسا"), New XAttribute("Tool", "53.39"), New XAttribute("Arz", "29")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "فیروزآباد"), New XAttribute("Tool", "52.35"), New XAttribute("Arz", "28.52")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "فیروزکوه"), New XAttribute("Tool", "52.5"), New XAttribute("Arz", "35.5")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قزوین"), New XAttribute("Tool", "50"), New XAttribute("Arz", "36.28")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قم"), New XAttribute("Tool", "50.88"), New XAttribute("Arz", "34.64")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قائم آباد"), New XAttribute("Tool", "60.02"), New XAttribute("Arz", "31.44")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قائم شهر"), New XAttribute("Tool", "52.53"), New XAttribute("Arz", "36.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قشم"), New XAttribute("Tool", "56.1"), New XAttribute("Arz", "26.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "قوچان"), New XAttribute("Tool", "58.27"), New XAttribute("Arz", "37.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کرمان"), New XAttribute("Tool", "57.06"), New XAttribute("Arz", "30.29")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کرمانشاه"), New XAttribute("Tool", "47.09"), New XAttribute("Arz", "34.34")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کهنوج"), New XAttribute("Tool", "57.4"), New XAttribute("Arz", "27.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کلاته"), New XAttribute("Tool", "55.41"), New XAttribute("Arz", "36.33")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "گرگان"), New XAttribute("Tool", "54.44"), New XAttribute("Arz", "36.84")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "گلپایگان"), New XAttribute("Tool", "50.18"), New XAttribute("Arz", "33.27")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "گنبد"), New XAttribute("Tool", "58.45"), New XAttribute("Arz", "34.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "گنبد کاووس"), New XAttribute("Tool", "55.25"), New XAttribute("Arz", "37.2")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "لار - آذربایجان شرقی"), New XAttribute("Tool", "47.52"), New XAttribute("Arz", "38.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "لار - فارس"), New XAttribute("Tool", "54.14"), New XAttribute("Arz", "27.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "لطف آباد"), New XAttribute("Tool", "59.2"), New XAttribute("Arz", "37.32")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کازرون"), New XAttribute("Tool", "51.4"), New XAttribute("Arz", "29.38")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کامیاران"), New XAttribute("Tool", "46.56"), New XAttribute("Arz", "34.47")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کرج"), New XAttribute("Tool", "51"), New XAttribute("Arz", "35.48")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کرند"), New XAttribute("Tool", "46.15"), New XAttribute("Arz", "34.16")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کرخه"), New XAttribute("Tool", "47.29"), New XAttribute("Arz", "31.02")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "کاشان"), New XAttribute("Tool", "51.3"), New XAttribute("Arz", "34.05")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مشهد"), New XAttribute("Tool", "59.58"), New XAttribute("Arz", "36.31")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "محلات"), New XAttribute("Tool", "50.3"), New XAttribute("Arz", "33.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ماهان"), New XAttribute("Tool", "57.18"), New XAttribute("Arz", "30.05")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ماکو"), New XAttribute("Tool", "44.31"), New XAttribute("Arz", "39.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ملایر"), New XAttribute("Tool", "48.51"), New XAttribute("Arz", "34.19")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "منجیل"), New XAttribute("Tool", "49.3"), New XAttribute("Arz", "36.46")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مرند"), New XAttribute("Tool", "45.45"), New XAttribute("Arz", "38.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مرِیوان"), New XAttribute("Tool", "46.25"), New XAttribute("Arz", "35.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مرودشت"), New XAttribute("Tool", "52.4"), New XAttribute("Arz", "29.5")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مسجد سلیمان"), New XAttribute("Tool", "49.18"), New XAttribute("Arz", "31.55")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مهران"), New XAttribute("Tool", "46.1"), New XAttribute("Arz", "33.07")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "مهریز"), New XAttribute("Tool", "54.28"), New XAttribute("Arz", "31.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "میاندره"), New XAttribute("Tool", "53.39"), New XAttribute("Arz", "35.37")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "میاندوآب"), New XAttribute("Tool", "46.1"), New XAttribute("Arz", "36.97")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "میانه"), New XAttribute("Tool", "47.4"), New XAttribute("Arz", "37.3")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "محمدآباد"), New XAttribute("Tool", "59.05"), New XAttribute("Arz", "37.52")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ندوشان"), New XAttribute("Tool", "53.35"), New XAttribute("Arz", "32.02")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نهاوند"), New XAttribute("Tool", "48.22"), New XAttribute("Arz", "34.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نائین"), New XAttribute("Tool", "53"), New XAttribute("Arz", "32.54")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نجف آباد"), New XAttribute("Tool", "51.15"), New XAttribute("Arz", "32.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نهاوند"), New XAttribute("Tool", "49.31"), New XAttribute("Arz", "35.56")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نهبندان"), New XAttribute("Tool", "60.05"), New XAttribute("Arz", "31.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نکا"), New XAttribute("Tool", "53.19"), New XAttribute("Arz", "36.39")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نیریز"), New XAttribute("Tool", "54.19"), New XAttribute("Arz", "29.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نیشابور"), New XAttribute("Tool", "58.5"), New XAttribute("Arz", "36.1")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نیک شهر"), New XAttribute("Tool", "60.1"), New XAttribute("Arz", "26.15")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "نوشهر"), New XAttribute("Tool", "51.3"), New XAttribute("Arz", "36.4")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "ورزنه"), New XAttribute("Tool", "52.4"), New XAttribute("Arz", "32.25")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "همدان"), New XAttribute("Tool", "48.52"), New XAttribute("Arz", "34.8")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "هندی جان"), New XAttribute("Tool", "49.43"), New XAttribute("Arz", "30.14")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "هرمز"), New XAttribute("Tool", "55"), New XAttribute("Arz", "27.35")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "هویزه"), New XAttribute("Tool", "48.04"), New XAttribute("Arz", "31.27")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "یاسوج"), New XAttribute("Tool", "51.59"), New XAttribute("Arz", "30.67")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "یزد"), New XAttribute("Tool", "54.35"), New XAttribute("Arz", "31.89")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "شاهرود"), New XAttribute("Tool", "54.97"), New XAttribute("Arz", "36.42")),
                New XElement(NamespaceVar + "Item", New XAttribute("NamShahr", "گناباد"), New XAttribute("Tool", "58.4"), New XAttribute("Arz", "34.21"))
                )))


            XDocumentTemp.Save(FileManKojast & "\" & "OwghatSharee\ToolVaArzShahrha.xml")

            XDocumentTemp = New XDocument( _
              New XDeclaration("1.0", "utf-8", Nothing), Nothing _
              )

            NamespaceVar = XNamespace.Get("http://tempuri.org/SMS.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "SMS", New XAttribute("xmlns", NamespaceVar.NamespaceName), "")))

            XDocumentTemp.Save(FileManKojast & "\" & "SMS\SMS.xml")


            XDocumentTemp = New XDocument( _
              New XDeclaration("1.0", "utf-8", Nothing), Nothing _
              )

            NamespaceVar = XNamespace.Get("http://tempuri.org/FehrestEntezar.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "FehrestEntezar", New XAttribute("xmlns", NamespaceVar.NamespaceName), "")))

            XDocumentTemp.Save(FileManKojast & "\" & "Yadavariha\FehrestEntezar.xml")


            XDocumentTemp = New XDocument( _
              New XDeclaration("1.0", "utf-8", Nothing), Nothing _
              )

            NamespaceVar = XNamespace.Get("http://tempuri.org/Yadavariha.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "Yadavariha", New XAttribute("xmlns", NamespaceVar.NamespaceName), "")))

            XDocumentTemp.Save(FileManKojast & "\" & "Yadavariha\Yadavariha.xml")


            XDocumentTemp = New XDocument( _
              New XDeclaration("1.0", "utf-8", Nothing), Nothing _
              )

            NamespaceVar = XNamespace.Get("http://tempuri.org/GoogleCalendar.xsd")

            XDocumentTemp.Add((New XElement(NamespaceVar + "GooCal", New XAttribute("xmlns", NamespaceVar.NamespaceName), "")))

            XDocumentTemp.Save(FileManKojast & "\" & "GoogleCalendar\GooCal.xml")
            XDocumentTemp = Nothing

        End If

    End Sub

    ''' <summary>
    ''' This always returns True.
    ''' </summary>
    Public Shared Function CheckAppMode() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Called from InitializeComponent after the item objects exist. Items.Clear runs before the
    ''' adds, so the fixed items are never listed twice, and each call creates fresh separators. The
    ''' order of the Add calls is the on-screen order, mirrored by the RightToLeft setting made in
    ''' InitializeComponent.
    ''' </summary>
    Private Sub BuildMenu()
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Font = New System.Drawing.Font("Tahoma", 9)
        Me.MainMenu.Size = New System.Drawing.Size(114, 82)

        ' Build the menu.
        Me.MainMenu.Items.Clear()

        ' Every item gets the same 113 by 22 size.
        SafhehAsliToolStripMenuItem.Size = New System.Drawing.Size(113, 22)

        SafhehAsliToolStripMenuItem.Text = "خانه"

        ' The home item is added first, so it sits at the top of the menu.
        Me.MainMenu.Items.Add(SafhehAsliToolStripMenuItem)


        YadavariToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        YadavariToolStripMenuItem.Text = "یادآوری"
        Me.MainMenu.Items.Add(YadavariToolStripMenuItem)

        SabtYadavariToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        SabtYadavariToolStripMenuItem.Text = "ثبت یادآوری"
        ' The two reminder actions are nested in the reminder submenu. The parent item has no
        ' Click handler in HookEvents, so clicking it only opens the submenu.
        YadavariToolStripMenuItem.DropDownItems.Add(SabtYadavariToolStripMenuItem)

        ModireyatYadavariHaToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        ModireyatYadavariHaToolStripMenuItem.Text = "مدیریت یادآوری"
        YadavariToolStripMenuItem.DropDownItems.Add(ModireyatYadavariHaToolStripMenuItem)


        KetabKhanehToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        KetabKhanehToolStripMenuItem.Text = "کتابخانه"
        Me.MainMenu.Items.Add(KetabKhanehToolStripMenuItem)


        DaftarTelephoneToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        DaftarTelephoneToolStripMenuItem.Text = "دفتر تلفن"
        Me.MainMenu.Items.Add(DaftarTelephoneToolStripMenuItem)


        AbzarToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        AbzarToolStripMenuItem.Text = "ابزار"
        Me.MainMenu.Items.Add(AbzarToolStripMenuItem)

        TanzimatToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        TanzimatToolStripMenuItem.Text = "تنظیمات"
        Me.MainMenu.Items.Add(TanzimatToolStripMenuItem)

        ' Separators split the menu into groups: the pages, then book and clipboard, then sync and
        ' about, then exit.
        Me.MainMenu.Items.Add(New ToolStripSeparator())

        MizKetabMenuItem.Size = New System.Drawing.Size(113, 22)
        MizKetabMenuItem.Text = "میز کتاب"
        Me.MainMenu.Items.Add(MizKetabMenuItem)

        TarikhToClipboardToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        TarikhToClipboardToolStripMenuItem.Text = "ارسال به کلیپ بورد"
        ' The clipboard item holds the thirteen date items as its submenu. Their texts stay empty
        ' until the DropDownOpening handler fills them just before the submenu appears.
        Me.MainMenu.Items.Add(TarikhToClipboardToolStripMenuItem)

        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t1ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t2ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t3ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t4ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t5ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t6ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t7ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t8ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t9ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t10ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t11ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t12ToolStripMenuItem)
        TarikhToClipboardToolStripMenuItem.DropDownItems.Add(t13ToolStripMenuItem)

        Me.MainMenu.Items.Add(New ToolStripSeparator())

        ' This item is shown or hidden by NamayeshMainMenu each time the menu opens, and by
        ' NamayeshHamahangSaziSMS after a successful sync.
        HamahangSaziToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        HamahangSaziToolStripMenuItem.Text = "هماهنگ سازی"
        Me.MainMenu.Items.Add(HamahangSaziToolStripMenuItem)



        DarbarehToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        DarbarehToolStripMenuItem.Text = "درباره"

        Me.MainMenu.Items.Add(DarbarehToolStripMenuItem)

        Me.MainMenu.Items.Add(New ToolStripSeparator())

        KhoroojToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        KhoroojToolStripMenuItem.Text = "خروج"


        ' Exit is added last, after the final separator.
        Me.MainMenu.Items.Add(KhoroojToolStripMenuItem)

    End Sub 'BuildMenu

    ''' <summary>
    ''' Wires the Click handlers of the fixed items. The thirteen date items are not wired here;
    ''' their Click handlers are attached in TarikhToClipboardToolStripMenuItem_DropDownOpening.
    ''' </summary>
    Private Sub HookEvents()

        ' Hook up our menu events.
        AddHandler KhoroojToolStripMenuItem.Click, AddressOf Me.OnExit
        ' NamyeshSafhehAsli takes no parameters. VB relaxed delegate conversion lets it handle
        ' Click, and the same method also serves the wMinCal event.
        AddHandler SafhehAsliToolStripMenuItem.Click, AddressOf Me.NamyeshSafhehAsli
        AddHandler SabtYadavariToolStripMenuItem.Click, AddressOf Me.NamyeshSabtYadavari
        AddHandler ModireyatYadavariHaToolStripMenuItem.Click, AddressOf Me.NamyeshModireyatYadavariHa
        AddHandler TanzimatToolStripMenuItem.Click, AddressOf Me.Namayeshtanzimat
        AddHandler KetabKhanehToolStripMenuItem.Click, AddressOf Me.NamyeshKetabKhaneh
        AddHandler DaftarTelephoneToolStripMenuItem.Click, AddressOf Me.NamyeshDaftarTelephone
        AddHandler AbzarToolStripMenuItem.Click, AddressOf Me.NamyeshAbzar
        AddHandler DarbarehToolStripMenuItem.Click, AddressOf Me.NamyeshDarbareh
        ' NamyeshMizKetab is overloaded. The two-argument version matches Click and forwards to
        ' the parameterless one.
        AddHandler MizKetabMenuItem.Click, AddressOf Me.NamyeshMizKetab
        AddHandler HamahangSaziToolStripMenuItem.Click, AddressOf Me.NamayeshHamahangSazi
        ' The handler is attached to DropDownOpening, not Click, so the date texts are refreshed
        ' just before the submenu is shown.
        AddHandler TarikhToClipboardToolStripMenuItem.DropDownOpening, AddressOf Me.TarikhToClipboardToolStripMenuItem_DropDownOpening

    End Sub 'HookEvents

    Private Sub OnExit(ByVal s As Object, ByVal e As EventArgs)
        ' Disposing the icon before shutdown removes it from the tray right away instead of
        ' leaving a stale icon.
        SysTrayIcon.Dispose()
        ' Shutdown begins closing the WPF application, and End then terminates the process at once
        ' without waiting for that to finish.
        System.Windows.Application.Current.Shutdown()
        End
    End Sub

    ''' <summary>
    ''' This handler is attached only to the thirteen date items, each time the submenu opens.
    ''' </summary>
    Private Sub mnutClipboard_Click(sender As Object, e As EventArgs)
        ' Whatever text the clicked item shows is exactly what lands on the clipboard.
        My.Computer.Clipboard.SetText(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Text)
    End Sub

    Private Sub ShowConfig()

    End Sub
    ''' <summary>
    ''' A left click opens the mini calendar or brings it forward. The NotifyIcon shows the
    ''' right-click menu itself through its ContextMenuStrip, so no code here handles that. Any
    ''' exception during the lookup or Show is swallowed by the empty Catch.
    ''' </summary>
    Private Sub SysTrayIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Left Then

                ' If no wMinCal is open, one is constructed and wired here and then shown.
                Dim taghvimKoochak As wMinCal = Nothing


                For Each v As Window In System.Windows.Application.Current.Windows
                    If v.ToString.Contains("wMinCal") Then
                        taghvimKoochak = CType(v, wMinCal)
                        Exit For
                    End If
                Next v

                ' A calendar opened this way is wired the same as the startup one, so closing it
                ' goes through Window_Closed.
                If taghvimKoochak Is Nothing Then
                    taghvimKoochak = New wMinCal
                    AddHandler taghvimKoochak.NamyeshSafhehAsli, AddressOf NamyeshSafhehAsli
                    AddHandler taghvimKoochak.Closed, AddressOf Me.Window_Closed
                End If
                taghvimKoochak.Show()
                ' Activate after Show brings an already open calendar to the foreground and gives
                ' it focus.
                taghvimKoochak.Activate()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' MouseMove fires repeatedly while the pointer is over the icon, so the tooltip is rebuilt
    ''' from the current clock on each move. NamMahHayShamsi is indexed from zero like the weekday
    ''' names: Shamsi month 1 reads entry 0 and month 12 reads entry 11.
    ''' </summary>
    Private Sub SysTrayIcon_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        SalJary = Shamsi.GetYear(Now)
        MahJary = Shamsi.GetMonth(Now)
        RoozJary = Shamsi.GetDayOfMonth(Now)
        ' Weekday with vbSaturday returns 1 for Saturday, so minus one gives a zero-based index.
        ' Saturday maps to 0 and Friday to 6. The date fields are recomputed on each hover so the
        ' tooltip follows midnight.
        SysTrayIcon.Text = String.Format("{0} {1} {2} {3} {4}", _
                    {NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), RoozJary, NamMahHayShamsi(MahJary - 1), "ماه", SalJary})
    End Sub


    ''' <summary>
    ''' Each menu handler in this group passes a relative XAML page path to NamyeshMainWindow, which
    ''' shows the single MainWindow and navigates its frame to that page. Only the path differs
    ''' between them.
    ''' </summary>
    Private Sub NamyeshSabtYadavari(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("Yadavariha\SabtBarnamehKari.xaml")

    End Sub

    Private Sub NamyeshModireyatYadavariHa(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("Yadavariha\ModireyatYadavariHa.xaml")


    End Sub

    Private Sub Namayeshtanzimat(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("Tanzimat\Tanzimat.xaml")


    End Sub


    Private Sub NamyeshKetabKhaneh(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("KetabKhaneh\KetabKhaneh.xaml")


    End Sub

    Private Sub NamyeshDaftarTelephone(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("DaftarTelephone\Daftar-e-Telephone.xaml")


    End Sub

    Private Sub NamyeshAbzar(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("Abzar\Abzar.xaml")


    End Sub

    ''' <summary>
    ''' The about page goes through the same shared MainWindow, so opening it replaces whatever page
    ''' was shown.
    ''' </summary>
    Private Sub NamyeshDarbareh(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMainWindow("Darbareh\Darbareh.xaml")


    End Sub

    ''' <summary>
    ''' Click handler form. It forwards to the parameterless overload below.
    ''' </summary>
    Private Sub NamyeshMizKetab(ByVal s As Object, ByVal e As EventArgs)
        NamyeshMizKetab()
    End Sub


    ''' <summary>
    ''' Declared between the methods that use it. The constructor and NamyeshMizKetab set it, and
    ''' WindowAbyat_Closed clears it.
    ''' </summary>
    Private AbyatHast As Boolean = False

    Private Sub NamyeshMizKetab()

        ' AbyatHast allows only one book window at a time. WindowAbyat_Closed clears it.
        If AbyatHast = False Then
            ' The flag is set before the window is constructed, so it is already True by the time
            ' the window exists.
            AbyatHast = True


            ' As in the constructor, the book window is built from PostehEntekhaby and only its
            ' Closed handler is attached here.
            Dim mizKetab As New Abyat(My.Settings.PostehEntekhaby)
            AddHandler mizKetab.Closed, AddressOf Me.WindowAbyat_Closed

        End If

    End Sub

    ''' <summary>
    ''' Shared by all page menu items and by NamyeshSafhehAsli. The flag is cleared first, so
    ''' timer-driven FlushMemory calls stop while the window is in use. Show comes before Navigate,
    ''' and the window is maximized after every navigation, even if the user had restored it.
    ''' </summary>
    Private Sub NamyeshMainWindow(uri As String)
        AzHafezehKharejKon = False

        Dim mainwn As MainWindow = Nothing

        ' When a MainWindow is already open it is reused, and navigation replaces its page.
        For Each v As Window In System.Windows.Application.Current.Windows
            If v.ToString().Contains("MainWindow") Then
                mainwn = CType(v, MainWindow)
                Exit For
            End If
        Next
        ' Only a newly constructed MainWindow gets Window_Closed attached. A reused one already
        ' has it from when it was created.
        If mainwn Is Nothing Then
            mainwn = New MainWindow
            AddHandler mainwn.Closed, AddressOf Me.Window_Closed
        End If

        mainwn.Show()
        mainwn._mainFrame.Navigate(New Uri(uri, System.UriKind.Relative))
        mainwn.WindowState = WindowState.Maximized

    End Sub


    Private Sub NamayeshHamahangSazi(s As Object, e As EventArgs)

        NamayeshHamahangSaziSMS()

    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so this method, and the menu click that called it, does not return
    ''' until the sync window closes.
    ''' </summary>
    Private Sub NamayeshHamahangSaziSMS()

        ' Only one sync window may be open at a time.
        For Each v As Window In System.Windows.Application.Current.Windows
            If v.ToString().Contains("HamahangSaziSMS") Then
                Exit Sub
            End If
        Next

        Dim hamahangSaziPanjereh As New HamahangSaziSMS

        ' ShowDialog returns Nullable(Of Boolean). Comparing Nothing to True yields Nothing, which
        ' If treats as False, so a dialog closed without a result takes the same path as False.
        Dim natijeh As Nullable(Of Boolean) = hamahangSaziPanjereh.ShowDialog
        ' The flag is cleared only when the dialog returns True. A cancelled or closed dialog
        ' leaves the menu item as it was.
        If natijeh = True Then
            My.Settings.NiazBeHamgamSazi = False

            My.Settings.Save()
            ' Visible is set from NiazBeHamgamSazi alone. NamayeshMainMenu recomputes it on the
            ' next opening using NiazBeHamgamSaziGoogleCalendar as well, so the item reappears
            ' there if that flag is still True.
            HamahangSaziToolStripMenuItem.Visible = My.Settings.NiazBeHamgamSazi

        End If

    End Sub

    ''' <summary>
    ''' Closed handler for the book window, whether it was opened at start or from the menu.
    ''' Clearing AbyatHast lets the menu open another one.
    ''' </summary>
    Private Sub WindowAbyat_Closed(sender As Object, e As EventArgs)
        AbyatHast = False
        ' Detaching the handler drops this object's subscription to the closed window's event.
        RemoveHandler CType(sender, Window).Closed, AddressOf Me.WindowAbyat_Closed
        sender = Nothing


        ' This restores the pinned mini calendar that was not opened while the book window was up.
        If My.Settings.PinMinCal = True Then
            Dim taghvimKoochak As wMinCal = Nothing
            For Each v As Window In System.Windows.Application.Current.Windows
                If v.ToString().Contains("wMinCal") Then
                    taghvimKoochak = CType(v, wMinCal)
                    Exit For
                End If
            Next

            ' An already open calendar is only shown again, not rewired, so it keeps its single
            ' Closed handler.
            If taghvimKoochak Is Nothing Then
                taghvimKoochak = New wMinCal
                AddHandler taghvimKoochak.NamyeshSafhehAsli, AddressOf NamyeshSafhehAsli
                AddHandler taghvimKoochak.Closed, AddressOf Me.Window_Closed
            End If
            taghvimKoochak.Show()

        End If

        ' FlushMemory runs here unconditionally, before AzHafezehKharejKon is set back to True.
        FlushMemory()
        AzHafezehKharejKon = True

    End Sub

    ''' <summary>
    ''' Closed handler shared by MainWindow, the mini calendar, the reminder window and the
    ''' prayer-time window. It detaches itself from the closed window, calls FlushMemory and sets
    ''' AzHafezehKharejKon back to True, so the timer-driven flushes resume.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs)

        RemoveHandler CType(sender, Window).Closed, AddressOf Me.Window_Closed
        sender = Nothing

        FlushMemory()
        AzHafezehKharejKon = True

    End Sub

    ''' <summary>
    ''' Fires once a minute, the interval set in InitializeComponent. Reminders are checked before
    ''' prayer times, so a reminder window and a prayer-time alert can appear on the same tick.
    ''' </summary>
    Private Sub dispatcherTimer_Tick(sender As Object, e As EventArgs)

        SalJary = Shamsi.GetYear(Now)
        MahJary = Shamsi.GetMonth(Now)
        RoozJary = Shamsi.GetDayOfMonth(Now)
        GerftanPayamha()
        NamyeshOwghatSharee()

        'در زمان تغییر روز
        If (Now.Hour = 0 AndAlso Now.Minute = 0) Or (Now.Hour = 0 AndAlso Now.Minute = 1) Then

            ' The refresh runs on ticks at 00:00 and 00:01. A tick that lands a little after
            ' midnight still refreshes the pinned calendar, and when both ticks fall in that range
            ' it is refreshed twice.
            If My.Settings.PinMinCal = True Then
                Dim taghvimKoochak As wMinCal = Nothing
                For Each v As Window In System.Windows.Application.Current.Windows
                    If v.ToString().Contains("wMinCal") Then
                        taghvimKoochak = CType(v, wMinCal)
                        taghvimKoochak.RefreshMinCal()
                        Exit For
                    End If
                Next
            End If

        End If

        ' Same gate as in ZamanTaghirKard: no flush while a tray-opened window is up.
        If AzHafezehKharejKon = True Then
            FlushMemory()
        End If
    End Sub

    ''' <summary>
    ''' تایمر نمایش کتاب خاموش در نوار متنی بالایی
    ''' </summary>
    Private Sub dispatcherTimerYekbar_Tick(sender As Object, e As EventArgs)

        ' Zero stops this timer for the rest of the run. It is created only at startup, and only
        ' when the value is above zero.
        If My.Settings.DaghighehYekbar = 0 Then
            CType(sender, DispatcherTimer).Stop()
        Else
            ' The interval is re-read on every tick, so a changed DaghighehYekbar takes effect
            ' from the next tick without a restart.
            CType(sender, DispatcherTimer).Interval = New TimeSpan(0, My.Settings.DaghighehYekbar, 0)

            Dim KodamKetab As Integer
            ' A Static local keeps its value between ticks of this timer. It starts at 0, which
            ' means no excerpt index has been chosen yet.
            Static KodamRooz As Integer

            ' Each entry of KetabHayEntekhaby is used as a file name, without the .xml extension,
            ' in the KetabKhaneh folder.
            If My.Settings.KetabHayEntekhaby.Count > 0 Then
                ' The chosen index is treated as one-based, so one is subtracted when indexing the
                ' list.
                KodamKetab = SubVaFuncEshteraky.RandomSelect(1, My.Settings.KetabHayEntekhaby.Count)

                ' The path is relative to the working folder (the program's folder), not FileManKojast.
                Dim xmlDocTempKetab As XDocument = XDocument.Load(".\KetabKhaneh\" & My.Settings.KetabHayEntekhaby(KodamKetab - 1) & ".xml")

                ' The query reads the Matn attribute of every Item element in the book namespace.
                ' It is lazy, so matn.Count and each index into matn walk the loaded document
                ' again.
                Dim matn = From elm In xmlDocTempKetab.Descendants(TavabeKetab.NamespaceKetab & "Item") Select m = elm.@Matn

                ' The Info elements are read only for the balloon title below.
                Dim EtelaatKetab = From elm In xmlDocTempKetab.Descendants(TavabeKetab.NamespaceKetab & "Info") Select elm


                ' KodamRooz is reset to 0 at the end of every successful pass, so this branch
                ' picks a new random excerpt index on each tick.
                If KodamRooz = 0 Then
                    KodamRooz = SubVaFuncEshteraky.RandomSelect(1, matn.Count)
                End If

                ' Together with the next check, this keeps the index inside 1 to matn.Count.
                ' Example: with 5 items, a value of 7 wraps to 1 and a value of -2 becomes 5.
                If KodamRooz > matn.Count Then
                    KodamRooz = 1
                End If

                If KodamRooz < 1 Then
                    KodamRooz = matn.Count
                End If


                ' Matn holds XamlPackage content as a string. Loading it into a TextRange gives
                ' the plain text the balloon needs.
                Using valueasstream As System.IO.MemoryStream = SubVaFuncEshteraky.StringtoMS(matn(KodamRooz - 1))

                    ' An empty FlowDocument is created and a TextRange spans its whole content.
                    ' Load then replaces that content with the package, so textRange.Text is the
                    ' excerpt as plain text.
                    Dim textRange As System.Windows.Documents.TextRange
                    Dim flowDoc As New System.Windows.Documents.FlowDocument
                    ' Load the contents of the memory stream into the text range object.
                    textRange = New System.Windows.Documents.TextRange(flowDoc.ContentStart, flowDoc.ContentEnd)
                    textRange.Load(valueasstream, System.Windows.DataFormats.XamlPackage)

                    SysTrayIcon.BalloonTipText = textRange.Text
                    ' The attribute axis on a sequence yields the attribute of the first Info
                    ' element only.
                    SysTrayIcon.BalloonTipTitle = EtelaatKetab.@NamFarsi
                    flowDoc = Nothing
                    textRange = Nothing

                End Using

                xmlDocTempKetab = Nothing
                matn = Nothing
                EtelaatKetab = Nothing
                ' KodamRooz is Static, and resetting it to zero makes the next tick pick a fresh
                ' random excerpt.
                KodamRooz = Nothing
            Else
                ' With no book chosen, a fixed notice is shown instead. BalloonTipIcon is set only
                ' in this branch, so an excerpt balloon shown later keeps whatever icon was last
                ' set.
                SysTrayIcon.BalloonTipText = "لطفا با رفتن به قسمت کتابخانه حداقل یک کتاب را جهت نمایش انتخاب کنید"
                SysTrayIcon.BalloonTipTitle = "توجه"
                SysTrayIcon.BalloonTipIcon = ToolTipIcon.Info
            End If
            ' Shows the text and title set above and asks for a 10000 ms display.
            SysTrayIcon.ShowBalloonTip(10000)

        End If

    End Sub


    ''' <summary>
    ''' Shows every waiting reminder whose time is at or before the current minute, then rewrites
    ''' Persian AM/PM markers in the stored times into sortable form. The cutoff has its seconds
    ''' zeroed. Example: at 10:30:40 the cutoff is 10:30:00, so an item stored for 10:30:00 is due
    ''' but one stored for 10:31:00 is not.
    ''' </summary>
    Private Sub GerftanPayamha()
        ' Declared outside the loop so the last loaded document can be cleared after the loop
        ' ends.
        Dim xmlDocTempFehrestEntezar As XDocument

        Dim PayamhaFehrestEntezar As IEnumerable(Of XElement)

        ' Each pass reloads the file. The FormatException branch converts the old-style times and
        ' then uses Continue While, so the whole query runs again on the rewritten file. The loop
        ' ends after a pass that throws no FormatException, or in that branch when no time has a
        ' marker to convert.
        While True
            ' The file lives under FileManKojast and was created empty by InitializeComponent on
            ' first run. Only FormatException is handled below. Any other exception from Load or
            ' the queries propagates to the caller, such as a missing or malformed file, or an
            ' ItemEntezar without a ZamanYadavari attribute, whose Value read fails on Nothing.
            xmlDocTempFehrestEntezar = XDocument.Load(FileManKojast & "\" & "Yadavariha\FehrestEntezar.xml")

            ' The Try covers both the due-item query and the marker conversion. Only a
            ' FormatException takes the Catch branch.
            Try

                'دریافت پیام های منتظر نمایش در زمان فعلی

                PayamhaFehrestEntezar = From elm In xmlDocTempFehrestEntezar.Descendants("{http://tempuri.org/FehrestEntezar.xsd}ItemEntezar")
                                        Where DateTime.Parse(elm.Attribute("ZamanYadavari").Value, System.Globalization.CultureInfo.InvariantCulture) <= New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)

                ' The LINQ query is lazy, so DateTime.Parse first runs here at Count. That keeps a
                ' FormatException from an old-format ZamanYadavari inside the Try. Moving the
                ' Count, or enumerating the query outside the Try, would let that exception
                ' escape.
                Dim TedadPayamhaMonaghezezat As Integer = PayamhaFehrestEntezar.Count

                'یافتن پنجره پیام ها در صورت وجود
                If TedadPayamhaMonaghezezat > 0 Then
                    Dim PayamHa As Payam = Nothing
                    For Each v As Window In System.Windows.Application.Current.Windows
                        ' An open reminder window is reused only when its Name is "Payam" and its
                        ' Tag is "Hast". Otherwise a new window is constructed, filled and shown.
                        If v.Name = "Payam" AndAlso v.Tag = "Hast" Then
                            PayamHa = CType(v, Payam)
                            Exit For
                        End If
                    Next

                    ' A new reminder window gets Window_Closed, so closing it resumes the flushes.
                    If PayamHa Is Nothing Then
                        PayamHa = New Payam
                        AddHandler PayamHa.Closed, AddressOf Me.Window_Closed
                    End If
                    ' Each due item's IDYadavari is added to the window. GerftanEtelaatPayamHa is
                    ' called once, after all ids are in, and Show comes last.
                    For Each elm In PayamhaFehrestEntezar
                        PayamHa.AfzoodanPayam(elm.Attribute("IDYadavari").Value)
                    Next

                    PayamHa.GerftanEtelaatPayamHa()
                    PayamHa.Show()
                End If

                'دریافت پیام های منتظر بخاطر تسلط دیتاپارسر قدیمی بر نگارش جدید

                PayamhaFehrestEntezar = From elm In xmlDocTempFehrestEntezar.Descendants("{http://tempuri.org/FehrestEntezar.xsd}ItemEntezar")
                                        Where elm.Attribute("ZamanYadavari").Value.ToString().Contains("ب.ظ") Or elm.Attribute("ZamanYadavari").Value.ToString().Contains("ق.ظ")

                ' Same conversion as in the Catch branch. It runs only on a pass where every time
                ' parsed, so it rewrites just the marker items that the parse accepted.
                For Each elm In PayamhaFehrestEntezar
                    Dim zamaN As String = elm.Attribute("ZamanYadavari").Value.ToString()

                    ' Only one marker is replaced per value, and the PM marker is checked first.
                    ' Example: a value ending in the PM marker after 2:30:00 becomes 2:30:00 PM
                    ' and, after CDate and format "s", is written with hour 14.
                    If zamaN.Contains("ب.ظ") Then
                        zamaN = zamaN.Replace("ب.ظ", "PM")
                    Else
                        zamaN = zamaN.Replace("ق.ظ", "AM")
                    End If

                    ' Format "s" writes yyyy-MM-ddTHH:mm:ss. DateTime.Parse with InvariantCulture
                    ' reads that form back, so a converted item never raises FormatException
                    ' again. CDate reads the value in the current culture once the markers have
                    ' become PM or AM.
                    elm.Attribute("ZamanYadavari").Value = (CDate(zamaN).ToString("s"))

                Next

                ' The file is saved on every call, even when nothing was converted. This happens
                ' once a minute from the timer.
                xmlDocTempFehrestEntezar.Save(FileManKojast & "\" & "Yadavariha\FehrestEntezar.xml")

                PayamhaFehrestEntezar = Nothing

            Catch exep As FormatException

                'دریافت پیام های منتظر بخاطر تسلط دیتاپارسر قدیمی بر نگارش جدید

                PayamhaFehrestEntezar = From elm In xmlDocTempFehrestEntezar.Descendants("{http://tempuri.org/FehrestEntezar.xsd}ItemEntezar")
                                        Where elm.Attribute("ZamanYadavari").Value.ToString().Contains("ب.ظ") Or elm.Attribute("ZamanYadavari").Value.ToString().Contains("ق.ظ")

                ' A time that fails to parse and has no marker to convert would fail the same way
                ' on every pass, so the loop ends here instead of running again.
                If PayamhaFehrestEntezar.Count = 0 Then Exit While

                For Each elm In PayamhaFehrestEntezar
                    Dim zamaN As String = elm.Attribute("ZamanYadavari").Value.ToString()

                    If zamaN.Contains("ب.ظ") Then
                        zamaN = zamaN.Replace("ب.ظ", "PM")
                    Else
                        zamaN = zamaN.Replace("ق.ظ", "AM")
                    End If

                    ' CDate reads the text in the current culture. If it cannot, it throws an
                    ' InvalidCastException, which is not a FormatException and so is not handled
                    ' in this method.
                    elm.Attribute("ZamanYadavari").Value = (CDate(zamaN).ToString("s"))

                Next
                xmlDocTempFehrestEntezar.Save(FileManKojast & "\" & "Yadavariha\FehrestEntezar.xml")
                PayamhaFehrestEntezar = Nothing

                Continue While


            End Try

            ' Reached only when the Try finished without a FormatException.
            Exit While

        End While

        xmlDocTempFehrestEntezar = Nothing

    End Sub

    ''' <summary>
    ''' Raises the prayer-time alert at the stored minute, then works out the next event.
    ''' KodamOwghatSharee holds which of the five times is next (0 to 4, in ProcessALL output order)
    ''' and OwghatShareeBaady holds when.
    ''' </summary>
    Private Sub NamyeshOwghatSharee()

        'Namayesh Owghat Sharee

        If My.Settings.ShahrEntekhaby = "هیچ کدام" Then
            ' The sentinel city value turns prayer alerts off, and no next time is stored.
            Exit Sub
        Else
            ' The stored time always has zero seconds, so it can match this minute-truncated value
            ' only during that one minute. If the tick misses that minute, the alert is skipped
            ' and the ElseIf branch schedules the next event.
            If New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0) = My.Settings.OwghatShareeBaady Then

                ' Azan set to "0" suppresses only the window. The balloon below still shows for
                ' every entry.
                If My.Settings.Azan <> "0" Then

                    ' The window appears only for entries 0, 2 and 4, and only when Azan is not
                    ' "0". Entries 1 and 3 get just the balloon.
                    If Not (My.Settings.KodamOwghatSharee = 1 Or My.Settings.KodamOwghatSharee = 3) Then
                        ' AzHafezehKharejKon stays False until this window closes through
                        ' Window_Closed.
                        AzHafezehKharejKon = False
                        Dim mow As New NamayeshOwghatSharee
                        AddHandler mow.Closed, AddressOf Me.Window_Closed
                        mow.Show()
                    End If
                End If

                Dim BalloonText As String = Nothing

                ' Values outside 0 to 4 match no case and leave BalloonText as Nothing.
                Select Case My.Settings.KodamOwghatSharee
                    Case 0
                        BalloonText = String.Format("{0} {1} {2} {3}", "اذان", "صبح", "به افق", My.Settings.ShahrEntekhaby)
                    Case 1
                        BalloonText = String.Format("{0} {1} {2}", "طلوع", "خورشید به افق", My.Settings.ShahrEntekhaby)
                    Case 2
                        BalloonText = String.Format("{0} {1} {2} {3}", "اذان", "ظهر", "به افق", My.Settings.ShahrEntekhaby)
                    Case 3
                        BalloonText = String.Format("{0} {1} {2}", "غروب", "خورشید به افق", My.Settings.ShahrEntekhaby)
                    Case 4
                        BalloonText = String.Format("{0} {1} {2} {3}", "اذان", "مغرب", "به افق", My.Settings.ShahrEntekhaby)
                End Select

                ' The title is fixed and the text depends on the entry. The display is requested
                ' for 2000 ms, with no icon.
                SysTrayIcon.ShowBalloonTip(2000, "اوقات شرعی", BalloonText, ToolTipIcon.None)

                BalloonText = Nothing

            ElseIf New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0) > My.Settings.OwghatShareeBaady Then

                ' These strings receive the five computed times from ProcessALL and are reset
                ' before each day the loop tries.
                Dim EmsooliAzanSobh As String = Nothing
                Dim EmsooliTolooEffogh As String = Nothing
                Dim EmsooliAzanZohr As String = Nothing
                Dim EmsooliGhoroobeEffogh As String = Nothing
                Dim EmsooliAzanMaghreb As String = Nothing


                ' One calculator instance serves every day the loop tries.
                Dim clsOwg As New clsOvghatSharee


                ' RoozBaady starts as Now, time of day included. Only its date parts and its
                ' Shamsi month and day are used below, and AddDays keeps the time of day.
                Dim RoozBaady As Date = Now
                Dim AzanSobh As Date
                Dim TolooEffogh As Date
                Dim AzanZohr As Date
                Dim GhoroobeEffogh As Date
                Dim AzanMaghreb As Date

                Dim ZamanAzanSobh As DateTime
                Dim ZamanTolooEffogh As DateTime
                Dim ZamanAzanZohr As DateTime
                Dim ZamanGhoroobeEffogh As DateTime
                Dim ZamanAzanMaghreb As DateTime

                ' Starts from today and moves forward one day at a time until the last of the five
                ' times is not yet past. After that day's last event, the next day's times are
                ' used instead.
                Do
                    EmsooliAzanSobh = Nothing
                    EmsooliTolooEffogh = Nothing
                    EmsooliAzanZohr = Nothing
                    EmsooliGhoroobeEffogh = Nothing
                    EmsooliAzanMaghreb = Nothing

                    ' ProcessALL takes a zero-based month and day, hence the minus one on both.
                    ' Its five outputs come back as strings in the fixed order used for ZamanAzanSobh
                    ' to ZamanAzanMaghreb, and CDate parses them.
                    clsOwg.ProcessALL(TaghvimShamsi.Shamsi.GetMonth(RoozBaady) - 1, TaghvimShamsi.Shamsi.GetDayOfMonth(RoozBaady) - 1, My.Settings.ToolGoghrafyaeiShahrEntekhaby, My.Settings.ArzGoghrafyaeiShahrEntekhaby, EmsooliAzanSobh, EmsooliTolooEffogh, EmsooliAzanZohr, EmsooliGhoroobeEffogh, EmsooliAzanMaghreb)

                    ' CDate parses in the current culture. Only the hour and minute of the results
                    ' are used afterwards.
                    AzanSobh = CDate(EmsooliAzanSobh)
                    TolooEffogh = CDate(EmsooliTolooEffogh)
                    AzanZohr = CDate(EmsooliAzanZohr)
                    GhoroobeEffogh = CDate(EmsooliGhoroobeEffogh)
                    AzanMaghreb = CDate(EmsooliAzanMaghreb)

                    ' With OwghatTabestany set, months 1 to 6 are shifted one hour later. Month 1
                    ' day 1 and month 6 day 31 get the hour added and removed again, so those two
                    ' days end up unshifted.
                    If My.Settings.OwghatTabestany = True Then

                        ' Months 7 to 12 are left unshifted. Example: with OwghatTabestany on, a
                        ' Maghreb time of 19:45 in month 3 becomes 20:45.
                        If TaghvimShamsi.Shamsi.GetMonth(RoozBaady) > 6 Then
                            'Do nothing
                        Else
                            ' AddHours works on the whole Date, so 23:30 becomes 00:30 of the next
                            ' day. Only hour 0 and minute 30 are kept below.
                            AzanSobh = AzanSobh.AddHours(1)
                            TolooEffogh = TolooEffogh.AddHours(1)
                            AzanZohr = AzanZohr.AddHours(1)
                            GhoroobeEffogh = GhoroobeEffogh.AddHours(1)
                            AzanMaghreb = AzanMaghreb.AddHours(1)

                            If (TaghvimShamsi.Shamsi.GetMonth(RoozBaady) = 6 AndAlso TaghvimShamsi.Shamsi.GetDayOfMonth(RoozBaady) = 31) Or (TaghvimShamsi.Shamsi.GetMonth(RoozBaady) = 1 AndAlso TaghvimShamsi.Shamsi.GetDayOfMonth(RoozBaady) = 1) Then

                                ' تنظیم ساعت شرعی در ابتدای شروع به کار ساعت تابستانی
                                AzanSobh = AzanSobh.AddHours(-1)
                                TolooEffogh = TolooEffogh.AddHours(-1)
                                AzanZohr = AzanZohr.AddHours(-1)
                                GhoroobeEffogh = GhoroobeEffogh.AddHours(-1)
                                AzanMaghreb = AzanMaghreb.AddHours(-1)

                            End If

                        End If

                    End If

                    ' Only the hour and minute of each computed time are kept. They are placed on
                    ' the Gregorian date of RoozBaady with zero seconds, which keeps the equality
                    ' test above workable.
                    ZamanAzanSobh = New DateTime(RoozBaady.Year, RoozBaady.Month, RoozBaady.Day, AzanSobh.Hour, AzanSobh.Minute, 0)
                    ZamanTolooEffogh = New DateTime(RoozBaady.Year, RoozBaady.Month, RoozBaady.Day, TolooEffogh.Hour, TolooEffogh.Minute, 0)
                    ZamanAzanZohr = New DateTime(RoozBaady.Year, RoozBaady.Month, RoozBaady.Day, AzanZohr.Hour, AzanZohr.Minute, 0)

                    ZamanGhoroobeEffogh = New DateTime(RoozBaady.Year, RoozBaady.Month, RoozBaady.Day, GhoroobeEffogh.Hour, GhoroobeEffogh.Minute, 0)
                    ZamanAzanMaghreb = New DateTime(RoozBaady.Year, RoozBaady.Month, RoozBaady.Day, AzanMaghreb.Hour, AzanMaghreb.Minute, 0)

                    ' The last time of the day is the test. Example: at 21:00 with today's Maghreb
                    ' at 19:45, RoozBaady moves to tomorrow, and tomorrow's Sobh is then the first
                    ' time after now.
                    If ZamanAzanMaghreb >= Now() Then Exit Do


                    RoozBaady = RoozBaady.AddDays(1)
                Loop

                ' The first time strictly after now is chosen, checking from the earliest event to
                ' the latest.
                If ZamanAzanSobh > Now() Then
                    My.Settings.KodamOwghatSharee = 0
                    My.Settings.OwghatShareeBaady = ZamanAzanSobh
                ElseIf ZamanTolooEffogh > Now() Then
                    My.Settings.KodamOwghatSharee = 1
                    My.Settings.OwghatShareeBaady = ZamanTolooEffogh
                ElseIf ZamanAzanZohr > Now() Then
                    My.Settings.KodamOwghatSharee = 2
                    My.Settings.OwghatShareeBaady = ZamanAzanZohr
                ElseIf ZamanGhoroobeEffogh > Now() Then
                    My.Settings.KodamOwghatSharee = 3
                    My.Settings.OwghatShareeBaady = ZamanGhoroobeEffogh
                ElseIf ZamanAzanMaghreb > Now() Then
                    My.Settings.KodamOwghatSharee = 4
                    My.Settings.OwghatShareeBaady = ZamanAzanMaghreb
                End If

                ' If none of the five times is strictly after now, which happens only when Maghreb
                ' equals Now exactly, the stored settings keep their old values. Save still runs.
                My.Settings.Save()

                EmsooliAzanSobh = Nothing
                EmsooliTolooEffogh = Nothing
                EmsooliAzanZohr = Nothing
                EmsooliGhoroobeEffogh = Nothing
                EmsooliAzanMaghreb = Nothing

                ZamanAzanSobh = Nothing
                ZamanTolooEffogh = Nothing
                ZamanAzanZohr = Nothing
                ZamanGhoroobeEffogh = Nothing
                ZamanAzanMaghreb = Nothing


                AzanSobh = Nothing
                TolooEffogh = Nothing
                AzanZohr = Nothing
                GhoroobeEffogh = Nothing
                AzanMaghreb = Nothing

                clsOwg = Nothing

            End If

        End If

    End Sub


    ''' <summary>
    ''' Handler for the menu's Opening event. e is never changed, so the menu always opens.
    ''' </summary>
    Private Sub NamayeshMainMenu(s As Object, e As CancelEventArgs)
        ' Visibility is recomputed on every menu opening, so the item shows while either sync flag
        ' is still set.
        If My.Settings.NiazBeHamgamSazi = False AndAlso My.Settings.NiazBeHamgamSaziGoogleCalendar = False Then
            HamahangSaziToolStripMenuItem.Visible = False
        Else
            HamahangSaziToolStripMenuItem.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' Called from the home menu item and from the wMinCal NamyeshSafhehAsli event. The
    ''' TaghvimPishFrazKhaneh setting picks the monthly or the daily calendar page.
    ''' </summary>
    Private Sub NamyeshSafhehAsli()
        ' Any value other than TaghvimMahaneh opens the daily view.
        If My.Settings.TaghvimPishFrazKhaneh = "TaghvimMahaneh" Then
            NamyeshMainWindow("Taghvim\TaghvimMahaneh\TaghvimMahaneh.xaml")
        Else
            NamyeshMainWindow("Taghvim\TaghvimRoozaneh\TaghvimRoozaneh.xaml")
        End If

    End Sub

    ''' <summary>
    ''' The texts are rebuilt each time the submenu opens, so they show the current date.
    ''' </summary>
    Private Sub TarikhToClipboardToolStripMenuItem_DropDownOpening(s As Object, e As EventArgs)
        ' The handlers added below on the last opening are taken off first, so each item has one.
        For Each t As ToolStripItem In TarikhToClipboardToolStripMenuItem.DropDownItems
            ' RemoveHandler for a handler that is not attached does nothing, so the first opening,
            ' before any handler exists, passes through here without effect.
            RemoveHandler t.Click, AddressOf mnutClipboard_Click
        Next
        ' Mid from position 3 keeps the last two digits of a four-digit year.
        t1ToolStripMenuItem.Text = String.Format("{0}/{1}/{2}", Shamsi.GetDayOfMonth(Now), Shamsi.GetMonth(Now), Mid(Shamsi.GetYear(Now).ToString(), 3))
        ' The formats in order: t1 d/m/yy, t2 d/m/yyyy, t3 yy/m/d, t4 yyyy/m/d. t5 to t7 give the
        ' day and month name with no year, a short year or the full year. t8 to t12 put the
        ' weekday name first, and t11 and t12 add a fixed word before the year. t13 joins weekday,
        ' day, month name and year with commas and no spaces. Day and month are not zero-padded.
        AddHandler t1ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t2ToolStripMenuItem.Text = String.Format("{0}/{1}/{2}", Shamsi.GetDayOfMonth(Now), Shamsi.GetMonth(Now), Shamsi.GetYear(Now))
        AddHandler t2ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t3ToolStripMenuItem.Text = String.Format("{0}/{1}/{2}", Mid(Shamsi.GetYear(Now).ToString(), 3), Shamsi.GetMonth(Now), Shamsi.GetDayOfMonth(Now))
        AddHandler t3ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t4ToolStripMenuItem.Text = String.Format("{0}/{1}/{2}", Shamsi.GetYear(Now), Shamsi.GetMonth(Now), Shamsi.GetDayOfMonth(Now))
        AddHandler t4ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        ' NamMahHayShamsi is indexed from zero, so Shamsi month 1 reads entry 0.
        t5ToolStripMenuItem.Text = String.Format("{0} {1}", Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1))
        AddHandler t5ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t6ToolStripMenuItem.Text = String.Format("{0} {1} {2}", Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Mid(Shamsi.GetYear(Now).ToString(), 3))
        AddHandler t6ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t7ToolStripMenuItem.Text = String.Format("{0} {1} {2}", Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Shamsi.GetYear(Now))
        AddHandler t7ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t8ToolStripMenuItem.Text = String.Format("{0} {1} {2}", NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi((Shamsi.GetMonth(Now) - 1)))
        AddHandler t8ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t9ToolStripMenuItem.Text = String.Format("{0} {1} {2} {3}", {NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Mid(Shamsi.GetYear(Now).ToString(), 3)})
        AddHandler t9ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t10ToolStripMenuItem.Text = String.Format("{0} {1} {2} {3}", {NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Shamsi.GetYear(Now)})
        AddHandler t10ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t11ToolStripMenuItem.Text = String.Format("{0} {1} {2} ماه {3}", NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Mid(Shamsi.GetYear(Now).ToString(), 3))
        AddHandler t11ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t12ToolStripMenuItem.Text = String.Format("{0} {1} {2} ماه {3}", NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Shamsi.GetYear(Now))
        AddHandler t12ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
        t13ToolStripMenuItem.Text = String.Format("{0},{1},{2},{3}", {NamRoozhayHafteh(Weekday(Now, vbSaturday) - 1), Shamsi.GetDayOfMonth(Now), NamMahHayShamsi(Shamsi.GetMonth(Now) - 1), Shamsi.GetYear(Now)})
        AddHandler t13ToolStripMenuItem.Click, AddressOf mnutClipboard_Click
    End Sub

    ''' <summary>
    ''' Shared, so there is one icon for the process, reachable as TaskTray.SysTrayIcon without an
    ''' instance. Each InitializeComponent call assigns a new one.
    ''' </summary>
    Public Shared SysTrayIcon As NotifyIcon
    ''' <summary>
    ''' Built by InitializeComponent and filled by BuildMenu, then attached as the icon's
    ''' ContextMenuStrip.
    ''' </summary>
    Private MainMenu As ContextMenuStrip
    Private KhoroojToolStripMenuItem As ToolStripMenuItem
    Private SafhehAsliToolStripMenuItem As ToolStripMenuItem
    Private MizKetabMenuItem As ToolStripMenuItem
    Private YadavariToolStripMenuItem As ToolStripMenuItem
    Private SabtYadavariToolStripMenuItem As ToolStripMenuItem
    Private ModireyatYadavariHaToolStripMenuItem As ToolStripMenuItem
    Private TanzimatToolStripMenuItem As ToolStripMenuItem
    Private KetabKhanehToolStripMenuItem As ToolStripMenuItem
    Private DaftarTelephoneToolStripMenuItem As ToolStripMenuItem
    Private AbzarToolStripMenuItem As ToolStripMenuItem
    Private HamahangSaziToolStripMenuItem As ToolStripMenuItem
    Private DarbarehToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent creates it and passes it to the NotifyIcon and ContextMenuStrip
    ''' constructors, which add those components to it.
    ''' </summary>
    Private components As IContainer = Nothing
    Private TarikhToClipboardToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' t1 to t13 have no text until the submenu first opens.
    ''' </summary>
    Private t1ToolStripMenuItem As ToolStripMenuItem
    Private t2ToolStripMenuItem As ToolStripMenuItem
    Private t3ToolStripMenuItem As ToolStripMenuItem
    Private t4ToolStripMenuItem As ToolStripMenuItem
    Private t5ToolStripMenuItem As ToolStripMenuItem
    Private t6ToolStripMenuItem As ToolStripMenuItem
    Private t7ToolStripMenuItem As ToolStripMenuItem
    Private t8ToolStripMenuItem As ToolStripMenuItem
    Private t9ToolStripMenuItem As ToolStripMenuItem
    Private t10ToolStripMenuItem As ToolStripMenuItem
    Private t11ToolStripMenuItem As ToolStripMenuItem
    Private t12ToolStripMenuItem As ToolStripMenuItem
    Private t13ToolStripMenuItem As ToolStripMenuItem
#End Region 'System Tray
End Class
