' Provides the handlers for a tools page with four tools: a converter between Solar Hijri,
' Gregorian, lunar Hijri and Hebrew dates; a day counter that adds or subtracts days, weeks,
' months or years; a working-day calculator; and a shift roster generator. Each tool reads its
' date in Solar Hijri and turns it into a Gregorian Date with DateConvertor. All calculation
' happens on that Date, and results are formatted back through Shamsi, Ghamary or HebrewCalendar.
' The weekday and holiday checkboxes are shared by both working-day functions, and
' MohasebehTatyliRasmiBedoonAkharHafteh reads holiday lists from My.Settings. The shift tool
' builds a list of ShiftKariItem, renders it as XAML through an XML literal, and shows it in a
' PrintPreview dialog.
Imports System.Globalization
Imports System.Xml.Linq
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports System.Xml

Partial Public Class HesabgarHa

#Region " Constructor "

    ''' <summary>
    ''' Presets the weekly-holiday checkboxes from the saved setting, so the working-day tools start
    ''' out excluding the user's chosen day off.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Select Case My.Settings.RoozTatylDarHafteh
            ' Setting values 1 to 7 map to Saturday through Friday. Any other value leaves every
            ' weekday box unchecked, so no weekday is excluded until the user ticks one.
            Case 1
                chSanbeh.IsChecked = True
            Case 2
                chYekShanbeh.IsChecked = True
            Case 3
                chDoShanbeh.IsChecked = True
            Case 4
                chSeShanbeh.IsChecked = True
            Case 5
                chCharShanbeh.IsChecked = True
            Case 6
                chPanjChanbeh.IsChecked = True
            Case 7
                chJomeh.IsChecked = True
            Case Else
        End Select
    End Sub

#End Region


#Region " Codes "

    ''' <summary>
    ''' Selecting everything on focus lets the next keystroke replace the whole month rather than
    ''' append to it.
    ''' </summary>
    Private Sub txtMah_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtMah.GotFocus
        txtMah.SelectAll()
    End Sub

    ''' <summary>
    ''' Once two characters are present, focus moves on to the year box, so the date is typed day,
    ''' then month, then year.
    ''' </summary>
    Private Sub txtMah_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtMah.TextChanged
        If Me.txtMah.Text.Length = 2 Then txtSal.Focus()
    End Sub

    ''' <summary>
    ''' Keys in IsActionKey pass through untouched. With a selection, the key replaces the selected
    ''' text, so the length limit is skipped. With two characters already present, the key is
    ''' swallowed and focus jumps to the year box.
    ''' </summary>
    Private Sub txtMah_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtMah.PreviewKeyDown
        If txtMah.IsActionKey(e.Key) Then Exit Sub
        If txtMah.SelectedText.Length > 0 Then Exit Sub
        If Me.txtMah.Text.Length >= 2 Then
            e.Handled = True
            txtSal.Focus()
        End If
        ' PreviewKeyDown runs before the key reaches the box, so this tests the text as it was
        ' before the current keystroke. CDbl throws on empty or non-numeric text, and the empty
        ' catch leaves such text as it is.
        Try
            If CDbl(txtMah.Text) > 12 Then txtMah.Clear()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Codes"

    Private Sub txtRooz_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtRooz.GotFocus
        txtRooz.SelectAll()
    End Sub

    ''' <summary>
    ''' Two characters in the day box move focus to the month box, which begins the day, month, year
    ''' entry chain.
    ''' </summary>
    Private Sub txtRooz_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtRooz.TextChanged
        If Me.txtRooz.Text.Length = 2 Then txtMah.Focus()
    End Sub

    ''' <summary>
    ''' Uses the same rules as the month box, with 31 as the ceiling. For example, a box holding
    ''' "45" is cleared on the next non-action key.
    ''' </summary>
    Private Sub txtRooz_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtRooz.PreviewKeyDown
        If txtRooz.IsActionKey(e.Key) Then Exit Sub
        If txtRooz.SelectedText.Length > 0 Then Exit Sub
        If Me.txtRooz.Text.Length >= 2 Then
            e.Handled = True
            txtMah.Focus()
        End If
        Try
            If CDbl(txtRooz.Text) > 31 Then txtRooz.Clear()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Codes"

    Private Sub txtSal_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtSal.GotFocus
        txtSal.SelectAll()
    End Sub

    ''' <summary>
    ''' Four digits complete the year, so focus goes straight to the convert button.
    ''' </summary>
    Private Sub txtSal_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtSal.TextChanged
        If Me.txtSal.Text.Length = 4 Then btnTabdil.Focus()
    End Sub

    ''' <summary>
    ''' Caps the year at four characters. There is no range check here; out-of-range values surface
    ''' later as conversion failures in TabdilTarikh.
    ''' </summary>
    Private Sub txtSal_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtSal.PreviewKeyDown
        If txtSal.IsActionKey(e.Key) Then Exit Sub
        If txtSal.SelectedText.Length > 0 Then Exit Sub
        If Me.txtSal.Text.Length >= 4 Then
            e.Handled = True
            btnTabdil.Focus()
        End If
    End Sub

#End Region

#Region "برای تبدیل"

    Private Sub btnTabdil_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnTabdil.Click
        ' A box left empty, or a year shorter than four characters, stops the conversion without a
        ' message. Or evaluates every operand, and this is harmless here because each one only
        ' reads Text.
        If txtSal.Text = Nothing Or txtMah.Text = Nothing Or txtRooz.Text = Nothing Or Me.txtSal.Text.Length < 4 Then Exit Sub

        ' The boxes are overwritten with AdadFaToLatin's result, and CInt and CByte then parse that
        ' text.
        Me.txtSal.Text = AdadFaToLatin(Me.txtSal.Text)
        Me.txtMah.Text = AdadFaToLatin(Me.txtMah.Text)
        Me.txtRooz.Text = AdadFaToLatin(Me.txtRooz.Text)

        ' The source calendar code is 0 Shamsi, 1 Gregorian, 2 lunar Hijri and 3 Hebrew. A later
        ' checked radio overrides an earlier one, and with none checked the value stays 0, so the
        ' input is read as Shamsi.
        Dim TabdilAz As Byte
        If rShamsi.IsChecked Then TabdilAz = 0
        If rMiladi.IsChecked Then TabdilAz = 1
        If rHijri.IsChecked Then TabdilAz = 2
        If rEbri.IsChecked Then TabdilAz = 3
        ' The four TextBlock.Text properties are passed ByRef. VB copies them in and writes the
        ' assigned strings back when TabdilTarikh returns, so all four result lines update
        ' together after the call.
        TabdilTarikh(CInt(Me.txtSal.Text), CByte(Me.txtMah.Text), CByte(Me.txtRooz.Text), TabdilAz, Me.txtbJavabShamsi.Text, Me.txtbJavabMiladi.Text, Me.txtbJavabHijri.Text, Me.txtbJavabEbri.Text)

        TabdilAz = 0
    End Sub

    ''' <summary>
    ''' Converts the input date to a Gregorian Date according to TabdilAz, then formats that one
    ''' instant in all four calendars. On a failed conversion, every output receives the same
    ''' invalid-date message and nothing else is computed.
    ''' </summary>
    Private Sub TabdilTarikh(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte, ByVal TabdilAz As Byte, ByRef jShamsi As String, ByRef jMiladi As String, ByRef jHijri As String, ByRef jEbri As String)
        Dim GhHijri As New Ghamary
        Dim GhEbri As New HebrewCalendar
        Dim DTMiladi As Date
        Select Case TabdilAz
            ' Each case only needs to produce DTMiladi. The exception path disposes GhHijri before
            ' leaving, because the normal disposal at the end is skipped.
            Case 0
                Try
                    DTMiladi = DateConvertor.ShamsiToMiladi(s, m, r)
                Catch ex As Exception
                    jShamsi = "تاریخ ورودی معتبر نیست ."
                    jMiladi = "تاریخ ورودی معتبر نیست ."
                    jHijri = "تاریخ ورودی معتبر نیست ."
                    jEbri = "تاریخ ورودی معتبر نیست ."
                    GhHijri.Dispose()
                    Exit Sub
                End Try
            Case 1
                Try
                    ' The Date constructor throws for impossible Gregorian dates, such as day 30
                    ' in month 2, and that exception leads to the invalid-date message.
                    DTMiladi = New Date(s, m, r)
                Catch ex As Exception
                    jShamsi = "تاریخ ورودی معتبر نیست ."
                    jMiladi = "تاریخ ورودی معتبر نیست ."
                    jHijri = "تاریخ ورودی معتبر نیست ."
                    jEbri = "تاریخ ورودی معتبر نیست ."
                    GhHijri.Dispose()
                    Exit Sub
                End Try
            Case 2
                Try
                    DTMiladi = DateConvertor.HijriToMiladi(s, m, r)
                Catch ex As Exception
                    jShamsi = "تاریخ ورودی معتبر نیست ."
                    jMiladi = "تاریخ ورودی معتبر نیست ."
                    jHijri = "تاریخ ورودی معتبر نیست ."
                    jEbri = "تاریخ ورودی معتبر نیست ."
                    GhHijri.Dispose()
                    Exit Sub
                End Try
            Case 3
                Try
                    DTMiladi = DateConvertor.EbriToMiladi(s, m, r)
                Catch ex As Exception
                    jShamsi = "تاریخ ورودی معتبر نیست ."
                    jMiladi = "تاریخ ورودی معتبر نیست ."
                    jHijri = "تاریخ ورودی معتبر نیست ."
                    jEbri = "تاریخ ورودی معتبر نیست ."
                    GhHijri.Dispose()
                    Exit Sub
                End Try
            Case Else
        End Select


        'shamsi =================================================
        Try
            ' Each calendar line has its own Try. A calendar that cannot represent DTMiladi, such
            ' as HebrewCalendar outside its supported range, ends its own line with "-" and leaves
            ' the other lines intact.
            jShamsi = "هجری خورشیدی : "
            ' Weekday with FirstDayOfWeek.Saturday returns 1 for Saturday through 7 for Friday.
            ' Subtracting 1 gives the 0 to 6 index used for NamRoozhayHafteh, so Saturday maps to
            ' index 0.
            jShamsi += String.Format("{0} {1} / {2} / {3}", NamRoozhayHafteh(Weekday(DTMiladi, FirstDayOfWeek.Saturday) - 1), Shamsi.GetDayOfMonth(DTMiladi), Shamsi.GetMonth(DTMiladi), Shamsi.GetYear(DTMiladi))
        Catch ex As Exception
            jShamsi += "-"
        End Try

        'miladi ===================================================
        Try
            jMiladi = "میلادی : "
            jMiladi += String.Format("{0} {1} / {2} / {3}", NamRoozhayHafteh(Weekday(DTMiladi, FirstDayOfWeek.Saturday) - 1), DTMiladi.Day, DTMiladi.Month, DTMiladi.Year)
        Catch ex As Exception
            jMiladi += "-"
        End Try

        'hijri ghamari =========================================
        Try
            ' The lunar line is computed with Ghamary, and its label marks the result as the
            ' conventional, arithmetic form.
            jHijri = "هجری قمری (قراردادی) : "
            jHijri += String.Format("{0} {1} / {2} / {3}", NamRoozhayHafteh(Weekday(DTMiladi, FirstDayOfWeek.Saturday) - 1), GhHijri.GetDayOfMonth(DTMiladi), GhHijri.GetMonth(DTMiladi), GhHijri.GetYear(DTMiladi))
        Catch ex As Exception
            jHijri += "-"
        End Try

        'ebri =================================================
        Try
            jEbri = "عبری : "
            jEbri += String.Format("{0} {1} / {2} / {3}", NamRoozhayHafteh(Weekday(DTMiladi, FirstDayOfWeek.Saturday) - 1), GhEbri.GetDayOfMonth(DTMiladi), GhEbri.GetMonth(DTMiladi), GhEbri.GetYear(DTMiladi))
        Catch ex As Exception
            jEbri += "-"
        End Try
        DTMiladi = Nothing
        GhEbri = Nothing
        ' GhEbri is only dropped, while GhHijri is disposed, matching the Dispose calls on the
        ' early-exit paths above.
        GhHijri.Dispose()
    End Sub

#End Region

#Region "روزشمار"

    ''' <summary>
    ''' Each unit radio relabels the count prompt so it names the unit the day counter will apply.
    ''' </summary>
    Private Sub rHafteh_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rHafteh.Checked
        txtbTedadEzafehKam.Text = "ورود تعداد هفته"
    End Sub

    Private Sub rMah_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rMah.Checked
        txtbTedadEzafehKam.Text = "ورود تعداد ماه"
    End Sub

    Private Sub rSal_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rSal.Checked
        txtbTedadEzafehKam.Text = "ورود تعداد سال"
    End Sub

    Private Sub rRooz_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rRooz.Click
        If rRooz.IsChecked Then txtbTedadEzafehKam.Text = "ورود تعداد روز"
    End Sub

    Private Sub txtEzafehKam_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtEzafehKam.GotFocus
        txtEzafehKam.SelectAll()
    End Sub

    ''' <summary>
    ''' Reads the start date from the day-counter picker, signs the count by direction, and shows
    ''' the shifted date in Shamsi.
    ''' </summary>
    Private Sub btnHesabKonRoozShomar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHesabKonRoozShomar.Click
        If txtEzafehKam.Text = Nothing Then
            txtbNatijehRoozShomar.Text = "ابتدا تعداد مورد نظر را وارد کنید ."
            Exit Sub
        End If
        txtEzafehKam.Text = AdadFaToLatin(txtEzafehKam.Text)

        ' ZarDar is the sign factor, 1 to add and -1 to subtract. MabnayMohasebeh selects the
        ' unit: 0 days, 1 weeks, 2 months, 3 years. With no unit radio checked it stays 0, so the
        ' count is taken as days.
        Dim ZarDar As SByte = 1, MabnayMohasebeh As Byte, dVorody As Date, Tedad As Integer
        If rKam.IsChecked Then ZarDar = -1

        If rRooz.IsChecked Then MabnayMohasebeh = 0
        If rHafteh.IsChecked Then MabnayMohasebeh = 1
        If rMah.IsChecked Then MabnayMohasebeh = 2
        If rSal.IsChecked Then MabnayMohasebeh = 3

        dVorody = DateConvertor.ShamsiToMiladi(NegahDarandehRoozShomar.SalEntekhaby, NegahDarandehRoozShomar.MahEntekhaby, NegahDarandehRoozShomar.RoozEntekhaby)
        Try
            ' Assigning the Double product to an Integer rounds it and throws on overflow. For
            ' example, "3" with subtraction selected gives -3, and a count beyond Integer range
            ' lands in the catch.
            Tedad = CDbl(txtEzafehKam.Text) * ZarDar
        Catch ex As Exception
            txtbNatijehRoozShomar.Text = "تعداد روز مورد نظر بیش از اندازه بزرگ است ."
            Exit Sub
        End Try

        ' RoozhaRaBeShomar returns either the formatted date or an error message, so its result
        ' can go straight into the result text.
        txtbNatijehRoozShomar.Text = RoozhaRaBeShomar(MabnayMohasebeh, dVorody, Tedad)

        ZarDar = 0
        MabnayMohasebeh = 0
        dVorody = Nothing
        Tedad = 0
    End Sub

    ''' <summary>
    ''' Shifts mDateVorody by Tedad units and formats the result in Shamsi. Each unit branch has its
    ''' own catch and message, so a shift past the Date range reports which unit failed.
    ''' </summary>
    Private Function RoozhaRaBeShomar(ByVal MabnayMohasebeh As Byte, ByVal mDateVorody As Date, ByVal Tedad As Integer) As String
        Select Case MabnayMohasebeh
            Case 0 'روز
                Try
                    mDateVorody = mDateVorody.AddDays(Tedad)
                Catch ex As Exception
                    Return "تعداد روز مورد نظر معتبر نیست ."
                End Try
            Case 1 'هفته
                Try
                    ' Weeks become days by multiplying by 7. For example, 3 weeks adds 21 days. A
                    ' very large count can overflow this Integer multiplication, and the catch
                    ' reports it.
                    mDateVorody = mDateVorody.AddDays(Tedad * 7)
                Catch ex As Exception
                    Return "تعداد هفته مورد نظر معتبر نیست ."
                End Try
            ' Month and year steps are taken in the Solar Hijri calendar. AddMonths clamps to the
            ' month's last day, so 31 Shahrivar plus one month gives 30 Mehr. AddYears from 30
            ' Esfand of a leap year gives 29 Esfand.
            Case 2 'ماه
                Try
                    mDateVorody = Shamsi.AddMonths(mDateVorody, Tedad)
                Catch ex As Exception
                    Return "تعداد ماه مورد نظر معتبر نیست ."
                End Try
            Case 3 'سال
                Try
                    mDateVorody = Shamsi.AddYears(mDateVorody, Tedad)
                Catch ex As Exception
                    Return "تعداد سال مورد نظر معتبر نیست ."
                End Try
            Case Else
        End Select

        Try
            ' The format string puts the weekday name, the day number, the Shamsi month name, an
            ' empty slot and the year in order, so two spaces separate the month name and the
            ' year.
            Return String.Format("{0} {1} {2} {3} {4}", NamRoozhayHafteh(Weekday(mDateVorody, FirstDayOfWeek.Saturday) - 1), Shamsi.GetDayOfMonth(mDateVorody), NamMahHayShamsi(Shamsi.GetMonth(mDateVorody) - 1), String.Empty, Shamsi.GetYear(mDateVorody))
        Catch ex As Exception
            Return "در محاسبه خطایی رخ داده است ."
        End Try
    End Function

#End Region

#Region "روز کاری"

    ''' <summary>
    ''' محاسبه روزهای کاری بین دو تاریخ میلادی
    ''' </summary>
    Private Function MohasebehRoozKariBeynDoTarikh(ByVal d1 As Date, ByVal d2 As Date, ByVal Hazf0Shanbeh As Boolean, ByVal Hazf1Shanbeh As Boolean, ByVal Hazf2Shanbeh As Boolean, ByVal Hazf3Shanbeh As Boolean, ByVal Hazf4Shanbeh As Boolean, ByVal Hazf5Shanbeh As Boolean, ByVal HazfJomeh As Boolean, ByVal HazfTatyli As Boolean) As Integer
        ' Starts from the full day gap between d1 and d2 and subtracts each excluded day. Days are
        ' counted after d1 up to and including d2.
        Dim Tedad As Integer = DateDiff(DateInterval.Day, d1, d2)

        Dim NoeRoozHafteh As Byte, TarikhJari As Date

        ' The query yields d1 plus 1 through d1 plus the gap. For example, a
        ' Saturday-to-next-Saturday range visits the following Sunday through that Saturday, 7
        ' days, and excluding Friday leaves 6.
        For Each TarikhJari In From i In Enumerable.Range(1, (d2 - d1).Days) Select d1.AddDays(i)

            NoeRoozHafteh = Weekday(TarikhJari, FirstDayOfWeek.Saturday)
            ' The ElseIf chain subtracts at most once per day. A listed holiday that falls on an
            ' already excluded weekday is therefore not subtracted twice.
            If Hazf0Shanbeh AndAlso NoeRoozHafteh = 1 Then 'شنبه
                Tedad -= 1
            ElseIf Hazf1Shanbeh AndAlso NoeRoozHafteh = 2 Then 'یکشنبه
                Tedad -= 1
            ElseIf Hazf2Shanbeh AndAlso NoeRoozHafteh = 3 Then 'دوشنبه
                Tedad -= 1
            ElseIf Hazf3Shanbeh AndAlso NoeRoozHafteh = 4 Then 'سه شنبه
                Tedad -= 1
            ElseIf Hazf4Shanbeh AndAlso NoeRoozHafteh = 5 Then 'چهارشنبه
                Tedad -= 1
            ElseIf Hazf5Shanbeh AndAlso NoeRoozHafteh = 6 Then 'پنجشنبه
                Tedad -= 1
            ElseIf HazfJomeh AndAlso NoeRoozHafteh = 7 Then 'جمعه
                Tedad -= 1
            ElseIf HazfTatyli AndAlso MohasebehTatyliRasmiBedoonAkharHafteh(TarikhJari) Then 'تعطیل
                Tedad -= 1
            End If

        Next

        Return Tedad
    End Function

    ''' <summary>
    ''' Returns True when mDate's Gregorian, Shamsi or lunar day and month appear in the matching
    ''' holiday list in My.Settings. A list that is Nothing is skipped.
    ''' </summary>
    Private Function MohasebehTatyliRasmiBedoonAkharHafteh(ByVal mDate As Date) As Boolean
        MohasebehTatyliRasmiBedoonAkharHafteh = False

        Dim gh As New Ghamary

        'تطیلی میلادی
        If My.Settings.TarikhTatyliMiladi IsNot Nothing Then
            ' The key is day, slash, month without leading zeros, so the 5th of month 3 is looked
            ' up as "5/3". The stored entries must use the same form to match.
            If My.Settings.TarikhTatyliMiladi.Contains(mDate.Day & "/" & mDate.Month) Then
                MohasebehTatyliRasmiBedoonAkharHafteh = True
                ' A match jumps to end_function, so every path, matched or not, disposes gh
                ' exactly once.
                GoTo end_function
            End If
        End If

        'تطیلی شمسی
        If My.Settings.TarikhTatyliShamsi IsNot Nothing Then
            If My.Settings.TarikhTatyliShamsi.Contains(Shamsi.GetDayOfMonth(mDate) & "/" & Shamsi.GetMonth(mDate)) Then
                MohasebehTatyliRasmiBedoonAkharHafteh = True
                GoTo end_function
            End If
        End If

        'تعطیلی قمری
        If My.Settings.TarikhTatyliHijri IsNot Nothing Then
            ' Lunar holidays are checked last, against the day and month that Ghamary gives for
            ' mDate.
            If My.Settings.TarikhTatyliHijri.Contains(gh.GetDayOfMonth(mDate) & "/" & gh.GetMonth(mDate)) Then
                MohasebehTatyliRasmiBedoonAkharHafteh = True
            End If
        End If


end_function:
        gh.Dispose()
        gh = Nothing
    End Function

    ''' <summary>
    ''' Converts both Shamsi picker dates to Gregorian and reports the working days between them
    ''' using the shared weekday and holiday checkboxes.
    ''' </summary>
    Private Sub btnHesabKonRoozKariBeyn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHesabKonRoozKariBeyn.Click
        'تبدیل تاریخ شمسی به اصلی
        Dim [From] As Date = DateConvertor.ShamsiToMiladi( _
                                             Me.NegahDarandehRoozKariAz.SalEntekhaby, _
                                             Me.NegahDarandehRoozKariAz.MahEntekhaby, _
                                             Me.NegahDarandehRoozKariAz.RoozEntekhaby)

        Dim Till As Date = DateConvertor.ShamsiToMiladi( _
                                             Me.NegahDarandehRoozKariTa.SalEntekhaby, _
                                             Me.NegahDarandehRoozKariTa.MahEntekhaby, _
                                             Me.NegahDarandehRoozKariTa.RoozEntekhaby)

        ' An end date before the start date is rejected before counting. Equal dates give zero
        ' days.
        If Till < [From] Then
            txtbNatijehRoozKari.Text = "تاریخ شروع بزرگتر از تاریخ پایان است ."
            Exit Sub
        End If


        Dim Tedad As Integer = MohasebehRoozKariBeynDoTarikh([From], Till, chSanbeh.IsChecked, chYekShanbeh.IsChecked, chDoShanbeh.IsChecked, chSeShanbeh.IsChecked, chCharShanbeh.IsChecked, chPanjChanbeh.IsChecked, chJomeh.IsChecked, chTatily.IsChecked)
        ' The displayed count is never negative.
        If Tedad < 0 Then Tedad = 0
        txtbNatijehRoozKari.Text = String.Format("{0} {1}", Tedad, "روز کاری")

        [From] = Nothing
        Till = Nothing

    End Sub


    ''' <summary>
    ''' محاسبه N روز کاری بعد از تاریخ مشخص شده
    ''' </summary>
    Private Function MohasebehNRoozKari(ByVal d1 As Date, ByVal Ta As Integer, ByVal Hazf0Shanbeh As Boolean, ByVal Hazf1Shanbeh As Boolean, ByVal Hazf2Shanbeh As Boolean, ByVal Hazf3Shanbeh As Boolean, ByVal Hazf4Shanbeh As Boolean, ByVal Hazf5Shanbeh As Boolean, ByVal HazfJomeh As Boolean, ByVal HazfTatyli As Boolean) As Date
        Dim i As Integer = 0, NoeRoozHafteh As Byte, Tedad As Integer = 0, TarikhJari As Date = Nothing
        ' Counting starts the day after d1, and the result is the date of the Ta-th non-excluded
        ' day. Example: d1 is a Wednesday, Ta is 2, and Thursday and Friday are excluded. Thursday
        ' and Friday are skipped, Saturday counts 1 and Sunday counts 2, so Sunday is returned.
        ' With Ta of 0 or less the loop never runs and the default Date is returned.
        Do Until Tedad >= Ta
            ' i advances before any test, so a skipped day still moves the search forward and the
            ' loop keeps going.
            Try
                i += 1
                TarikhJari = d1.AddDays(i)
                NoeRoozHafteh = Weekday(TarikhJari, FirstDayOfWeek.Saturday)
                If Hazf0Shanbeh AndAlso NoeRoozHafteh = 1 Then 'شنبه
                    ' Jumping to nextcount bypasses Tedad += 1, so an excluded day advances the
                    ' date without counting toward Ta.
                    GoTo nextcount
                ElseIf Hazf1Shanbeh AndAlso NoeRoozHafteh = 2 Then 'یکشنبه
                    GoTo nextcount
                ElseIf Hazf2Shanbeh AndAlso NoeRoozHafteh = 3 Then 'دوشنبه
                    GoTo nextcount
                ElseIf Hazf3Shanbeh AndAlso NoeRoozHafteh = 4 Then 'سه شنبه
                    GoTo nextcount
                ElseIf Hazf4Shanbeh AndAlso NoeRoozHafteh = 5 Then 'چهارشنبه
                    GoTo nextcount
                ElseIf Hazf5Shanbeh AndAlso NoeRoozHafteh = 6 Then 'پنجشنبه
                    GoTo nextcount
                ElseIf HazfJomeh AndAlso NoeRoozHafteh = 7 Then 'جمعه
                    GoTo nextcount
                ElseIf HazfTatyli AndAlso MohasebehTatyliRasmiBedoonAkharHafteh(TarikhJari) Then 'تعطیل
                    GoTo nextcount
                End If
                Tedad += 1
            Catch ex As Exception
                ' AddDays throws once the search passes the largest Date. This can happen with a
                ' huge Ta or with every weekday excluded, and the caller receives the default
                ' Date, which it shows as "-----".
                Return Nothing
            End Try
nextcount:

        Loop
        Return TarikhJari
    End Function

    ''' <summary>
    ''' Finds the date that lies the entered number of working days after the chosen Shamsi date and
    ''' shows it in Shamsi.
    ''' </summary>
    Private Sub btnHesabKonRoozKariTa_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHesabKonRoozKariTa.Click
        If txtTedadRoozKari.Text = Nothing Then
            txtbNatijehRoozKari.Text = "تعداد روز کاری مورد نظر را برای محاسبه وارد کنید ."
            Exit Sub
        End If

        txtTedadRoozKari.Text = AdadFaToLatin(txtTedadRoozKari.Text)

        ' Rejects counts above Integer.MaxValue before the text is converted to the Integer
        ' parameter below, where such a value would overflow.
        If CDbl(txtTedadRoozKari.Text) > Integer.MaxValue Then
            txtbNatijehRoozKari.Text = "تعداد روز کاری ورودی بیش از اندازه بزرگ است ."
            Exit Sub
        End If


        'تبدیل تاریخ شمسی به اصلی
        Dim NegRoozVorody As Date = DateConvertor.ShamsiToMiladi(NegahDarandehRoozKariAzTa.SalEntekhaby, NegahDarandehRoozKariAzTa.MahEntekhaby, NegahDarandehRoozKariAzTa.RoozEntekhaby)

        ' The count text is converted implicitly to Integer when passed to Ta. Fractional input is
        ' rounded by that conversion.
        Dim RoozGhabl As Date = MohasebehNRoozKari(NegRoozVorody, txtTedadRoozKari.Text, chSanbeh.IsChecked, chYekShanbeh.IsChecked, chDoShanbeh.IsChecked, chSeShanbeh.IsChecked, chCharShanbeh.IsChecked, chPanjChanbeh.IsChecked, chJomeh.IsChecked, chTatily.IsChecked)

        Try
            ' Comparing a Date with Nothing compares it with the default Date, which is what
            ' MohasebehNRoozKari returns for Ta of 0 or less or on failure.
            If RoozGhabl = Nothing Then
                txtbNatijehRoozKari.Text = "-----"
            Else
                txtbNatijehRoozKari.Text = String.Format("{0} {1} {2} {3} {4}", NamRoozhayHafteh(Weekday(RoozGhabl, FirstDayOfWeek.Saturday) - 1), Shamsi.GetDayOfMonth(RoozGhabl), NamMahHayShamsi(Shamsi.GetMonth(RoozGhabl) - 1), String.Empty, Shamsi.GetYear(RoozGhabl))
            End If
        Catch ex As Exception
            txtbNatijehRoozKari.Text = "خطایی در محاسبه رخ داده است ."
        End Try

        NegRoozVorody = Nothing
        RoozGhabl = Nothing
    End Sub

#End Region

#Region "نوبت کاری"

    ''' <summary>
    ''' Validates the shift settings, builds the roster between the two picker dates, and opens it
    ''' in a modal print preview.
    ''' </summary>
    Private Sub btnHesabKonShiftKari_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHesabKonShiftKari.Click
        ' Without a selected shift type, nothing happens and no message is shown.
        If cmbShiftType.SelectedIndex = -1 Then Exit Sub
        ' Shift and rest lengths of one to 255 days are required, so each cycle advances the
        ' date and each length fits the Byte parameters below.
        If Not IsNumeric(txtTedadRoozDoorehShift.Text) OrElse CDbl(txtTedadRoozDoorehShift.Text) < 1 OrElse CDbl(txtTedadRoozDoorehShift.Text) > Byte.MaxValue Then Exit Sub
        If Not IsNumeric(txtTedadRoozEsterahatDooreh.Text) OrElse CDbl(txtTedadRoozEsterahatDooreh.Text) < 1 OrElse CDbl(txtTedadRoozEsterahatDooreh.Text) > Byte.MaxValue Then Exit Sub

        Dim RoozAz As Date = DateConvertor.ShamsiToMiladi( _
                                             Me.NegahDarandehShiftKariAz.SalEntekhaby, _
                                             Me.NegahDarandehShiftKariAz.MahEntekhaby, _
                                             Me.NegahDarandehShiftKariAz.RoozEntekhaby)

        Dim RoozTa As Date = DateConvertor.ShamsiToMiladi( _
                                             Me.NegahDarandehShiftKariTa.SalEntekhaby, _
                                             Me.NegahDarandehShiftKariTa.MahEntekhaby, _
                                             Me.NegahDarandehShiftKariTa.RoozEntekhaby)

        ' The combo index becomes the shift pattern, and the two validated texts are converted
        ' implicitly to the Byte day counts.
        Dim ListaTarikhhayShiftkari As List(Of ShiftKariItem) = MohasebehShiftKari(cmbShiftType.SelectedIndex, txtTedadRoozDoorehShift.Text, txtTedadRoozEsterahatDooreh.Text, RoozAz, RoozTa)

        Dim prevwindow As New PrintPreview
        ' Owner takes a Window. This page sits in the tools page's Frame, so the window holding
        ' it is used rather than its Parent.
        prevwindow.Owner = System.Windows.Window.GetWindow(Me)
        prevwindow.Document = XLinqToFlowDoc(ListaTarikhhayShiftkari)
        ' ShowDialog blocks until the preview closes, so the local references are cleared only
        ' afterwards.
        prevwindow.ShowDialog()

        RoozAz = Nothing
        RoozTa = Nothing
        ListaTarikhhayShiftkari = Nothing
    End Sub

    ''' <summary>
    ''' Walks forward one day at a time from the day after dAz, assigning days in cycles. Pattern 0
    ''' gives M days, then N days, then O rest days. Pattern 1 gives M, A, N, then O. Any other
    ''' index gives M then O. Example: pattern 0 with 2 shift and 2 rest days gives M, M, N, N, O,
    ''' O, repeating.
    ''' </summary>
    Private Function MohasebehShiftKari(ByVal NoveShift As Byte, ByVal DoorehShift As Byte, ByVal DoorehEsterahat As Byte, ByVal dAz As Date, ByVal dTa As Date) As List(Of ShiftKariItem)
        ' When dTa is on or before dAz the loop body never runs, and the list comes back empty.
        Dim ListaTarikhha As New List(Of ShiftKariItem)
        'چرخه
        Do Until dTa <= dAz

            'چرخه صبح ها
            For i As Byte = 1 To DoorehShift
                ' Every step advances the date before testing it. Once the date passes dTa, the
                ' whole generation stops mid-cycle, so the last entry is dTa itself.
                dAz = dAz.AddDays(1)
                If dAz > dTa Then GoTo out
                ' Tarikh is written as Shamsi year/month/day with the month and day zero-padded to
                ' two digits, such as "…/03/07".
                ListaTarikhha.Add(New ShiftKariItem() With {.RoozHafteh = GerftanNamRoozHafteh(dAz), .Shift = "M", .Tarikh = String.Format("{0}/{1}/{2}", Shamsi.GetYear(dAz), Shamsi.GetMonth(dAz).ToString("00"), Shamsi.GetDayOfMonth(dAz).ToString("00"))})
            Next

            Select Case NoveShift
                Case 0
                    'چرخه شب ها
                    For j As Byte = 1 To DoorehShift
                        dAz = dAz.AddDays(1)
                        If dAz > dTa Then GoTo out
                        ListaTarikhha.Add(New ShiftKariItem() With {.RoozHafteh = GerftanNamRoozHafteh(dAz), .Shift = "N", .Tarikh = String.Format("{0}/{1}/{2}", Shamsi.GetYear(dAz), Shamsi.GetMonth(dAz).ToString("00"), Shamsi.GetDayOfMonth(dAz).ToString("00"))})
                    Next
                Case 1

                    'چرخه عصر+شب
                    For i As Byte = 1 To DoorehShift
                        dAz = dAz.AddDays(1)
                        If dAz > dTa Then GoTo out
                        ListaTarikhha.Add(New ShiftKariItem() With {.RoozHafteh = GerftanNamRoozHafteh(dAz), .Shift = "A", .Tarikh = String.Format("{0}/{1}/{2}", Shamsi.GetYear(dAz), Shamsi.GetMonth(dAz).ToString("00"), Shamsi.GetDayOfMonth(dAz).ToString("00"))})
                    Next
                    For i As Byte = 1 To DoorehShift
                        dAz = dAz.AddDays(1)
                        If dAz > dTa Then GoTo out
                        ListaTarikhha.Add(New ShiftKariItem() With {.RoozHafteh = GerftanNamRoozHafteh(dAz), .Shift = "N", .Tarikh = String.Format("{0}/{1}/{2}", Shamsi.GetYear(dAz), Shamsi.GetMonth(dAz).ToString("00"), Shamsi.GetDayOfMonth(dAz).ToString("00"))})
                    Next

                Case Else
            End Select

            'چرخه استراحت ها
            For i As Byte = 1 To DoorehEsterahat
                ' Rest days close each cycle. The outer Do then starts the next cycle from the day
                ' after the last rest day.
                dAz = dAz.AddDays(1)
                If dAz > dTa Then GoTo out
                ListaTarikhha.Add(New ShiftKariItem() With {.RoozHafteh = GerftanNamRoozHafteh(dAz), .Shift = "O", .Tarikh = String.Format("{0}/{1}/{2}", Shamsi.GetYear(dAz), Shamsi.GetMonth(dAz).ToString("00"), Shamsi.GetDayOfMonth(dAz).ToString("00"))})
            Next
        Loop

out:

        Return ListaTarikhha
    End Function

    Private Function XLinqToFlowDoc(ByVal q As List(Of ShiftKariItem)) As FlowDocument
        ' Builds the roster table as a VB XML literal: a title row, a header row, one row per item
        ' and a legend row. The embedded row literal repeats the presentation xmlns; without it,
        ' those rows would sit outside the WPF namespace and XamlReader would not recognise them.
        ' IndexOf finds each item by reference, because ShiftKariItem does not override Equals, so
        ' each item gets its own position for the row colour.
        Dim gen = <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml" FontSize="14" FlowDirection="RightToLeft" Language="fa-IR">
                      <Table BorderThickness="1" BorderBrush="Gainsboro">
                          <Table.Columns>
                              <TableColumn Width="2*"/>
                              <TableColumn Width="2.5*"/>
                              <TableColumn Width="0.5*"/>
                          </Table.Columns>
                          <TableRowGroup>
                              <TableRow Background="Crimson" Foreground="White">
                                  <TableCell TextAlignment="Center" ColumnSpan="3">
                                      <Paragraph Margin="4">شیفت کاری</Paragraph>
                                  </TableCell>
                              </TableRow>
                              <TableRow Background="Crimson" Foreground="White">
                                  <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                      <Paragraph Margin="4">روز هفته</Paragraph>
                                  </TableCell>
                                  <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                      <Paragraph Margin="4">تاریخ</Paragraph>
                                  </TableCell>
                                  <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                      <Paragraph Margin="4">شیفت</Paragraph>
                                  </TableCell>
                              </TableRow>
                              <!--Data rows-->
                              <%= From elm In q
                                  Select <TableRow xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" Background=<%= EntekhabRang(q.IndexOf(elm)) %>>
                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                 <Paragraph Margin="1"><%= elm.RoozHafteh %></Paragraph>
                                             </TableCell>
                                             <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                                                 <Paragraph TextAlignment="Center" Foreground="MidnightBlue" Margin="1"><%= elm.Tarikh %></Paragraph>
                                             </TableCell>
                                             <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                                                 <Paragraph TextAlignment="Center" Foreground="MidnightBlue" Margin="1"><%= elm.Shift %></Paragraph>
                                             </TableCell>
                                         </TableRow> %>
                              <TableRow Background="Crimson" Foreground="White">
                                  <TableCell TextAlignment="Center" ColumnSpan="3">
                                      <Paragraph Margin="4"><%= String.Format("{0}:{1} - {2}:{3} - {4}:{5} - {6}:{7}", "M", "صبح", "A", "عصر", "N", "شب", "O", "تعطیل") %></Paragraph>
                                  </TableCell>
                              </TableRow>
                          </TableRowGroup>
                      </Table>
                  </FlowDocument>
        ' The XElement is serialised to text and parsed by XamlReader into a live FlowDocument,
        ' turning the literal's attribute strings into brushes, widths and alignments.
        Dim doc As FlowDocument = CType(XamlReader.Load(New XmlTextReader(New System.IO.StringReader(gen.ToString))), FlowDocument)
        ' The font is resolved through a pack URI into the application's Fonts folder, with
        ' "#Segoe UI" naming the family within it.
        doc.FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Segoe UI")
        ' Setting ColumnWidth to MaxPageWidth keeps FlowDocument from splitting the table into
        ' several narrow columns in the preview.
        doc.ColumnWidth = doc.MaxPageWidth
        Return doc
    End Function

    ''' <summary>
    ''' Alternates row colours by position: index 0 becomes 1 and is odd, so it is White, while
    ''' index 1 becomes 2 and gets the light grey-blue.
    ''' </summary>
    Private Function EntekhabRang(ByVal index As Integer) As String
        index += 1
        If index Mod 2 = 0 Then
            Return "#FFEBEDF1"
        Else
            Return "White"
        End If
    End Function

#End Region

End Class

''' <summary>
''' One day of the shift roster: its weekday name, its shift letter and its Shamsi date.
''' </summary>
Public Class ShiftKariItem
    ''' <summary>
    ''' Filled by MohasebehShiftKari and read by XLinqToFlowDoc. Shift holds one of M, A, N or O,
    ''' and Tarikh holds the zero-padded Shamsi date text.
    ''' </summary>
    Public Property RoozHafteh As String
    Public Property Shift As String
    Public Property Tarikh As String
End Class
