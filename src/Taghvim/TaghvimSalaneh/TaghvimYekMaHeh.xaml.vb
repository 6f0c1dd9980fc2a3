Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' One month tile of the yearly view: the month name on a bar in the season colour, then the days
''' in six rows of seven, Saturday first. Cells before day 1 and after the last day stay empty.
''' </summary>
Public Class TaghvimYekMaHeh

    ''' <summary>
    ''' mDate is the Gregorian date of the clicked day.
    ''' </summary>
    Public Event RoozClickShod(mDate As Date)
    ''' <summary>
    ''' s is the Shamsi year and m the month number, 1 to 12, of this tile.
    ''' </summary>
    Public Event MahClickShod(s As Integer, m As Byte)

    Private SalTile As Integer
    Private MahTile As Byte

    Private _RangFasl As Color = Colors.Gray
    ''' <summary>
    ''' Paints the title bar and the frame at once, so it may be set before or after AmadehSazi.
    ''' </summary>
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ فصل")>
    Public Property RangFasl As Color
        Get
            Return _RangFasl
        End Get
        Set(value As Color)
            _RangFasl = value
            brdOnvan.Background = New SolidColorBrush(value)
            brdMah.BorderBrush = New SolidColorBrush(value)
        End Set
    End Property

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebuilds the tile for Shamsi year sal and month mah (1 to 12). Today takes the today
    ''' colours, and holidays by SubVaFuncEshteraky.AyaTatylHast the holiday colour.
    ''' </summary>
    Public Sub AmadehSazi(sal As Integer, mah As Integer)
        SalTile = sal
        MahTile = mah
        txtbOnvanMah.Text = TaghvimShamsi.NamMahHayShamsi(mah - 1)
        brdMah.Background = New SolidColorBrush(My.Settings.RangZaminehTaghvim)

        For Each ch As Object In grdRoozha.Children
            If TypeOf ch Is Border Then
                RemoveHandler CType(ch, Border).MouseLeftButtonUp, AddressOf rooz_MouseLeftButtonUp
            End If
        Next
        grdRoozha.Children.Clear()

        Dim RoozAvval As Date = DateConvertor.ShamsiToMiladi(sal, mah, 1)
        ' Weekday counted from Saturday gives 1 to 7, so minus one is the column of day 1 and the
        ' number of empty cells before it. Six rows hold even 31 days starting on a Friday.
        Dim SotoonAvval As Integer = Weekday(RoozAvval, FirstDayOfWeek.Saturday) - 1
        For i As Integer = 1 To SotoonAvval
            grdRoozha.Children.Add(New Border)
        Next

        Dim RangTatyl As New SolidColorBrush(My.Settings.RangTatyl)
        Dim RangAddy As New SolidColorBrush(My.Settings.RangNevshtehTaghvim)
        Dim RangEmrooz As New SolidColorBrush(My.Settings.RangNevshtehEmrooz)
        Dim Rooz As Date, brd As Border, txtb As TextBlock, Tatyl As Boolean
        For r As Integer = 1 To TaghvimShamsi.Shamsi.GetDaysInMonth(sal, mah)
            Rooz = RoozAvval.AddDays(r - 1)
            Tatyl = SubVaFuncEshteraky.AyaTatylHast(Rooz)
            txtb = New TextBlock
            txtb.Text = r.ToString
            txtb.HorizontalAlignment = HorizontalAlignment.Center
            txtb.VerticalAlignment = VerticalAlignment.Center
            brd = New Border
            brd.Style = FindResource("BorderRooz")
            brd.Child = txtb
            brd.Tag = Rooz
            If Rooz = Now.Date Then
                ' A holiday today keeps the holiday colour as its background.
                brd.Background = New SolidColorBrush(If(Tatyl, My.Settings.RangTatyl, My.Settings.RangZaminehEmrooz))
                txtb.Foreground = RangEmrooz
                txtb.FontWeight = FontWeights.Bold
            ElseIf Tatyl Then
                txtb.Foreground = RangTatyl
            Else
                txtb.Foreground = RangAddy
            End If
            AddHandler brd.MouseLeftButtonUp, AddressOf rooz_MouseLeftButtonUp
            grdRoozha.Children.Add(brd)
        Next
        RangTatyl = Nothing : RangAddy = Nothing : RangEmrooz = Nothing
        brd = Nothing : txtb = Nothing
    End Sub

    Private Sub rooz_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        RaiseEvent RoozClickShod(CDate(CType(sender, Border).Tag))
    End Sub

    Private Sub brdOnvan_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles brdOnvan.MouseLeftButtonUp
        e.Handled = True
        RaiseEvent MahClickShod(SalTile, MahTile)
    End Sub

    Private Sub brdOnvan_MouseEnter(sender As Object, e As MouseEventArgs) Handles brdOnvan.MouseEnter
        txtbOnvanMah.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub brdOnvan_MouseLeave(sender As Object, e As MouseEventArgs) Handles brdOnvan.MouseLeave
        txtbOnvanMah.TextDecorations = Nothing
    End Sub
End Class
