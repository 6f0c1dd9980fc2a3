' Draws one month as a fixed grid of 42 day cells and wires the keyboard and menu commands that
' move between months and views. The constructor replaces the placeholder routed commands with
' gesture-carrying ones and binds each on the control, on both month buttons and on a menu item.
' AmadehSaziRoozha does the drawing: it builds one InfoRoozhayTaghvim per cell in iTaghvim, passes
' that list through the reminder and event routines, then copies each record into the named cell
' elements and sets the title. The colour properties are only read during that pass, and iTaghvim
' is emptied at both its start and its end.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class TaghvimMahaneh
    Inherits UserControl

    ''' <summary>
    ''' InitializeComponent has to run first, because the buttons and menu items used below are
    ''' created by it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Each command carries its keyboard gesture and is bound on the control and on both month
        ' buttons, as the year view does; the context menu items run the same commands.
        Dim IGC As New InputGestureCollection()
        IGC.Add(New KeyGesture(Key.Space, ModifierKeys.Control))
        ' This replaces the bare RoutedCommand from the field initializer, so the bindings and the
        ' menu item all share the one instance that carries the gesture.
        BoroBeEmrooz = New RoutedCommand("BoroBeEmrooz", GetType(MenuItem), IGC)
        Me.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        btnMahBady.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        btnMahGhably.CommandBindings.Add(New CommandBinding(BoroBeEmrooz, AddressOf ExecutedBoroBeEmrooz, AddressOf CanExecuteFarman))
        Me.mnuBoroBeEmrooz.Command = BoroBeEmrooz

        Dim IGC1 As New InputGestureCollection()
        ' Ctrl+PageUp is handled by ExecutedMahGhabl, and all five commands share
        ' CanExecuteFarman.
        IGC1.Add(New KeyGesture(Key.PageUp, ModifierKeys.Control))
        MahGhabl = New RoutedCommand("MahGhabl", GetType(MenuItem), IGC1)
        Me.CommandBindings.Add(New CommandBinding(MahGhabl, AddressOf ExecutedMahGhabl, AddressOf CanExecuteFarman))
        btnMahBady.CommandBindings.Add(New CommandBinding(MahGhabl, AddressOf ExecutedMahGhabl, AddressOf CanExecuteFarman))
        btnMahGhably.CommandBindings.Add(New CommandBinding(MahGhabl, AddressOf ExecutedMahGhabl, AddressOf CanExecuteFarman))
        Me.mnuMahGhabl.Command = MahGhabl

        Dim IGC2 As New InputGestureCollection()
        ' Ctrl+PageDown is handled by ExecutedMahBaad.
        IGC2.Add(New KeyGesture(Key.PageDown, ModifierKeys.Control))
        MahBaad = New RoutedCommand("MahBaad", GetType(MenuItem), IGC2)
        Me.CommandBindings.Add(New CommandBinding(MahBaad, AddressOf ExecutedMahBaad, AddressOf CanExecuteFarman))
        btnMahBady.CommandBindings.Add(New CommandBinding(MahBaad, AddressOf ExecutedMahBaad, AddressOf CanExecuteFarman))
        btnMahGhably.CommandBindings.Add(New CommandBinding(MahBaad, AddressOf ExecutedMahBaad, AddressOf CanExecuteFarman))
        Me.mnuMahBaad.Command = MahBaad

        ' Ctrl+Shift+Tab opens the daily view and Ctrl+Tab the yearly view.
        Dim IGC3 As New InputGestureCollection()
        IGC3.Add(New KeyGesture(Key.Tab, ModifierKeys.Control Or ModifierKeys.Shift))
        TaghvimRoozaneh = New RoutedCommand("TaghvimRoozaneh", GetType(MenuItem), IGC3)
        Me.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteFarman))
        btnMahBady.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteFarman))
        btnMahGhably.CommandBindings.Add(New CommandBinding(TaghvimRoozaneh, AddressOf ExecutedTaghvimRoozaneh, AddressOf CanExecuteFarman))
        Me.mnuTaghvimRoozaneh.Command = TaghvimRoozaneh

        Dim IGC4 As New InputGestureCollection()
        ' This and the previous gesture both use Tab, but a KeyGesture matches only its exact
        ' modifiers, so Ctrl+Tab and Ctrl+Shift+Tab stay separate.
        IGC4.Add(New KeyGesture(Key.Tab, ModifierKeys.Control))
        TaghvimSalaneh = New RoutedCommand("TaghvimSalaneh", GetType(MenuItem), IGC4)
        Me.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        btnMahBady.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        btnMahGhably.CommandBindings.Add(New CommandBinding(TaghvimSalaneh, AddressOf ExecutedTaghvimSalaneh, AddressOf CanExecuteFarman))
        Me.mnuTaghvimSalaneh.Command = TaghvimSalaneh

        ' The gestures are matched only while keyboard focus is inside this control.
        Me.Focusable = True
    End Sub

    ''' <summary>
    ''' Each colour starts from My.Settings when the control is created, and the setters only store
    ''' the value, so a new colour shows only on the next AmadehSaziRoozha call.
    ''' </summary>
    Private _RangZaminehGheyrJary As Color = My.Settings.RangZaminehGheyrJary
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ زمینه روزهای غیر جاری")>
    Public Property RangZaminehGheyrJary() As Color
        Get
            Return Me._RangZaminehGheyrJary
        End Get
        Set(ByVal value As Color)
            Me._RangZaminehGheyrJary = value
        End Set
    End Property

    Private _RangZaminehJary As Color = My.Settings.RangZaminehTaghvim
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ زمینه روزهای ماه جاری")>
    Public Property RangZaminehJary() As Color
        Get
            Return Me._RangZaminehJary
        End Get
        Set(ByVal value As Color)
            Me._RangZaminehJary = value
        End Set
    End Property

    Private _RangZaminehEmrooz As Color = My.Settings.RangZaminehEmrooz
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ زمینه امروز")>
    Public Property RangZaminehEmrooz() As Color
        Get
            Return Me._RangZaminehEmrooz
        End Get
        Set(ByVal value As Color)
            Me._RangZaminehEmrooz = value
        End Set
    End Property

    Private _RangEmrooz As Color = My.Settings.RangNevshtehEmrooz
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ امروز")>
    Public Property RangEmrooz() As Color
        Get
            Return Me._RangEmrooz
        End Get
        Set(ByVal value As Color)
            Me._RangEmrooz = value
        End Set
    End Property

    Private _RangOnvanMahJary As Color = My.Settings.RangOnvanJary
    Public Property RangOnvanMahJary() As Color
        Get
            Return Me._RangOnvanMahJary
        End Get
        Set(ByVal value As Color)
            Me._RangOnvanMahJary = value
        End Set
    End Property

    ''' <summary>
    ''' When this is False, AyaTatylHast is skipped, and each record keeps the holiday flag it was
    ''' constructed with.
    ''' </summary>
    Private _NamayeshRoozHayTatyl As Boolean = True
    Public Property NamayeshRoozHayTatyl() As Boolean
        Get
            Return Me._NamayeshRoozHayTatyl
        End Get
        Set(ByVal value As Boolean)
            Me._NamayeshRoozHayTatyl = value
        End Set
    End Property

    Private _RangRoozTatyl As Color = My.Settings.RangTatyl
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ روز تعطیل")>
    Public Property RangRoozTatyl() As Color
        Get
            Return Me._RangRoozTatyl
        End Get
        Set(ByVal value As Color)
            Me._RangRoozTatyl = value
        End Set
    End Property

    Private _RangAddyRooz As Color = My.Settings.RangNevshtehTaghvim
    <ComponentModel.Category("Rangha"), ComponentModel.Description("رنگ عادی روز")>
    Public Property RangAddyRooz() As Color
        Get
            Return Me._RangAddyRooz
        End Get
        Set(ByVal value As Color)
            Me._RangAddyRooz = value
        End Set
    End Property

    ''' <summary>
    ''' These hold the year and month last drawn by AmadehSaziRoozha, and are 0 until the first
    ''' call.
    ''' </summary>
    Private SalEntekhaby As Integer = 0
    Private MahEntekhaby As Integer = 0

    ''' <summary>
    ''' This holds the 42 cell records only while AmadehSaziRoozha runs, because it is cleared at
    ''' that method's start and end.
    ''' </summary>
    Private iTaghvim As Collection(Of InfoRoozhayTaghvim) = New Collection(Of InfoRoozhayTaghvim)
    Private TaghvimRoozaneh As RoutedCommand = New RoutedCommand, TaghvimSalaneh As RoutedCommand = New RoutedCommand, BoroBeEmrooz As RoutedCommand = New RoutedCommand, MahGhabl As RoutedCommand = New RoutedCommand, MahBaad As RoutedCommand = New RoutedCommand

#Region "Public Sub"
    ''' <summary>
    ''' Any argument left at -1 falls back to the current year, month or day from TaghvimShamsi.
    ''' </summary>
    Public Sub AmadehSaziRoozha(Optional s As Integer = -1, Optional m As Integer = -1, Optional r As Integer = -1)
        ' The popup is closed so it does not stay open over a month it no longer belongs to.
        If Me.Wiki.IsOpen = True Then Me.Wiki.IsOpen = False
        If s = -1 Then s = TaghvimShamsi.SalJary
        If m = -1 Then m = TaghvimShamsi.MahJary
        If r = -1 Then r = TaghvimShamsi.RoozJary
        Me.SalEntekhaby = s
        Me.MahEntekhaby = m
        Dim iCounter As Integer = 0, iIndex As Integer = -1, iRoozAvalMah As Integer, iRoozAvalMahBad As Integer
        ' Buttons from the previous drawing are counted, and the index of the first one is kept;
        ' RemoveRange then removes that many children from that index, which clears exactly the
        ' buttons only while they sit next to each other in Children.
        For Each el In Me.grdRoozha.Children
            If TypeOf el Is Button Then
                If iIndex = -1 Then iIndex = Me.grdRoozha.Children.IndexOf(el)
                iCounter += 1
            End If
        Next
        If iIndex <> -1 Then Me.grdRoozha.Children.RemoveRange(iIndex, iCounter)
        Me.iTaghvim.Clear()
        ' These are cell indexes: the cell of the month's first day, and the cell of the next
        ' month's first day.
        iRoozAvalMah = SubVaFunctionEshterakyBaynTaghvimHa.MohasebehSelolRoozShoroMah(s, m)
        iRoozAvalMahBad = SubVaFunctionEshterakyBaynTaghvimHa.MohasebehSelolRoozShoroMahBad(s, m, iRoozAvalMah)
        Dim iRoozAvalMahGhabl As Byte, TarikhJari As DateTime, TarikhRooz As DateTime
        ' The return value is the day number shown in cell 0, and TarikhJari is then used as the
        ' date of cell 0 for every offset below.
        iRoozAvalMahGhabl = SubVaFunctionEshterakyBaynTaghvimHa.MohasebhRoozShoroMahGhably(s, m, iRoozAvalMah, TarikhJari)
        Dim iRoozJary As Byte = 1, iRoozGheyrJary As Byte = 1
        ' Say the month starts at cell 3 and the next month at cell 33. Cells 0 to 2 get kind 3,
        ' numbered upward from the previous month's day; cells 3 to 32 get kind 1, numbered 1 to
        ' 30; cells 33 to 41 get kind 2, numbered 1 to 9.
        For i As Integer = 0 To 41
            TarikhRooz = TarikhJari.AddDays(i)
            If i >= iRoozAvalMah AndAlso i < iRoozAvalMahBad Then
                Me.iTaghvim.Add(New InfoRoozhayTaghvim(iRoozJary, CByte(TarikhRooz.Day), 1, 0, TarikhRooz, False, False))
                iRoozJary += 1
            ElseIf i >= iRoozAvalMahBad Then
                Me.iTaghvim.Add(New InfoRoozhayTaghvim(iRoozGheyrJary, CByte(TarikhRooz.Day), 2, 0, TarikhRooz, False, True))
                iRoozGheyrJary += 1
            Else
                Me.iTaghvim.Add(New InfoRoozhayTaghvim(iRoozAvalMahGhabl, CByte(TarikhRooz.Day), 3, 0, TarikhRooz, False, True))
                iRoozAvalMahGhabl += 1
            End If
            If Me.NamayeshRoozHayTatyl = True Then
                ' Indexing by i is valid because each pass of the loop adds exactly one record.
                Me.iTaghvim(i).Tatyl = SubVaFuncEshteraky.AyaTatylHast(TarikhRooz)
            End If
        Next
        iRoozAvalMah = 0
        iRoozAvalMahBad = 0
        iRoozAvalMahGhabl = 0
        iRoozJary = 0
        iRoozGheyrJary = 0
        TarikhRooz = Nothing
        ' Both routines run while iTaghvim is full and TarikhJari is still set, and they must come
        ' before the cell loop, which reads TedadBishtar.
        MohasebehYadavariHayMah(s, m, TarikhJari)
        MohasebehRokhdadhayMah(s, m)
        TarikhJari = Nothing
        Dim objGhamary As Ghamary = New Ghamary
        Dim RangeHijri As String = Nothing, RangeMiladi As String = Nothing
        For i As Integer = 0 To 41
            ' Every element from rooz0 to rooz41, and its rShamsi, rMiladi, rHijri, Bishtar and
            ' rect siblings, must exist, because the CType result is used without a check.
            CType(Me.FindName("rooz" & i.ToString), Grid).Tag = Me.iTaghvim(i).TarikhRooz
            CType(Me.FindName("rShamsi" & i.ToString), TextBlock).Text = Me.iTaghvim(i).roozShamsi
            If Me.iTaghvim(i).Tatyl = True Then
                CType(Me.FindName("rooz" & i.ToString), Grid).Background = New SolidColorBrush(Me.RangRoozTatyl)
            Else
                CType(Me.FindName("rooz" & i.ToString), Grid).Background = New SolidColorBrush(Colors.Transparent)
            End If
            CType(Me.FindName("rMiladi" & i.ToString), TextBlock).Text = Me.iTaghvim(i).roozMiladi
            CType(Me.FindName("rHijri" & i.ToString), TextBlock).Text = objGhamary.GetDayOfMonth(Me.iTaghvim(i).TarikhRooz)
            ' The cell has room for two entries, so for example a TedadBishtar of 5 shows "3 مورد
            ' دیگر", and 2 or fewer clears the text.
            If Me.iTaghvim(i).TedadBishtar > 2 Then
                CType(Me.FindName("Bishtar" & i.ToString), TextBlock).Text = String.Format("{0} مورد دیگر", Me.iTaghvim(i).TedadBishtar - 2)
            Else
                CType(Me.FindName("Bishtar" & i.ToString), TextBlock).Text = ""
            End If
            CType(Me.FindName("rect" & i.ToString), Shapes.Rectangle).Tag = Me.iTaghvim(i).TarikhRooz
            ' The first test wins: a cell outside the month uses the outside colour even when it
            ' is today, then today's colour, then the normal month colour. IIf builds all three
            ' brushes either way.
            CType(Me.FindName("rect" & i.ToString), Shapes.Rectangle).Fill = IIf(Me.iTaghvim(i).GheyrJary = True, New SolidColorBrush(Me.RangZaminehGheyrJary), IIf(CDate(Me.iTaghvim(i).TarikhRooz) = Now.Date, New SolidColorBrush(Me.RangZaminehEmrooz), New SolidColorBrush(Me.RangZaminehJary)))
            ' The day number takes the today colour by date alone, whether or not the cell is
            ' inside the month.
            If CDate(Me.iTaghvim(i).TarikhRooz) = Now.Date Then
                CType(Me.FindName("rShamsi" & i.ToString), TextBlock).Foreground = New SolidColorBrush(Me.RangEmrooz)
            Else
                CType(Me.FindName("rShamsi" & i.ToString), TextBlock).Foreground = New SolidColorBrush(Me.RangAddyRooz)
            End If
            ' Only cells inside the month feed the two ranges, and each "month:year" pair is added
            ' once, joined by "-". Two Gregorian months in the same year give "m1:y-m2:y", and
            ' this text is formatted into the tooltip.
            If Me.iTaghvim(i).GheyrJary = False Then
                If RangeHijri = Nothing Then
                    RangeHijri = objGhamary.GetMonth(Me.iTaghvim(i).TarikhRooz) & ":" & objGhamary.GetYear(Me.iTaghvim(i).TarikhRooz)
                Else
                    If RangeHijri.Contains(objGhamary.GetMonth(Me.iTaghvim(i).TarikhRooz) & ":" & objGhamary.GetYear(Me.iTaghvim(i).TarikhRooz)) = False Then
                        RangeHijri &= "-" & objGhamary.GetMonth(Me.iTaghvim(i).TarikhRooz) & ":" & objGhamary.GetYear(Me.iTaghvim(i).TarikhRooz)
                    End If
                End If
                If RangeMiladi = Nothing Then
                    RangeMiladi = CDate(Me.iTaghvim(i).TarikhRooz).Month & ":" & CDate(Me.iTaghvim(i).TarikhRooz).Year
                Else
                    If RangeMiladi.Contains(CDate(Me.iTaghvim(i).TarikhRooz).Month & ":" & CDate(Me.iTaghvim(i).TarikhRooz).Year) = False Then
                        RangeMiladi &= "-" & CDate(Me.iTaghvim(i).TarikhRooz).Month & ":" & CDate(Me.iTaghvim(i).TarikhRooz).Year
                    End If
                End If
            End If
        Next
        ' NamMahHayShamsi is indexed from zero, so month m reads entry m-1.
        Me.tbMahVaSal.Text = String.Format("{0} ماه {1}", TaghvimShamsi.NamMahHayShamsi(Me.MahEntekhaby - 1), Me.SalEntekhaby)
        Me.tbMahVaSal.ToolTip = String.Format("{0} - {1}", SubVaFunctionEshterakyBaynTaghvimHa.NevshtanSalVaMahBalayTaghvim(RangeHijri, True),
                                                            SubVaFunctionEshterakyBaynTaghvimHa.NevshtanSalVaMahBalayTaghvim(RangeMiladi, False))
        RangeHijri = Nothing
        RangeMiladi = Nothing
        ' The title takes the highlight colour only when the month drawn is the current month of
        ' the current year.
        If Me.MahEntekhaby = TaghvimShamsi.MahJary AndAlso Me.SalEntekhaby = TaghvimShamsi.SalJary Then
            Me.tbMahVaSal.Foreground = New SolidColorBrush(Me.RangOnvanMahJary)
        Else
            Me.tbMahVaSal.Foreground = New SolidColorBrush(Me.RangAddyRooz)
        End If
        ' The records are not kept after drawing, so no other code can read them from iTaghvim
        ' after this method returns.
        Me.iTaghvim.Clear()
        objGhamary.Dispose()
        GC.Collect()
    End Sub
#End Region

End Class
