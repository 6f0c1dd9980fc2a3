' A WPF date picker for the Shamsi calendar, built as a combo box. Its face shows a weekday label
' and three buttons for day, month and year, and its single drop-down item holds a MinCal
' calendar. The selected year, month and day live in three public fields that every handler
' shares. The calendar's events, the arrow keys, the mouse wheel and BoroeBeTarikh each write
' those fields and pass them to BarresySehatTarikh. The face parts are then refreshed by looking
' them up by name in ComboBox1's template. The weekday label comes from converting to a Gregorian
' date and counting weekdays from Saturday.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class NegahDarandehTarikh
    ''' <summary>
    ''' The -1 and 0 start values are the same ones BoroeBeTarikh treats as "use today's part", so
    ''' the selection is empty until Loaded or the calendar fills it.
    ''' </summary>
    Public SalEntekhaby As Integer = -1
    Public MahEntekhaby As Byte = 0
    Public RoozEntekhaby As Byte = 0
    ''' <summary>
    ''' This is read only in the Loaded handler, so a value set after the control has loaded is not
    ''' shown until Loaded fires again.
    ''' </summary>
    Public TarikhMaghsad As Date = Date.Now
    Public Event TarikhTaghirKard(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
    ''' <summary>
    ''' This is copied into the calendar only in minCalNegah_Loaded, as is the holiday flag below,
    ''' so a change made after the calendar has loaded is not passed on to it.
    ''' </summary>
    Dim AyaPayamha As Boolean = True
    Private _NamayeshRoozHayTatyl As Boolean = True

    <ComponentModel.Category("Tanzimat"), ComponentModel.Description("نمایش پیام های کاربر")>
    Public Property NamayeshPayamHa As Boolean
        Get
            Return AyaPayamha
        End Get
        Set(ByVal v As Boolean)
            AyaPayamha = v
        End Set
    End Property

    <ComponentModel.Category("Tanzimat"), ComponentModel.Description("نمایش روز های تعطیل")>
    Public Property NamayeshRoozHayTatyl As Boolean
        Get
            Return _NamayeshRoozHayTatyl
        End Get
        Set(ByVal v As Boolean)
            _NamayeshRoozHayTatyl = v
        End Set
    End Property

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The calendar sits in the drop-down item's template, so the template is applied here to
        ' reach it and join its handlers once.
        Dim itemTaghvimKoochak As ComboBoxItem = ComboBox1.Items(0)
        itemTaghvimKoochak.ApplyTemplate()
        ' FindName returns Nothing when no template part has this name, and the AddHandler lines
        ' below would then fail.
        Dim taghvimKoochak As MinCal = itemTaghvimKoochak.Template.FindName("minCalNegah", itemTaghvimKoochak)
        AddHandler taghvimKoochak.Loaded, AddressOf minCalNegah_Loaded
        AddHandler taghvimKoochak.TarikhTaghirKard, AddressOf minCalNegah_TarikhTaghirKard
        AddHandler taghvimKoochak.RoozClickShod, AddressOf minCalNegah_RoozClickShod
    End Sub

    ''' <summary>
    ''' The sender is the calendar from the drop-down item. The display flags and the current
    ''' selection are pushed into it before it is switched to its days page and its today menu is
    ''' shown.
    ''' </summary>
    Private Sub minCalNegah_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        With DirectCast(sender, MinCal)
            .NamayeshPayamHa = AyaPayamha
            .NamayeshRoozHayTatyl = _NamayeshRoozHayTatyl
            .SalEntekhaby = SalEntekhaby
            .MahEntekhaby = MahEntekhaby
            .RoozEntekhaby = RoozEntekhaby
            .BoroBeSafhehy(MinCal.SafheH.RoozHa)
            .NamayeshMenuEmrooz = Visibility.Visible
        End With
    End Sub

    ''' <summary>
    ''' Stores the calendar's date and rebuilds the whole face. NamMahHayShamsi is indexed from
    ''' zero, so month 1 reads entry 0. Weekday with Saturday first gives 1 for Saturday, so a
    ''' Saturday reads NamRoozhayHafteh(0) and a Friday reads index 6.
    ''' </summary>
    Private Sub minCalNegah_TarikhTaghirKard(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
        SalEntekhaby = s : MahEntekhaby = m : RoozEntekhaby = r
        DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby.ToString
        DirectCast(ComboBox1.Template.FindName("btnMah", ComboBox1), Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
        DirectCast(ComboBox1.Template.FindName("btnSal", ComboBox1), Button).Content = SalEntekhaby.ToString
        ' The event is raised only here, on a change made in the calendar, not
        ' on keyboard, wheel or BoroeBeTarikh changes.
        RaiseEvent TarikhTaghirKard(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    ''' <summary>
    ''' A day click only stores the date and closes the drop-down. The face text is not rewritten in
    ''' this handler.
    ''' </summary>
    Private Sub minCalNegah_RoozClickShod(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
        SalEntekhaby = s : MahEntekhaby = m : RoozEntekhaby = r
        ComboBox1.IsDropDownOpen = False
    End Sub

    ''' <summary>
    ''' Each argument left at its default is replaced on its own by today's part. For example,
    ''' BoroeBeTarikh(1400) keeps 1400 but takes today's month and day. Calling it with no arguments
    ''' is what Space does.
    ''' </summary>
    Sub BoroeBeTarikh(Optional ByVal s As Integer = -1, Optional ByVal m As Byte = 0, Optional ByVal r As Byte = 0)
        If s = -1 Then s = SalJary
        If m = 0 Then m = CByte(MahJary)
        If r = 0 Then r = CByte(RoozJary)
        SalEntekhaby = s : MahEntekhaby = m : RoozEntekhaby = r
        ' The fields are set before the Try, so the new selection holds even when the face parts
        ' below cannot be reached and the exception is swallowed.
        BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        Try
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("btnMah", ComboBox1), Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
            DirectCast(ComboBox1.Template.FindName("btnSal", ComboBox1), Button).Content = SalEntekhaby
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' TarikhMaghsad is split into Shamsi parts here, so the first date shown is that moment
    ''' converted, not a Gregorian day number.
    ''' </summary>
    Private Sub NegahDarandehTarikh_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        BoroeBeTarikh(Shamsi.GetYear(TarikhMaghsad), CByte(Shamsi.GetMonth(TarikhMaghsad)), CByte(Shamsi.GetDayOfMonth(TarikhMaghsad)))
    End Sub
    ''' <summary>
    ''' Up moves the day back and Down moves it forward, wrapping within the current month. Up and
    ''' Down leave e.Handled false, while Right and Space mark the key handled.
    ''' </summary>
    Private Sub btnChandom_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Select Case e.Key
            Case Key.Up
                ' Byte arithmetic needs a day of at least 1 here, because 0 - 1 would overflow.
                ' Day 1 becomes 0 and is then wrapped to the month's last day.
                RoozEntekhaby -= CByte(1)
                If RoozEntekhaby = 0 Then RoozEntekhaby = CByte(Shamsi.GetDaysInMonth(SalEntekhaby, MahEntekhaby))
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            Case Key.Down
                RoozEntekhaby += CByte(1)
                ' In a 31-day month, 31 becomes 32, which is greater than 31, so the day goes back
                ' to 1.
                If RoozEntekhaby > Shamsi.GetDaysInMonth(SalEntekhaby, MahEntekhaby) Then RoozEntekhaby = CByte(1)
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            ' Right jumps from the day button to the year button, and Left in
            ' btnSal_PreviewKeyDown jumps back.
            Case Key.Right
                DirectCast(ComboBox1.Template.FindName("btnSal", ComboBox1), Button).Focus()
                e.Handled = True
            Case Key.Space
                BoroeBeTarikh(, , ) : e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Month keys wrap between 12 and 1 and leave the day as it is. The day button is refreshed
    ''' after BarresySehatTarikh, so it shows whatever day stands once the check has run.
    ''' </summary>
    Private Sub btnMah_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Select Case e.Key
            Case Key.Up
                MahEntekhaby -= CByte(1)
                If MahEntekhaby = 0 Then MahEntekhaby = CByte(12)
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
                DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            Case Key.Down
                MahEntekhaby += CByte(1)
                If MahEntekhaby > 12 Then MahEntekhaby = CByte(1)
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
                DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            Case Key.Space
                BoroeBeTarikh(, , ) : e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Year keys follow the same pattern as the day and month. Up lowers the year and Down raises
    ''' it, and the face is refreshed after the check.
    ''' </summary>
    Private Sub btnSal_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Select Case e.Key
            Case Key.Left
                DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Focus() : e.Handled = True
            Case Key.Up
                SalEntekhaby -= 1
                ' The lower wrap is keyed to the literal 1299. Stepping down from 1300 gives 1299,
                ' which is replaced by KaranBalaSalShamsi.
                If SalEntekhaby = 1299 Then SalEntekhaby = KaranBalaSalShamsi
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = SalEntekhaby
                DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
            Case Key.Space
                BoroeBeTarikh(, , ) : e.Handled = True
            ' Right has no action here and is left unhandled, so the key keeps routing.
            Case Key.Right

            Case Key.Down
                SalEntekhaby += 1
                ' Stepping past KaranBalaSalShamsi wraps to KaranPaeinSalShamsi, so Up and Down
                ' cycle through the whole allowed range.
                If SalEntekhaby > KaranBalaSalShamsi Then SalEntekhaby = KaranPaeinSalShamsi
                BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                DirectCast(sender, Button).Content = SalEntekhaby
                DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
                DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        End Select
    End Sub
    ''' <summary>
    ''' When a face button gains focus, an open drop-down is closed first so that the keys reach the
    ''' button and not the calendar.
    ''' </summary>
    Private Sub btnHa_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If ComboBox1.IsDropDownOpen Then ComboBox1.IsDropDownOpen = False
        DirectCast(sender, Button).Focus()
    End Sub

    ''' <summary>
    ''' The wheel is ignored while the drop-down is open. Scrolling down (negative Delta) moves the
    ''' day forward and scrolling up moves it back, the same as Down and Up. A Delta of exactly 1
    ''' matches neither branch and does nothing.
    ''' </summary>
    Private Sub btnChandom_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)
        If ComboBox1.IsDropDownOpen Then Exit Sub
        If e.Delta < 1 Then
            RoozEntekhaby += CByte(1)
            If RoozEntekhaby > Shamsi.GetDaysInMonth(SalEntekhaby, MahEntekhaby) Then RoozEntekhaby = CByte(1)
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        ElseIf e.Delta > 1 Then
            RoozEntekhaby -= CByte(1)
            If RoozEntekhaby = 0 Then RoozEntekhaby = CByte(Shamsi.GetDaysInMonth(SalEntekhaby, MahEntekhaby))
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same wheel rules as the day handler, but steps the month with wrapping
    ''' between 12 and 1. The day and weekday are refreshed after the check.
    ''' </summary>
    Private Sub btnMah_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)
        If ComboBox1.IsDropDownOpen Then Exit Sub
        If e.Delta < 1 Then
            MahEntekhaby += CByte(1)
            If MahEntekhaby > 12 Then MahEntekhaby = CByte(1)
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
            DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        ElseIf e.Delta > 1 Then
            MahEntekhaby -= CByte(1)
            If MahEntekhaby = 0 Then MahEntekhaby = CByte(12)
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = NamMahHayShamsi(MahEntekhaby - 1)
            DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same wheel rules, but steps the year. It wraps past KaranBalaSalShamsi to
    ''' KaranPaeinSalShamsi, and from below 1300 to the upper bound.
    ''' </summary>
    Private Sub btnSal_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseWheelEventArgs)
        If ComboBox1.IsDropDownOpen Then Exit Sub
        If e.Delta < 1 Then
            SalEntekhaby += 1
            If SalEntekhaby > KaranBalaSalShamsi Then SalEntekhaby = KaranPaeinSalShamsi
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = SalEntekhaby
            DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        ElseIf e.Delta > 1 Then
            SalEntekhaby -= 1
            If SalEntekhaby = 1299 Then SalEntekhaby = KaranBalaSalShamsi
            BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
            DirectCast(sender, Button).Content = SalEntekhaby
            DirectCast(ComboBox1.Template.FindName("btnChandom", ComboBox1), Button).Content = RoozEntekhaby
            DirectCast(ComboBox1.Template.FindName("txtbChandShanbeh", ComboBox1), TextBlock).Text = NamRoozhayHafteh(Weekday(ShamsiToMiladi(SalEntekhaby, MahEntekhaby, RoozEntekhaby), FirstDayOfWeek.Saturday) - 1)
        End If
    End Sub

    Private Sub txtBoroBeEmrooz_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The label shows today in day / month / year order, while the face buttons read day,
        ' month, year from left to right in the template.
        DirectCast(sender, TextBlock).Text = String.Format("امروز :  {0} / {1} / {2}", RoozJary, MahJary, SalJary)
    End Sub

    ''' <summary>
    ''' Moves only the calendar to today and its days page. This control's own fields are not
    ''' written here.
    ''' </summary>
    Private Sub txtBoroBeEmrooz_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim itemTaghvimKoochak As ComboBoxItem = ComboBox1.Items(0)
        Dim taghvimKoochak As MinCal = itemTaghvimKoochak.Template.FindName("minCalNegah", itemTaghvimKoochak)
        taghvimKoochak.SalEntekhaby = SalJary : taghvimKoochak.MahEntekhaby = CByte(MahJary) : taghvimKoochak.RoozEntekhaby = CByte(RoozJary)
        taghvimKoochak.BoroBeSafhehy(MinCal.SafheH.RoozHa)
    End Sub

    Private Sub txtBoroBeEmrooz_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Marking the release handled keeps the click from bubbling on to the enclosing drop-down
        ' item.
        e.Handled = True
    End Sub

    Private Sub txtBoroBeEmrooz_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' A hover colour marks the today label as clickable, and MouseLeave restores black.
        DirectCast(sender, TextBlock).Foreground = New Media.SolidColorBrush(Color.FromRgb(0, &H66, &HDD))
    End Sub

    Private Sub txtBoroBeEmrooz_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        DirectCast(sender, TextBlock).Foreground = New Media.SolidColorBrush(Colors.Black)
    End Sub

    ''' <summary>
    ''' F1 opens the help topic for this control anywhere inside it and stops the key there.
    ''' </summary>
    Private Sub NegahDarandehTarikh_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Key.F1 Then
            AvardanHelp("Topic_NegahDarandeyTarikh.htm") : e.Handled = True
        End If
    End Sub

End Class
