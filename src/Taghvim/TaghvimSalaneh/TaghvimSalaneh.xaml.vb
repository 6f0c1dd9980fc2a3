' Shows one year as a WPF control: twelve TaghvimYekMaHeh tiles in a grid with separator bars,
' plus a caption for the year. The year shown is held in SalEntekhaby. Five commands either change
' it and call AmadeSazi to refill the tiles already in the grid, or raise BoroBeRoozaneh and
' BoroBeTaghvimMahaneh so the host can switch views. The tiles are not built in the constructor.
' The Completed handler of the EffectPage storyboard, attached on the first Loaded, clears
' grdMahHa and builds tiles and bars anew each time it fires. Tile clicks reach the host through
' RoozClickShod and MahClickShod, which Unloaded detaches again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

Public Class TaghvimSalaneh

    ''' <summary>
    ''' The instances created here are replaced in the constructor by named commands that carry key
    ''' gestures, and only those replacements are bound and given to the menu items.
    ''' </summary>
    Private TaghvimRoozaneh As New RoutedCommand, TaghvimMahaneh As New RoutedCommand
    Private BoroBeEmsal As New RoutedCommand, SalGhabl As New RoutedCommand, SalBaad As New RoutedCommand

    ''' <summary>
    ''' The host receives the year as an Integer and the month as a Byte, either from a tile click
    ''' or from the TaghvimMahaneh command.
    ''' </summary>
    Delegate Sub BoroBeTaghvimMahanehEventHandler(s As Integer, m As Byte)
    Public Event BoroBeTaghvimMahaneh As BoroBeTaghvimMahanehEventHandler

    Delegate Sub BoroBeRoozanehEventHandler(mDate As Date)
    Public Event BoroBeRoozaneh As BoroBeRoozanehEventHandler

    ''' <summary>
    ''' Starts from My.Settings. The setter does not repaint, so a new color only shows at the next
    ''' AmadeSazi call or the next tile build.
    ''' </summary>
    Private _RangOnvanSalJary As Color = My.Settings.RangOnvanJary
    <Category("Rangha"), Description("رنگ سال جاری")>
    Public Property RangOnvanSalJary As Color
        Get
            Return _RangOnvanSalJary
        End Get
        Set(value As Color)
            _RangOnvanSalJary = value
        End Set
    End Property

    Private _RangOnvanSalAddy As Color = My.Settings.RangNevshtehTaghvim
    <Category("Rangha"), Description("رنگ عادی سال")>
    Public Property RangOnvanSalAddy As Color
        Get
            Return _RangOnvanSalAddy
        End Get
        Set(value As Color)
            _RangOnvanSalAddy = value
        End Set
    End Property

    ''' <summary>
    ''' Public field read by AmadeSazi, the tile builder and the view-switching commands. The
    ''' previous and next commands keep it within KaranPaeinSalShamsi and KaranBalaSalShamsi, but
    ''' setting it directly is not bounded.
    ''' </summary>
    Public SalEntekhaby As Integer = TaghvimShamsi.SalJary

    ''' <summary>
    ''' Set once the storyboard has the handler that builds the tiles. The storyboard runs again on
    ''' every load and keeps that handler, so it is added only once.
    ''' </summary>
    Private MahHaDarEffect As Boolean

    ''' <summary>
    ''' Each command is bound on the control and again on btnSalBady and btnSalGhably, so routing
    ''' that starts at either button finds a handler there. The gestures come from each command's
    ''' InputGestures, and WPF matches them only while focus is inside an element holding the
    ''' binding.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Dim IGC As New InputGestureCollection()
        IGC.Add(New KeyGesture(Key.Space, ModifierKeys.Control))
        BoroBeEmsal = New RoutedCommand("BoroBeEmsal", GetType(MenuItem), IGC)
        Me.CommandBindings.Add(New CommandBinding(BoroBeEmsal, AddressOf ExecutedBoroBeEmsal, AddressOf CanExecuteBoroBeEmsal))
        btnSalBady.CommandBindings.Add(New CommandBinding(BoroBeEmsal, AddressOf ExecutedBoroBeEmsal, AddressOf CanExecuteBoroBeEmsal))
        btnSalGhably.CommandBindings.Add(New CommandBinding(BoroBeEmsal, AddressOf ExecutedBoroBeEmsal, AddressOf CanExecuteBoroBeEmsal))
        IGC = Nothing

        Me.mnuBoroBeEmsal.Command = BoroBeEmsal


        Dim IGC1 As New InputGestureCollection()
        IGC1.Add(New KeyGesture(Key.PageUp, ModifierKeys.Control))
        SalGhabl = New RoutedCommand("SalGhabl", GetType(MenuItem), IGC1)
        Me.CommandBindings.Add(New CommandBinding(SalGhabl, AddressOf ExecutedSalGhabl, AddressOf CanExecuteSalGhabl))
        btnSalBady.CommandBindings.Add(New CommandBinding(SalGhabl, AddressOf ExecutedSalGhabl, AddressOf CanExecuteSalGhabl))
        btnSalGhably.CommandBindings.Add(New CommandBinding(SalGhabl, AddressOf ExecutedSalGhabl, AddressOf CanExecuteSalGhabl))
        IGC1 = Nothing

        Me.mnuSalGhabl.Command = SalGhabl


        Dim IGC2 As New InputGestureCollection()
        IGC2.Add(New KeyGesture(Key.PageDown, ModifierKeys.Control))
        SalBaad = New RoutedCommand("SalBaad", GetType(MenuItem), IGC2)
        Me.CommandBindings.Add(New CommandBinding(SalBaad, AddressOf ExecutedSalBaad, AddressOf CanExecuteSalBaad))
        btnSalBady.CommandBindings.Add(New CommandBinding(SalBaad, AddressOf ExecutedSalBaad, AddressOf CanExecuteSalBaad))
        btnSalGhably.CommandBindings.Add(New CommandBinding(SalBaad, AddressOf ExecutedSalBaad, AddressOf CanExecuteSalBaad))
        IGC2 = Nothing

        Me.mnuSalBaad.Command = SalBaad

        Dim IGC3 As New InputGestureCollection()
        IGC3.Add(New KeyGesture(Key.Tab, ModifierKeys.Control Or ModifierKeys.Shift))

        TaghvimRoozaneh = New RoutedCommand("TaghvimRoozaneh", GetType(MenuItem), IGC3)
        Me.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteTaghvimRoozaneh))
        btnSalBady.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteTaghvimRoozaneh))
        btnSalGhably.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteTaghvimRoozaneh))
        IGC3 = Nothing

        Me.mnuTaghvimRoozaneh.Command = TaghvimRoozaneh

        Dim IGC4 As New InputGestureCollection()
        IGC4.Add(New KeyGesture(Key.Tab, ModifierKeys.Control))

        TaghvimMahaneh = New RoutedCommand("TaghvimMahaneh", GetType(MenuItem), IGC4)
        Me.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteTaghvimMahaneh))
        btnSalBady.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteTaghvimMahaneh))
        btnSalGhably.CommandBindings.Add(New CommandBinding(TaghvimMahaneh, AddressOf ExecutedTaghvimMahaneh, AddressOf CanExecuteTaghvimMahaneh))
        IGC4 = Nothing


        Me.mnuTaghvimMahaneh.Command = TaghvimMahaneh

        ' Loaded calls Me.Focus, which does nothing unless the control is focusable. Focus inside
        ' the control is what lets the key gestures reach its bindings.
        Me.Focusable = True
    End Sub

    ''' <summary>
    ''' The command is enabled only when the routed source is a Control, and this control itself
    ''' qualifies. The other three CanExecute handlers below use the same test.
    ''' </summary>
    Private Sub CanExecuteBoroBeEmsal(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim target As Control = TryCast(e.Source, Control)

        If target IsNot Nothing Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' Jumps back to the current year, refills the tiles, and makes the control a focus scope again
    ''' so later gestures stay inside it.
    ''' </summary>
    Private Sub ExecutedBoroBeEmsal(sender As Object, e As ExecutedRoutedEventArgs)
        SalEntekhaby = TaghvimShamsi.SalJary
        AmadeSazi()
        Me.Focusable = True
        FocusManager.SetIsFocusScope(Me, True)
    End Sub

    Private Sub CanExecuteSalGhabl(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim target As Control = TryCast(e.Source, Control)

        If target IsNot Nothing Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' At the lower bound nothing changes and no refill happens; only the focus scope is reset.
    ''' </summary>
    Private Sub ExecutedSalGhabl(sender As Object, e As ExecutedRoutedEventArgs)
        If SalEntekhaby > KaranPaeinSalShamsi Then
            SalEntekhaby -= 1
            AmadeSazi()
        End If
        FocusManager.SetIsFocusScope(Me, True)
    End Sub

    Private Sub CanExecuteSalBaad(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim target As Control = TryCast(e.Source, Control)

        If target IsNot Nothing Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' The mirror of ExecutedSalGhabl, bounded by KaranBalaSalShamsi.
    ''' </summary>
    Private Sub ExecutedSalBaad(sender As Object, e As ExecutedRoutedEventArgs)
        If SalEntekhaby < KaranBalaSalShamsi Then
            SalEntekhaby += 1
            AmadeSazi()
        End If
        FocusManager.SetIsFocusScope(Me, True)
    End Sub

    Private Sub CanExecuteTaghvimRoozaneh(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim target As Control = TryCast(e.Source, Control)

        If target IsNot Nothing Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' For the current year the host gets today's date converted by DateConvertor.ShamsiToMiladi.
    ''' For any other year it gets day 1 of month 1 of SalEntekhaby, converted the same way.
    ''' </summary>
    Private Sub ExecutedTaghvimRoozaneh(sender As Object, e As ExecutedRoutedEventArgs)
        Dim mDate
        If SalEntekhaby = TaghvimShamsi.SalJary Then
            mDate = DateConvertor.ShamsiToMiladi(TaghvimShamsi.SalJary, TaghvimShamsi.MahJary, TaghvimShamsi.RoozJary)
        Else
            mDate = DateConvertor.ShamsiToMiladi(SalEntekhaby, 1, 1)
        End If
        RaiseEvent BoroBeRoozaneh(mDate)
        mDate = Nothing
        FocusManager.SetIsFocusScope(Me, True)
    End Sub

    Private Sub CanExecuteTaghvimMahaneh(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim target As Control = TryCast(e.Source, Control)

        If target IsNot Nothing Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' For the current year this opens on the current month; for any other year it opens on month
    ''' 1.
    ''' </summary>
    Private Sub ExecutedTaghvimMahaneh(sender As Object, e As ExecutedRoutedEventArgs)
        If SalEntekhaby = TaghvimShamsi.SalJary Then
            RaiseEvent BoroBeTaghvimMahaneh(TaghvimShamsi.SalJary, TaghvimShamsi.MahJary)
        Else
            RaiseEvent BoroBeTaghvimMahaneh(SalEntekhaby, 1)
        End If
        FocusManager.SetIsFocusScope(Me, True)
    End Sub

    ''' <summary>
    ''' Refills the tiles already in grdMahHa for SalEntekhaby without rebuilding them. If the
    ''' storyboard has not yet built the tiles, only the caption changes.
    ''' </summary>
    Private Sub AmadeSazi()
        tbSal.Text = SalEntekhaby
        If SalEntekhaby = TaghvimShamsi.SalJary Then
            tbSal.Foreground = New SolidColorBrush(RangOnvanSalJary)
        Else
            tbSal.Foreground = New SolidColorBrush(RangOnvanSalAddy)
        End If

        Try
            ' The Loading overlay is raised above the grid, and DoEvents runs pending window
            ' messages before the loop blocks the thread.
            Loading.Visibility = System.Windows.Visibility.Visible
            Panel.SetZIndex(Loading, 1)
            System.Windows.Forms.Application.DoEvents()
            ' The counter advances only on TaghvimYekMaHeh children, skipping the separator
            ' rectangles. The tiles therefore get months 1 to 12 in the order the builder added
            ' them.
            Dim i As Integer = 1
            For Each mah In grdMahHa.Children
                If TypeOf mah Is TaghvimYekMaHeh Then
                    DirectCast(mah, TaghvimYekMaHeh).AmadehSazi(SalEntekhaby, i)
                    i += 1
                End If
            Next
            i = Nothing
        Catch ex As Exception

        Finally
            ' Finally always lowers the overlay, even after an exception in the loop is swallowed.
            Loading.Visibility = Visibility.Hidden
            Panel.SetZIndex(Loading, 0)
        End Try


    End Sub

    ''' <summary>
    ''' Forwards a tile's date click unchanged to the host.
    ''' </summary>
    Private Sub RoozClickShod(mDate As Date)
        RaiseEvent BoroBeRoozaneh(mDate)
    End Sub

    ''' <summary>
    ''' Forwards a tile's month click unchanged to the host.
    ''' </summary>
    Private Sub MahClickShod(s As Integer, m As Byte)
        RaiseEvent BoroBeTaghvimMahaneh(s, m)
    End Sub
    Private Sub TaghvimSalaneh_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' FindResource throws if the key is missing, so the Nothing check only covers a null
        ' resource value.
        Dim EffectPage As Storyboard = DirectCast(FindResource("EffectPage"), Storyboard)
        If EffectPage IsNot Nothing AndAlso Not MahHaDarEffect Then
            MahHaDarEffect = True
            ' Runs every time the storyboard completes. Because the grid is cleared first,
            ' repeated loads never stack a second set of tiles.
            AddHandler EffectPage.Completed, Sub()
                                               ' The tiles and lines of an earlier load go, and
                                               ' are built again with their click handlers.
                                               grdMahHa.Children.Clear()
                                               ' Same caption and color logic as AmadeSazi,
                                               ' repeated here because the tiles do not exist yet
                                               ' when it would run.
                                               tbSal.Text = SalEntekhaby
                                               If SalEntekhaby = TaghvimShamsi.SalJary Then
                                                   tbSal.Foreground = New SolidColorBrush(RangOnvanSalJary)
                                               Else
                                                   tbSal.Foreground = New SolidColorBrush(RangOnvanSalAddy)
                                               End If
                                               Dim mah As TaghvimYekMaHeh
                                               Try
                                                   ' The grid has 7 columns and 5 rows. Tiles go in the
                                                   ' even cells, and the odd columns and rows hold the
                                                   ' bars. Months run down a column three at a time, so
                                                   ' i = 8 falls in the 7 to 9 group, giving column 4,
                                                   ' and in the middle row, giving row 2.
                                                   For i As Integer = 1 To 12

                                                       mah = New TaghvimYekMaHeh()
                                                       If i >= 1 AndAlso i <= 3 Then
                                                           mah.RangFasl = Color.FromRgb(71, 179, 66)
                                                           Grid.SetColumn(mah, 0)
                                                       End If
                                                       If i >= 4 AndAlso i <= 6 Then
                                                           mah.RangFasl = Colors.Green
                                                           Grid.SetColumn(mah, 2)
                                                       End If
                                                       If i >= 7 AndAlso i <= 9 Then
                                                           mah.RangFasl = Colors.Orange
                                                           Grid.SetColumn(mah, 4)
                                                       End If
                                                       If i >= 10 AndAlso i <= 12 Then
                                                           mah.RangFasl = Colors.Blue
                                                           Grid.SetColumn(mah, 6)
                                                       End If
                                                       If i = 1 Or i = 4 Or i = 7 Or i = 10 Then
                                                           Grid.SetRow(mah, 0)
                                                       End If
                                                       If i = 2 Or i = 5 Or i = 8 Or i = 11 Then
                                                           Grid.SetRow(mah, 2)
                                                       End If
                                                       If i = 3 Or i = 6 Or i = 9 Or i = 12 Then
                                                           Grid.SetRow(mah, 4)
                                                       End If

                                                       mah.Margin = New Thickness(2)
                                                       ' The handlers are attached before AmadehSazi fills
                                                       ' the tile, and Unloaded removes them again.
                                                       AddHandler mah.RoozClickShod, AddressOf RoozClickShod
                                                       AddHandler mah.MahClickShod, AddressOf MahClickShod
                                                       mah.AmadehSazi(SalEntekhaby, i)
                                                       grdMahHa.Children.Add(mah)
                                                   Next
                                                   mah = Nothing
                                               Catch ex As Exception
                                               End Try
                                               ' The three vertical bars fill columns 1, 3 and 5
                                               ' and span all 5 rows.
                                               Dim RectSotonJodaKonandeh As Rectangle
                                               For i As Integer = 1 To 3
                                                   RectSotonJodaKonandeh = New Rectangle

                                                   If i = 1 Then
                                                       Grid.SetColumn(RectSotonJodaKonandeh, 1)
                                                   End If
                                                   If i = 2 Then
                                                       Grid.SetColumn(RectSotonJodaKonandeh, 3)
                                                   End If
                                                   If i = 3 Then
                                                       Grid.SetColumn(RectSotonJodaKonandeh, 5)
                                                   End If
                                                   Grid.SetRowSpan(RectSotonJodaKonandeh, 5)
                                                   RectSotonJodaKonandeh.Fill = New SolidColorBrush(My.Settings.RangKhathayJodaKonandeh)
                                                   grdMahHa.Children.Add(RectSotonJodaKonandeh)
                                               Next
                                               RectSotonJodaKonandeh = Nothing
                                               ' The two horizontal bars fill rows 1 and 3 and span
                                               ' all 7 columns, crossing the vertical bars.
                                               Dim ReshteJodaKonandeh As Rectangle
                                               For i As Integer = 1 To 2
                                                   ReshteJodaKonandeh = New Rectangle

                                                   If i = 1 Then
                                                       Grid.SetRow(ReshteJodaKonandeh, 1)
                                                   End If
                                                   If i = 2 Then
                                                       Grid.SetRow(ReshteJodaKonandeh, 3)
                                                   End If
                                                   Grid.SetColumnSpan(ReshteJodaKonandeh, 7)
                                                   ReshteJodaKonandeh.Fill = New SolidColorBrush(My.Settings.RangKhathayJodaKonandeh)
                                                   grdMahHa.Children.Add(ReshteJodaKonandeh)
                                               Next
                                               ReshteJodaKonandeh = Nothing
                                               ' The overlay that AmadeSazi may have raised is
                                               ' lowered once the build ends.
                                               Loading.Visibility = Visibility.Hidden
                                               Panel.SetZIndex(Loading, 0)
                                           End Sub
        End If
        ' This moves keyboard focus into the control so the command gestures work right after
        ' loading.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Scrolling down (negative Delta) moves to the next year, and scrolling up moves to the
    ''' previous one. A Delta of exactly 1 does nothing, while 0 counts as down. The command targets
    ''' this control, so it runs wherever keyboard focus is.
    ''' </summary>
    Private Sub TaghvimSalaneh_MouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Me.MouseWheel
        ' Execute targets the control itself, whose own CommandBindings handle the command
        ' whatever holds focus.
        If e.Delta < 1 Then
            SalBaad.Execute(Nothing, Me)
        ElseIf e.Delta > 1 Then
            SalGhabl.Execute(Nothing, Me)
        End If
    End Sub
    ''' <summary>
    ''' Detaches the click handlers added when the tiles were built. The tiles themselves stay in
    ''' grdMahHa until the storyboard of the next load rebuilds them.
    ''' </summary>
    Private Sub TaghvimSalaneh_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Only tiles carry the handlers, so the separator rectangles are skipped.
        For Each mah In grdMahHa.Children
            If TypeOf mah Is TaghvimYekMaHeh Then
                RemoveHandler DirectCast(mah, TaghvimYekMaHeh).RoozClickShod, AddressOf RoozClickShod
                RemoveHandler DirectCast(mah, TaghvimYekMaHeh).MahClickShod, AddressOf MahClickShod
            End If
        Next
    End Sub

    ''' <summary>
    ''' Me goes as the command parameter, which the handlers ignore. With no target, WPF routes the
    ''' command from the element that has keyboard focus, so it runs only if that element or one of
    ''' its ancestors holds a binding.
    ''' </summary>
    Private Sub btnSalBady_Click(sender As Object, e As RoutedEventArgs) Handles btnSalBady.Click
        SalBaad.Execute(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The mirror of btnSalBady_Click, stepping back one year through SalGhabl.
    ''' </summary>
    Private Sub btnSalGhably_Click(sender As Object, e As RoutedEventArgs) Handles btnSalGhably.Click
        SalGhabl.Execute(Me, Nothing)
    End Sub
End Class
