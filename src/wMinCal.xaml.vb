' A small calendar window places itself at the bottom-right of the screen work area, shows the
' picked day's Gregorian and Hijri dates, and lists events for that day read from XML files. When
' the embedded calendar reports a new Shamsi date, the window converts it to a Date and passes it
' to the date-text and event helpers. A double-click on a day opens the main window, or reuses an
' open one, on the planning page for that day. The PinMinCal setting decides whether losing focus
' closes the window, and a message hook added on load handles hit testing.
Imports System.Windows
Imports System.Windows.Interop
Imports System.Runtime.InteropServices
Imports <xmlns="http://tempuri.org/Rokhdadha.xsd">


Public Class wMinCal
    Public Event NamyeshSafhehAsli()

    Private Const WM_NCHITTEST As Integer = 132&  ' Window
    Private Const WA_ACTIVE As Long = 1           ' Window Active

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        Dim WorkingArea As Rect = Windows.SystemParameters.WorkArea
        ' Width and Height come from the XAML, so the window's bottom-right corner meets the work
        ' area's bottom-right corner, above the taskbar.
        Me.Left = WorkingArea.Right - Me.Width
        Me.Top = WorkingArea.Bottom - Me.Height

        myMinCal.NamayeshPayamHa = My.Settings.NamayeshRoozHayPayamDarDarMinCal
    End Sub


    ' -------------------------------------------------------------------------
    '   Methods
    ' -------------------------------------------------------------------------

    Private Shared Function WndProc(ByVal hwnd As System.IntPtr, ByVal msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr, ByRef handled As Boolean) As System.IntPtr
        ' Returning 1 for WM_NCHITTEST tells Windows the point is in the client area, and setting
        ' handled stops WPF from processing that message further.
        Select Case msg
            Case WM_NCHITTEST
                handled = True
                Return New System.IntPtr((1))
        End Select

        ' Every other message returns zero with handled left False, so WPF processes it normally.
        Return Nothing
    End Function

    Private Sub TarikhHayMoadel(ByVal mDate As Date)
        ' Month name arrays are zero-based, so month 1 reads index 0.
        txtbMiladi.Text = String.Format("{0} {1} {2}", mDate.Day, DateConvertor.NamMahHayMiladi(mDate.Month - 1), mDate.Year)
        Using mGhamary = New Ghamary
            txtbQamry.Text = String.Format("{0} {1} {2}", mGhamary.GetDayOfMonth(mDate), DateConvertor.NamMahHayHijri(mGhamary.GetMonth(mDate) - 1), mGhamary.GetYear(mDate))
        End Using
    End Sub

    Private Sub MohasebehRokhdadhayRooz(ByVal mDate As Date)
        Dim mRokhdadha As XDocument
        Dim m_mah As Byte = 0
        Dim m_rooz As Byte = 0
        Dim g_mah As Byte = 0
        Dim g_rooz As Byte = 0
        Dim mGhamary As New Ghamary
        Dim mStringCollection As New Specialized.StringCollection
        ' Each selected event file is loaded in turn. Items match by NoveTaghvim: 0 uses the
        ' Shamsi month and day, 1 uses the Hijri month and day, and 2 uses the Gregorian month and
        ' day.
        For Each mRokhdadh As String In My.Settings.RokhdadhyEntekhaby
            ' The path is relative to the working folder, which the start sets to the program's folder.
            mRokhdadha = XDocument.Load(".\Rokhdadha\" & mRokhdadh & ".xml")
            m_mah = TaghvimShamsi.Shamsi.GetMonth(mDate)
            m_rooz = TaghvimShamsi.Shamsi.GetDayOfMonth(mDate)

            g_mah = mGhamary.GetMonth(mDate)
            g_rooz = mGhamary.GetDayOfMonth(mDate)

            Dim mShamsi = From elm In mRokhdadha...<Item>
                          Where CDbl(elm.@Mah) = m_mah AndAlso CDbl(elm.@Rooz) = m_rooz AndAlso CDbl(elm.@NoveTaghvim) = 0
            Dim mGhamari = From elm In mRokhdadha...<Item>
                          Where CDbl(elm.@Mah) = g_mah AndAlso CDbl(elm.@Rooz) = g_rooz AndAlso CDbl(elm.@NoveTaghvim) = 1
            ' Gregorian items are compared as text while the others go through CDbl. For 5 March,
            ' Mah "3" matches but "03" would not, whereas a Shamsi Mah of "03" still equals 3.
            Dim mMiladi = From elm In mRokhdadha...<Item>
                          Where elm.@Mah = mDate.Month.ToString AndAlso elm.@Rooz = mDate.Day.ToString AndAlso CDbl(elm.@NoveTaghvim) = 2


            ' Titles are collected per file in settings order, with Shamsi, Hijri and Gregorian
            ' matches in that order, and duplicates are kept.
            If mShamsi.Count > 0 Then
                For Each mRokhdad In mShamsi
                    mStringCollection.Add(mRokhdad.@Onvan)
                Next
            End If

            If mGhamari.Count > 0 Then
                For Each mRokhdad In mGhamari
                    mStringCollection.Add(mRokhdad.@Onvan)
                Next
            End If

            If mMiladi.Count > 0 Then
                For Each mRokhdad In mMiladi
                    mStringCollection.Add(mRokhdad.@Onvan)
                Next
            End If

            mShamsi = Nothing
            mGhamari = Nothing
            mMiladi = Nothing
        Next
        m_mah = 0
        m_rooz = 0
        g_mah = 0
        g_rooz = 0
        mRokhdadha = Nothing
        mGhamary.Dispose()

        ' With no titles, a Persian message saying no event is recorded is shown. Otherwise titles
        ' are joined by "-", so A and B give "A-B".
        If mStringCollection.Count = 0 Then
            txtRokhdad.Text = "هیچ رخدادی ثبت نشده است ."
        Else
            txtRokhdad.Text = Nothing
            For Each mRokhdad In mStringCollection
                ' An empty first title leaves Text empty, so the next title is added without a
                ' separator.
                If txtRokhdad.Text = Nothing Then
                    txtRokhdad.Text = mRokhdad
                Else
                    txtRokhdad.Text &= "-" & mRokhdad
                End If
            Next
        End If


        mStringCollection.Clear()
        mStringCollection = Nothing

    End Sub

    Private Sub wMinCal_Deactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivated
        ' The window closes on deactivation only while it is unpinned.
        If My.Settings.PinMinCal = False Then
            Me.Owner = Nothing
            Me.Close()
        End If
    End Sub
    Public Sub RefreshMinCal()
        myMinCal.NamayeshPayamHa = My.Settings.NamayeshRoozHayPayamDarDarMinCal
        myMinCal.AmadehSaziRoozHa(-1, 0, 0)
    End Sub

    Private Sub wMinCal_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If My.Settings.PinMinCal = False Then
            Pin.IsChecked = False
        Else
            Pin.IsChecked = True
        End If
        myMinCal.AmadehSaziRoozHa(-1, 0, 0)

        ' The hook needs the window handle, which exists by Loaded but not in the constructor.
        Dim source As HwndSource = HwndSource.FromHwnd((New WindowInteropHelper(Me)).Handle)
        source.AddHook(New HwndSourceHook(AddressOf WndProc))
        Me.Window.Activate()
    End Sub

    ''' <summary>
    ''' The click flips the setting, keeps the toggle in step with it, and saves at once so the pin
    ''' state persists.
    ''' </summary>
    Private Sub Pin_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Pin.Click
        If My.Settings.PinMinCal = True Then
            My.Settings.PinMinCal = False
            Pin.IsChecked = False
        Else
            My.Settings.PinMinCal = True
            Pin.IsChecked = True
        End If
        My.Settings.Save()
    End Sub

    Private Sub SafhehAsli_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SafhehAsli.Click
        RaiseEvent NamyeshSafhehAsli()
    End Sub

    Private Sub myMinCal_RoozDBClickShod(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte) Handles myMinCal.RoozDBClickShod

        Dim mMainWindow As MainWindow = Nothing
        ' The main window is found by matching its type name in ToString, and a new one is created
        ' if none is open.
        For Each mWindow As System.Windows.Window In Application.Current.Windows
            If mWindow.ToString.Contains("MainWindow") Then
                mMainWindow = CType(mWindow, MainWindow)
                Exit For
            End If
        Next
        If mMainWindow Is Nothing Then mMainWindow = New MainWindow
        mMainWindow.Show()
        Try

            ' If the frame already shows the planning page, it gets the Shamsi parts directly.
            ' Otherwise the frame navigates with that day at 09:00, built in the Persian calendar
            ' and converted.
            If mMainWindow._mainFrame.Content.ToString.Contains("SabtBarnamehKari") Then
                TryCast(mMainWindow._mainFrame.Content, SabtBarnamehKari).IjadYadavriAzMinCal(s, m, r)
            Else
                mMainWindow._mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.Relative), DateConvertor.ShamsiToMiladi(New Date(s, m, r, 9, 0, 0, 0, New Globalization.PersianCalendar)))
            End If

        Catch ex As Exception
            mMainWindow._mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.Relative), DateConvertor.ShamsiToMiladi(New Date(s, m, r, 9, 0, 0, 0, New Globalization.PersianCalendar)))
        End Try
        mMainWindow.WindowState = WindowState.Maximized

        mMainWindow.Activate()
    End Sub

    Private Sub myMinCal_TarikhTaghirKard(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte) Handles myMinCal.TarikhTaghirKard
        ' Both helpers get the same converted Date for the new Shamsi day.
        TarikhHayMoadel(DateConvertor.ShamsiToMiladi(s, m, r))
        MohasebehRokhdadhayRooz(DateConvertor.ShamsiToMiladi(s, m, r))
    End Sub
End Class
