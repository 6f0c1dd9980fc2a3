Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Input
Imports System.Windows.Media
Partial Public Class TaghvimRoozaneh
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' These colours are read from settings when the control is created. A change made through the
    ''' property shows only at the next AmadehSazi call, where the brushes are built.
    ''' </summary>
    Dim _RangEmrooz As Color = My.Settings.RangOnvanJary
    <Category("Rangha")> _
    <Description("رنگ امروز")> _
    Public Property RangEmrooz() As Color
        Get
            Return _RangEmrooz
        End Get
        Set(ByVal value As Color)
            _RangEmrooz = value
        End Set
    End Property
    Dim _RangAddyRooz As Color = My.Settings.RangNevshtehTaghvim
    <Category("Rangha")> _
    <Description("رنگ عادی روز")> _
    Public Property RangAddyRooz() As Color
        Get
            Return _RangAddyRooz
        End Get
        Set(ByVal value As Color)
            _RangAddyRooz = value
        End Set
    End Property
    Dim SalEntekhaby As Integer = Nothing
    Dim MahEntekhaby As Integer = Nothing
    Dim RoozEntekhaby As Integer = Nothing
    Sub New()
        InitializeComponent()
    End Sub
    Dim TaghvimMahaneh As New RoutedCommand
    Dim TaghvimSalaneh As New RoutedCommand
    Dim BoroBeEmrooz As New RoutedCommand
    Dim RoozGhabl As New RoutedCommand
    Dim RoozBaad As New RoutedCommand
    Dim _NamayeshRoozHayTatyl As Boolean = True
    Public Property NamayeshRoozHayTatyl() As Boolean
        Get
            Return _NamayeshRoozHayTatyl
        End Get
        Set(ByVal value As Boolean)
            _NamayeshRoozHayTatyl = value
        End Set
    End Property
    Public Event RoozClickShod As RoozClickShodEventHandler
    Public Event BoroBeTaghvimMahaneh As BoroBeTaghvimMahanehEventHandler
    Public Event BoroBeTaghvimSalaneh As BoroBeTaghvimSalanehEventHandler
    Public Event YadavariClickShod As YadavariClickShodEventHandler
    Private iTaghvim As New ObjectModel.Collection(Of InfoTaghvimRoozaneh)
    Private myTBScroll As Object = Nothing

    Public Sub AmadehSazi(ByVal mDate As DateTime)
        ' Only Persian years 1300 to 1499 are drawn. Any other date returns here and leaves the
        ' panel, the stored date and the popup as they were.
        If Shamsi.GetYear(mDate) > 1499 Or Shamsi.GetYear(mDate) < 1300 Then Exit Sub
        Wiki.IsOpen = False
        ' This rebuilds the date from its Gregorian day parts, dropping the time of day. Without
        ' it, the exact equality tests against Today.Date below would never match a date that
        ' carries a time.
        mDate = New Date(mDate.Year, mDate.Month, mDate.Day, New GregorianCalendar)
        ' These three fields hold the Persian date of the left panel. BoroBaady and BoroGhably
        ' step from them.
        SalEntekhaby = Shamsi.GetYear(mDate)
        MahEntekhaby = Shamsi.GetMonth(mDate)
        RoozEntekhaby = Shamsi.GetDayOfMonth(mDate)
        Dim mGhamary As New Ghamary

        Dim AnotherDate As Date

        AmadehSaziRoozHarSaat12Qesmat(grd1, SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        ' The month name arrays are zero-based, so calendar month 1 reads index 0.
        lblTarikh1.Content = String.Format("{0} {1} {2} - {3} {4} {5} - {6} {7} {8}", Shamsi.GetDayOfMonth(mDate), NamMahHayShamsi(Shamsi.GetMonth(mDate) - 1), Shamsi.GetYear(mDate), _
            mGhamary.GetDayOfMonth(mDate), NamMahHayHijri(mGhamary.GetMonth(mDate) - 1), mGhamary.GetYear(mDate), _
            mDate.Day, NamMahHayMiladi(mDate.Month - 1), mDate.Year)
        lblTarikh1.Foreground = New SolidColorBrush(_RangAddyRooz)
        lblChandShanbeh1.Foreground = New SolidColorBrush(_RangAddyRooz)
        ' The relative labels are tested before the weekday name and replace it. Only today's
        ' label gets the RangEmrooz colour.
        If mDate = Today.Date.AddDays(-1) Then
            lblChandShanbeh1.Content = "دیروز"
        ElseIf mDate = Today.Date Then
            lblChandShanbeh1.Foreground = New SolidColorBrush(RangEmrooz)
            lblChandShanbeh1.Content = "امروز"
        ElseIf mDate = Today.Date.AddDays(1) Then
            lblChandShanbeh1.Content = "فردا"
        Else
            ' With Saturday as the first day, Weekday returns 1 for Saturday through 7 for Friday.
            ' The minus 1 gives indexes 0 to 6, so Friday reads index 6.
            lblChandShanbeh1.Content = NamRoozhayHafteh(Weekday(mDate, FirstDayOfWeek.Saturday) - 1)
        End If
        ' The holiday suffix is appended after whichever label was chosen, including the relative
        ' ones.
        If AyaTatylHast(mDate) Then lblChandShanbeh1.Content += "-تعطیل"
        ' The right panel always shows the day after the left one. Stepping in Gregorian days lets
        ' the calendars handle month and year rollover.
        AnotherDate = mDate.AddDays(1)
        AmadehSaziRoozHarSaat12Qesmat(grd2, Shamsi.GetYear(AnotherDate), Shamsi.GetMonth(AnotherDate), Shamsi.GetDayOfMonth(AnotherDate))
        lblTarikh2.Content = String.Format("{0} {1} {2} - {3} {4} {5} - {6} {7} {8}", Shamsi.GetDayOfMonth(AnotherDate), NamMahHayShamsi(Shamsi.GetMonth(AnotherDate) - 1), Shamsi.GetYear(AnotherDate), _
            mGhamary.GetDayOfMonth(AnotherDate), NamMahHayHijri(mGhamary.GetMonth(AnotherDate) - 1), mGhamary.GetYear(AnotherDate), _
            AnotherDate.Day, NamMahHayMiladi(AnotherDate.Month - 1), AnotherDate.Year)
        lblTarikh2.Foreground = New SolidColorBrush(_RangAddyRooz)
        lblChandShanbeh2.Foreground = New SolidColorBrush(_RangAddyRooz)
        If AnotherDate = Today.Date.AddDays(-1) Then
            lblChandShanbeh2.Content = "دیروز"
        ElseIf AnotherDate = Today.Date Then
            lblChandShanbeh2.Foreground = New SolidColorBrush(RangEmrooz)
            lblChandShanbeh2.Content = "امروز"
        ElseIf AnotherDate = Today.Date.AddDays(1) Then
            lblChandShanbeh2.Content = "فردا"
        Else
            lblChandShanbeh2.Content = NamRoozhayHafteh(Weekday(AnotherDate, FirstDayOfWeek.Saturday) - 1)
        End If
        If AyaTatylHast(AnotherDate) Then lblChandShanbeh2.Content += "-تعطیل"

        mGhamary.Dispose()
    End Sub
    ''' <summary>
    ''' AmadehSazi shows a date and the day after it. Moving one day therefore shifts both panels by
    ''' one: the old right day becomes the left one.
    ''' </summary>
    Private Sub BoroBaady()
        BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        ' The stored fields are Persian values, so the date is built through PersianCalendar.
        ' Before the first AmadehSazi call all three are 0.
        Dim mDate = MiladiToShamsi(New Date(SalEntekhaby, MahEntekhaby, RoozEntekhaby, New PersianCalendar))
        AmadehSazi(mDate.AddDays(1))
        mDate = Nothing
    End Sub
    Private Sub BoroGhably()
        BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        Dim mDate = MiladiToShamsi(New Date(SalEntekhaby, MahEntekhaby, RoozEntekhaby, New PersianCalendar))
        AmadehSazi(mDate.AddDays(-1))
        mDate = Nothing
    End Sub

End Class
