Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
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

        ' The XAML gives grd1 and grd2 one row an hour. The reminder slots take 13 rows an hour
        ' (EditorKonandehYadavari), so each hour row becomes 13 rows of the same total height and
        ' the hour labels and lines move to their hour's first row, spanning all 13.
        For Each grd As Grid In New Grid() {grd1, grd2}
            Dim ertefa As Double = grd.RowDefinitions(0).Height.Value / RadifHarSaat
            grd.RowDefinitions.Clear()
            For i As Integer = 1 To TedadRadifHayRooz
                grd.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(ertefa)})
            Next
            For Each child As UIElement In grd.Children
                Grid.SetRow(child, Grid.GetRow(child) * RadifHarSaat)
                Grid.SetRowSpan(child, RadifHarSaat)
            Next
        Next

        ' The commands are rebuilt with their gestures and bound on the control and on both
        ' buttons, as in TaghvimSalaneh. Ctrl+Tab opens the monthly view, Ctrl+Shift+Tab the
        ' yearly one, Ctrl+Space today, and Ctrl+PageUp / Ctrl+PageDown the day before / after.
        Dim IGC As New InputGestureCollection()
        IGC.Add(New KeyGesture(Key.Space, ModifierKeys.Control))
        BoroBeEmrooz = New RoutedCommand("BoroBeEmrooz", GetType(MenuItem), IGC)
        Me.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        btnBaady.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        btnGhably.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        IGC = Nothing
        Me.mnuBoroBeEmrooz.Command = BoroBeEmrooz

        Dim IGC1 As New InputGestureCollection()
        IGC1.Add(New KeyGesture(Key.PageUp, ModifierKeys.Control))
        RoozGhabl = New RoutedCommand("RoozGhabl", GetType(MenuItem), IGC1)
        Me.CommandBindings.Add(New CommandBinding(RoozGhabl, AddressOf ExecutedRoozGhabl, AddressOf CanExecuteFarman))
        btnBaady.CommandBindings.Add(New CommandBinding(RoozGhabl, AddressOf ExecutedRoozGhabl, AddressOf CanExecuteFarman))
        btnGhably.CommandBindings.Add(New CommandBinding(RoozGhabl, AddressOf ExecutedRoozGhabl, AddressOf CanExecuteFarman))
        IGC1 = Nothing
        Me.mnuRoozQabl.Command = RoozGhabl

        Dim IGC2 As New InputGestureCollection()
        IGC2.Add(New KeyGesture(Key.PageDown, ModifierKeys.Control))
        RoozBaad = New RoutedCommand("RoozBaad", GetType(MenuItem), IGC2)
        Me.CommandBindings.Add(New CommandBinding(RoozBaad, AddressOf ExecutedRoozBaad, AddressOf CanExecuteFarman))
        btnBaady.CommandBindings.Add(New CommandBinding(RoozBaad, AddressOf ExecutedRoozBaad, AddressOf CanExecuteFarman))
        btnGhably.CommandBindings.Add(New CommandBinding(RoozBaad, AddressOf ExecutedRoozBaad, AddressOf CanExecuteFarman))
        IGC2 = Nothing
        Me.mnuRoozBaad.Command = RoozBaad

        Dim IGC3 As New InputGestureCollection()
        IGC3.Add(New KeyGesture(Key.Tab, ModifierKeys.Control))
        TaghvimMahaneh = New RoutedCommand("TaghvimMahaneh", GetType(MenuItem), IGC3)
        Me.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteFarman))
        btnBaady.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteFarman))
        btnGhably.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteFarman))
        IGC3 = Nothing
        Me.mnuTaghvimMahaneh.Command = TaghvimMahaneh

        Dim IGC4 As New InputGestureCollection()
        IGC4.Add(New KeyGesture(Key.Tab, ModifierKeys.Control Or ModifierKeys.Shift))
        TaghvimSalaneh = New RoutedCommand("TaghvimSalaneh", GetType(MenuItem), IGC4)
        Me.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        btnBaady.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        btnGhably.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        IGC4 = Nothing
        Me.mnuTaghvimSalaneh.Command = TaghvimSalaneh

        ' The gestures are matched only while keyboard focus is inside this control.
        Me.Focusable = True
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
        If Shamsi.GetYear(mDate) > KaranBalaSalShamsi Or Shamsi.GetYear(mDate) < KaranPaeinSalShamsi Then Exit Sub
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

    ''' <summary>
    ''' Adds the day's events from every selected pack to iTaghvim, after the all-day reminders,
    ''' finding them with Rokhdad.RokhdadhayRooz. Each ID is "pack:ID|NoveTaghvim"; AmadehSaziRoozHarSaat12Qesmat
    ''' picks the colours by the suffix and strips it, leaving the "pack:ID" Tag NamayeshWiki reads.
    ''' </summary>
    Private Sub MohasebehRokhdadhayRooz(ByVal mDate As Date)
        For Each mRokhdad In Rokhdad.RokhdadhayRooz(My.Settings.RokhdadhyEntekhaby, mDate)
            iTaghvim.Add(New InfoTaghvimRoozaneh(mRokhdad.NamFileXMLRokhdad & ":" & mRokhdad.ID & "|" & mRokhdad.NoveTaghvim, mRokhdad.Onvan, 0, 0, 0, 0))
        Next
    End Sub

    ''' <summary>
    ''' Scrolls both days to the current hour. myTBScroll keeps that hour's label in grd1; the rows
    ''' above it give the offset, the same in both ScrollViewers so the two days stay level.
    ''' </summary>
    Private Sub TaghvimRoozaneh_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        myTBScroll = grd1.Children.OfType(Of TextBlock).FirstOrDefault(Function(tb) CStr(tb.Tag) = CStr(Now.Hour))
        If myTBScroll Is Nothing Then Exit Sub
        Dim y As Double = grd1.RowDefinitions.Take(Grid.GetRow(myTBScroll)).Sum(Function(rd) rd.ActualHeight)
        ScrollViewer1.ScrollToVerticalOffset(y)
        ScrollViewer2.ScrollToVerticalOffset(y)
    End Sub

    ''' <summary>
    ''' A click anywhere on the page outside the event popup closes it. Buttons handle their own
    ''' left clicks, so clicking an event button opens the popup without this closing it.
    ''' </summary>
    Private Sub TaghvimRoozaneh_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles Me.MouseDown
        If Wiki.IsOpen AndAlso Not grdWiki.IsMouseOver Then Wiki.IsOpen = False
    End Sub

    ''' <summary>
    ''' Left steps to the next day and Right to the previous one, the way the arrows on btnBaady
    ''' and btnGhably point. Escape closes the event popup.
    ''' </summary>
    Private Sub TaghvimRoozaneh_PreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.PreviewKeyDown
        Select Case e.Key
            Case Key.Left
                BoroBaady() : e.Handled = True
            Case Key.Right
                BoroGhably() : e.Handled = True
            Case Key.Escape
                Wiki.IsOpen = False
        End Select
    End Sub

    ''' <summary>
    ''' The buttons have no Command set, so Click runs the command with this control as the
    ''' parameter, under the same CanExecute rule as the keys and the menu.
    ''' </summary>
    Private Sub btnGhably_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnGhably.Click
        RoozGhabl.Execute(Me, Nothing)
    End Sub

    Private Sub btnBaady_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnBaady.Click
        RoozBaad.Execute(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Every command is enabled only when the routed source is a Control.
    ''' </summary>
    Private Sub CanExecuteFarman(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        e.CanExecute = TypeOf e.Source Is Control
    End Sub

    Private Sub ExecutedBoroBeEmrooz(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        AmadehSazi(Now)
    End Sub

    Private Sub ExecutedRoozGhabl(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        BoroGhably()
    End Sub

    Private Sub ExecutedRoozBaad(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        BoroBaady()
    End Sub

    ''' <summary>
    ''' The monthly view opens on the Shamsi month of the left day, the yearly view on its year.
    ''' </summary>
    Private Sub ExecutedTaghvimMahaneh(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        RaiseEvent BoroBeTaghvimMahaneh(SalEntekhaby, MahEntekhaby)
    End Sub

    Private Sub ExecutedTaghvimSalaneh(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        RaiseEvent BoroBeTaghvimSalaneh(SalEntekhaby)
    End Sub

    ''' <summary>
    ''' A left click on an hour label asks for a new reminder at that hour (Tag), on the left day
    ''' for grd1's labels and on the day after it for grd2's. A right click is left to the menu.
    ''' </summary>
    Private Sub TextBlockSaat_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If e.ChangedButton <> MouseButton.Left Then Exit Sub
        Dim mDate As Date = DateConvertor.ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        If CType(sender, TextBlock).Parent Is grd2 Then mDate = mDate.AddDays(1)
        RaiseEvent RoozClickShod(mDate.AddHours(CInt(CType(sender, TextBlock).Tag)))
    End Sub

    ''' <summary>
    ''' A reminder button's Tag is the reminder's Guid, as text.
    ''' </summary>
    Private Sub btnYadavri_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        RaiseEvent YadavariClickShod(New Guid(CStr(sender.Tag)))
    End Sub

    Private Sub btnRokhdad_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        NamayeshWiki(CStr(sender.Tag), Wiki, imgWiki, fdrWiki, txtbBishtar)
    End Sub

    Private Sub txtbBastan_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles txtbBastan.MouseDown
        Wiki.IsOpen = False
    End Sub

    Private Sub txtbBastan_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBastan.MouseEnter
        txtbBastan.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBastan_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBastan.MouseLeave
        txtbBastan.TextDecorations = Nothing
    End Sub

    ''' <summary>
    ''' NamayeshWiki puts the event's Link into the Tag and hides this text when there is none.
    ''' </summary>
    Private Sub txtbBishtar_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles txtbBishtar.MouseDown
        Process.Start(CStr(txtbBishtar.Tag))
    End Sub

    Private Sub txtbBishtar_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBishtar.MouseEnter
        txtbBishtar.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBishtar_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBishtar.MouseLeave
        txtbBishtar.TextDecorations = Nothing
    End Sub

End Class
