' A WPF user control that shows one of three grids: 42 day buttons for a month, 12 month buttons,
' or 12 year buttons. BoroBeSafhehy chooses which grid is visible and stores that choice in
' SafhehJary. Each grid is rebuilt from scratch every time. Its radio buttons lose their handlers,
' the grid is cleared, and new buttons are created with styles and handlers. The fields
' SalEntekhaby, MahEntekhaby and RoozEntekhaby carry the year, month and day from one rebuild to
' the next. Day cells are first staged in iTaghvim, then optionally marked from an XML file, and
' only then turned into buttons. Focusing a button checks it, and the Checked handlers update the
' fields and raise TarikhTaghirKard.
Imports System.Xml.Linq
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class MinCal
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Year, month and day that every page is built around and that every event reports. The build
    ''' methods, the Checked handlers and the paging methods write them, and BoroBeSafhehy reads
    ''' them back when it switches pages. The initial -1 and 0 are the same values AmadehSaziRoozHa
    ''' treats as "take the current date".
    ''' </summary>
    Public SalEntekhaby As Integer = -1
    Public MahEntekhaby As Byte = 0
    Public RoozEntekhaby As Byte = 0
    ''' <summary>
    ''' Backing value of NamanayeshPayamHa. When it is False, AmadehSaziRoozHa skips the XML pass,
    ''' so no day cell gets its Payam flag set.
    ''' </summary>
    Private AyaPayamha As Boolean = True
    ''' <summary>
    ''' Set only by BoroBeSafhehy. The navigation buttons, the header click and the vboxControl
    ''' wheel read it to decide which paging method to call. Until BoroBeSafhehy runs it holds the
    ''' enum default, RoozHa.
    ''' </summary>
    Public SafhehJary As SafheH
    ''' <summary>
    ''' Read once per cell while the day page is built, so a change takes effect only at the next
    ''' rebuild.
    ''' </summary>
    Private _NamayeshRoozHayTatyl As Boolean = True
    ''' <summary>
    ''' Staging list for the day page. AmadehSaziRoozHa fills it with exactly 42 entries, where
    ''' entry i is grid cell i and button "rooz" &amp; i. It is cleared at the start and at the end
    ''' of that method, so the XML-marking methods may use it only while a build is running.
    ''' </summary>
    Private iTaghvim As Collections.ObjectModel.Collection(Of InfoMinCalRoozha) = New Collections.ObjectModel.Collection(Of InfoMinCalRoozha)
    ''' <summary>
    ''' The numeric values matter only as the selector passed to BoroBeSafhehy and stored in
    ''' SafhehJary.
    ''' </summary>
    Public Enum SafheH As Byte
        RoozHa = 0
        MahHa = 1
        SalHa = 2
    End Enum

    ''' <summary>
    ''' Changing this value does not redraw the grid; the new setting is used the next time the day
    ''' page is built.
    ''' </summary>
    <System.ComponentModel.Category("Tanzimat"), System.ComponentModel.Description("نمایش پیام های کاربر")> _
    Public Property NamayeshPayamHa() As Boolean
        Set(ByVal value As Boolean)
            AyaPayamha = value
        End Set
        Get
            Return AyaPayamha
        End Get
    End Property

    ''' <summary>
    ''' Has no backing field; it reads and writes ContextMenuEmrooz.Visibility directly.
    ''' </summary>
    <System.ComponentModel.Category("Tanzimat"), System.ComponentModel.Description("نمایش پوپاپ منوی برو به امروز")> _
    Public Property NamayeshMenuEmrooz() As System.Windows.Visibility
        Set(ByVal value As System.Windows.Visibility)
            ContextMenuEmrooz.Visibility = value
        End Set
        Get
            Return ContextMenuEmrooz.Visibility
        End Get
    End Property
    ''' <summary>
    ''' Like NamanayeshPayamHa, this only changes what the next day-page build does: whether each
    ''' cell's Tatyl flag is computed or left at its constructor value.
    ''' </summary>
    <System.ComponentModel.Category("Tanzimat"), System.ComponentModel.Description("نمایش روز های تعطیل")> _
Public Property NamayeshRoozHayTatyl As Boolean
        Set(ByVal value As Boolean)
            _NamayeshRoozHayTatyl = value
        End Set
        Get
            Return _NamayeshRoozHayTatyl
        End Get
    End Property
    ''' <summary>
    ''' All three events pass the state fields as they are at the moment of raising, not values read
    ''' from the button that caused the event.
    ''' </summary>
    Public Event TarikhTaghirKard(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
    Public Event RoozClickShod(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
    Public Event RoozDBClickShod(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)

    ''' <summary>
    ''' Only loads the XAML and builds no grid. A caller must call BoroBeSafhehy or AmadehSaziRoozHa
    ''' before any buttons exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the 42-cell day grid (6 rows of 7) for year s and month m, then focuses the cell for
    ''' day r. Cells from mb up to but not including k belong to the month. Cells before mb show the
    ''' end of the previous month, and cells from k on show the start of the next month. Each cell's
    ''' date is the cell-0 date plus its index.
    ''' </summary>
    Public Sub AmadehSaziRoozHa(Optional ByVal s As Integer = -1, Optional ByVal m As Byte = 0, Optional ByVal r As Byte = 0)
        Dim mb, k As Integer
        Dim TarikhMiladiSelolAval, TarikhCell As Date
        Dim RoozMahBaady As Byte
        Dim CellKalGhably, CellKalBaady, Sotoon, SatrEsheni, RoozJary As Byte
        Dim rb As RadioButton

        ' A year of -1 or a month or day of 0 means "use the current date from TaghvimShamsi".
        ' This is also how the Space key and the default arguments reset the page.
        If s = -1 Then : s = TaghvimShamsi.SalJary : End If
        If m = 0 Then : m = TaghvimShamsi.MahJary : End If
        If r = 0 Then : r = TaghvimShamsi.RoozJary : End If
        Call TaghvimShamsi.BarresySehatTarikh(s, m, r)
        ' The fields must be set before MohasebehRokhdadhayMah runs, because its monthly and
        ' yearly cases read SalEntekhaby and MahEntekhaby rather than its own parameters.
        SalEntekhaby = s
        MahEntekhaby = m
        RoozEntekhaby = r
        ' Cleared so that the Add calls below give entry indexes 0 to 41, matching the cell
        ' indexes.
        iTaghvim.Clear()
        ' mb is the index of the month's first cell; k, computed from it, is the first cell index
        ' after the month.
        mb = SubVaFunctionEshterakyBaynTaghvimHa.MohasebehSelolRoozShoroMah(s, m)
        k = SubVaFunctionEshterakyBaynTaghvimHa.MohasebehSelolRoozShoroMahBad(s, m, mb)
        TarikhMiladiSelolAval = Nothing
        ' TarikhMiladiSelolAval is used as the date of cell 0; every cell's date is that date plus its
        ' index. CellKalGhably is the day number shown in cell 0.
        CellKalGhably = SubVaFunctionEshterakyBaynTaghvimHa.MohasebhRoozShoroMahGhably(s, m, mb, TarikhMiladiSelolAval)
        ' CellKalBaady numbers the month's own days from 1, and RoozMahBaady numbers the following
        ' month's days from 1.
        CellKalBaady = 1
        RoozMahBaady = 1
        TarikhCell = Nothing
        ' Example: a 30-day month starting at cell 3 gives mb = 3 and k = 33. Cells 0 to 2 show
        ' three consecutive days from CellKalGhably, cells 3 to 32 show 1 to 30, and cells 33 to
        ' 41 show 1 to 9.
        For i As Integer = 0 To 41

            TarikhCell = TarikhMiladiSelolAval.AddDays(i)

            ' Cells inside the month are created with False as the last constructor argument.
            ' Cells outside it, before or after, get True, and that is the value the style
            ' selection below reads as GheyrJary.
            If i >= mb AndAlso i < k Then
                iTaghvim.Add(New InfoMinCalRoozha(CellKalBaady, TarikhCell, False, False, False))
                CellKalBaady += 1S
            ElseIf i >= k Then
                iTaghvim.Add(New InfoMinCalRoozha(RoozMahBaady, TarikhCell, False, False, True))
                RoozMahBaady += 1S
            Else
                iTaghvim.Add(New InfoMinCalRoozha(CellKalGhably, TarikhCell, False, False, True))
                CellKalGhably += 1S
            End If
            ' When the option is off, Tatyl is not assigned, so every cell keeps whatever the
            ' constructor gave it.
            If NamayeshRoozHayTatyl Then
                iTaghvim(i).Tatyl = SubVaFuncEshteraky.AyaTatylHast(TarikhCell)
            End If
        Next
        ' Resets only locals. TarikhMiladiSelolAval is deliberately kept, because the XML pass
        ' below needs the cell-0 date.
        mb = Nothing : k = Nothing : CellKalGhably = Nothing : CellKalBaady = Nothing : RoozMahBaady = Nothing : TarikhCell = Nothing

        ' This pass must run after all 42 entries exist and before the buttons are made. It sets
        ' Payam on entries by cell index, and the button loop reads Payam to choose the content
        ' format.
        If AyaPayamha Then
            Call MohasebehRokhdadhayMah(s, m, TarikhMiladiSelolAval)
        End If
        TarikhMiladiSelolAval = Nothing
        ' The six handlers removed here must match the six added below.
        For Each ch As Object In grdRoozha.Children
            If TypeOf (ch) Is RadioButton Then
                RemoveHandler CType(ch, RadioButton).PreviewKeyDown, AddressOf rooz_PreviewKeyDown
                RemoveHandler CType(ch, RadioButton).GotFocus, AddressOf rooz_GotFocus
                RemoveHandler CType(ch, RadioButton).Checked, AddressOf rooz_Checked
                RemoveHandler CType(ch, RadioButton).Unchecked, AddressOf rooz_Unchecked
                RemoveHandler CType(ch, RadioButton).Click, AddressOf rooz_Click
                RemoveHandler CType(ch, RadioButton).PreviewMouseDoubleClick, AddressOf rooz_PreviewMouseDoubleClick
            End If
        Next

        ' The grid is cleared only after every handler has been detached, so the discarded buttons
        ' keep no references to this control.
        grdRoozha.Children.Clear()

        ' If no in-month cell matches r, focus falls back to cell 0.
        RoozJary = 0
        For idRooz As Integer = 0 To 41
            rb = New RadioButton
            rb.Tag = iTaghvim(idRooz).TarikhRooz
            rb.Content = iTaghvim(idRooz).Rooz.ToString
            ' ContentStringFormat carries the Payam flag over to the button: "U" for cells marked
            ' by the XML pass, "0" for the rest.
            If iTaghvim(idRooz).Payam Then
                rb.ContentStringFormat = "U"
            Else
                rb.ContentStringFormat = "0"
            End If
            ' In-month cells get one of four styles, chosen by whether the cell is today and
            ' whether it is Tatyl. Cells outside the month get one of two styles, chosen by Tatyl
            ' alone. rooz_Checked, rooz_Unchecked and rooz_GotFocus identify a cell's state by
            ' comparing its style against these same resource keys.
            Select Case iTaghvim(idRooz).GheyrJary
                Case False
                    If iTaghvim(idRooz).TarikhRooz = Now.Date Then
                        If iTaghvim(idRooz).Tatyl Then
                            rb.Style = FindResource("RadioButtonStyleEmroozOverTatylEffect")
                        Else
                            rb.Style = FindResource("RadioButtonStyleEmroozOverEffect")
                        End If
                    Else
                        If iTaghvim(idRooz).Tatyl Then
                            rb.Style = FindResource("RadioButtonStyleOverTatylEffect")
                        Else
                            rb.Style = FindResource("RadioButtonStyleOverEffect")
                        End If
                    End If
                    ' Only in-month cells can set the focus target. Leading or trailing cells can
                    ' show the same day number as r, but they belong to another month and are
                    ' skipped.
                    If iTaghvim(idRooz).Rooz.ToString = r Then : RoozJary = idRooz : End If
                Case True
                    If iTaghvim(idRooz).Tatyl Then
                        rb.Style = FindResource("RadioButtonGheyrJaryTatylEffect")
                    Else
                        rb.Style = FindResource("RadioButtonGheyrJaryEffect")
                    End If
            End Select
            ' Exactly the six handlers that the removal loop above detaches.
            AddHandler rb.PreviewKeyDown, AddressOf rooz_PreviewKeyDown
            AddHandler rb.GotFocus, AddressOf rooz_GotFocus
            AddHandler rb.Checked, AddressOf rooz_Checked
            AddHandler rb.Unchecked, AddressOf rooz_Unchecked
            AddHandler rb.Click, AddressOf rooz_Click
            AddHandler rb.PreviewMouseDoubleClick, AddressOf rooz_PreviewMouseDoubleClick
            ' The Byte locals are passed ByRef and come back holding this index's column and row.
            Call MohasebehColVaRowRoozha(idRooz, Sotoon, SatrEsheni)
            Grid.SetColumn(rb, Sotoon)
            Grid.SetRow(rb, SatrEsheni)
            ' Because the grid was cleared and buttons are added in index order, Children(i) is
            ' the button named "rooz" & i. rooz_PreviewKeyDown relies on both facts to find
            ' neighbouring cells.
            rb.Name = "rooz" & idRooz
            grdRoozha.Children.Add(rb)
        Next
        ' The header shows the month name, looked up with a zero-based index (hence m - 1),
        ' followed by the year.
        txtControl.Text = String.Format("{0}  ,  {1}", TaghvimShamsi.NamMahHayShamsi(m - 1), s)
        ' After the buttons exist, each cell's data lives only in the button's Tag (date), Content
        ' (day number) and Style.
        iTaghvim.Clear()
        s = Nothing
        m = Nothing
        r = Nothing
        ' Focusing the cell fires rooz_GotFocus. That checks the button, and rooz_Checked then
        ' stores its day and raises TarikhTaghirKard, so a rebuild normally ends with that event.
        CType(grdRoozha.Children(RoozJary), RadioButton).Focus()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Sets Payam on the iTaghvim entries whose dates have items in the XML file. KPaeayn is the
    ''' date of cell 0 and the window runs to the end of cell 41. Tekrar 0 and 1 items are placed by
    ''' their start date, and Tekrar 1 all-day items span up to their end date. Tekrar 2 repeats on
    ''' the start's weekday, Tekrar 3 on its day of the month, and Tekrar 4 on its month and day.
    ''' </summary>
    Private Sub MohasebehRokhdadhayMah(ByVal s As Integer, ByVal m As Integer, ByVal KPaeayn As Date)
        Dim KPalayeyn, rooz As Date
        Dim xmlYadavariha As XDocument
        Dim NamanYadavariha, YadavariTekrarBar4 As IEnumerable(Of XElement)
        Dim jCell As Integer
        Dim StringTekrar As String
        Dim Anasor As StringCollection
        With KPaeayn
            ' No Try surrounds the load, so a missing or unreadable file throws out of this method
            ' and out of AmadehSaziRoozHa.
            xmlYadavariha = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\Yadavariha\Yadavariha.xml")
            rooz = .AddDays(41)
            ' The window end is set to the last second of cell 41's date, so an item starting at
            ' any time on that day still passes the <= test below.
            KPalayeyn = New Date(rooz.Year, rooz.Month, rooz.Day, 23, 59, 59)
            ' Must run before the queries below run. It rewrites the start of all-day Tekrar 1
            ' items that began before the window, marks their cells, and removes those items from
            ' this XDocument.
            Call MohasebehYadavariTamamRoozHarRoozEdamehDar(xmlYadavariha, KPaeayn)
            ' This query is deferred and only runs when the loops below enumerate it. It selects
            ' items in the Yadavariha.xsd namespace whose start lies inside the window and whose
            ' Tekrar is 0 or 1. Tekrar is compared as a number here but as the string "0" in the
            ' second loop.
            NamanYadavariha = From keyword In xmlYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) _
                      Order By CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) Ascending _
                      Where CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) >= KPaeayn And CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) <= KPalayeyn And (CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 1 Or CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 0)
            ' Anasor holds the 42 cell dates as "#month/day/year#" strings, in cell order. IndexOf
            ' on the same format therefore returns a date's cell index, or -1 for a date outside
            ' the window.
            Anasor = New StringCollection
            For i As Byte = 0S To 41S
                rooz = .AddDays(i)
                Anasor.Add("#" & rooz.Month & "/" & rooz.Day & "/" & rooz.Year & "#")
            Next
            ' Every item in the two loops below has its start inside the window, so the IndexOf
            ' result is always a real cell there.
            jCell = -1
            ' The all-day subset of the Tekrar 1 items; only these span several cells.
            Dim YadavariTamamRoozHarRooz As IEnumerable(Of XElement) = From keyword In NamanYadavariha _
                        Where CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 1 And CType(keyword.Elements(XName.Get("TamamRooz", "http://tempuri.org/Yadavariha.xsd")).Value, Boolean)
            For Each element As XElement In YadavariTamamRoozHarRooz
                jCell = Anasor.IndexOf("#" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Month & "/" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Day & "/" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Year & "#")
                ' CellShoro is the number of days from the start cell to the item's end date.
                ' Example: a start in cell 10 and an end 3 days later marks cells 10 to 13. The
                ' cap of 41 and the exit at index 42 keep long items inside the grid; a start at
                ' cell 30 with a distant end marks cells 30 to 41.
                Dim CellShoro As Integer = DateDiff(DateInterval.Day, iTaghvim(jCell).TarikhRooz, CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date))
                If CellShoro > 41 Then : CellShoro = 41 : End If
                For jFor As Integer = 0 To CellShoro
                    If jCell + jFor = 42 Then : Exit For : End If
                    iTaghvim(jCell + jFor).Payam = True
                Next
            Next
            ' Remove takes these elements out of the in-memory XDocument; nothing is written back
            ' to the file. NamanYadavariha is deferred, so the next loop runs it again on the
            ' reduced document and does not see these items.
            YadavariTamamRoozHarRooz.Remove()
            YadavariTamamRoozHarRooz = Nothing
            ' Of what remains, only Tekrar "0" items mark a cell, and they mark just their start
            ' cell. Non-all-day Tekrar 1 items pass through without marking anything.
            For Each element As XElement In NamanYadavariha
                jCell = Anasor.IndexOf("#" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Month & "/" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Day & "/" & CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Year & "#")
                StringTekrar = CType(element.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, String)
                If StringTekrar = "0" Then
                    iTaghvim(jCell).Payam = True
                End If
            Next
            NamanYadavariha = Nothing
            ' Repeating items are kept if they have not ended before the window starts. There is
            ' no upper limit on their start here; each case below does its own range check.
            YadavariTekrarBar4 = From keyword In xmlYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) _
                                  Order By CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) Ascending _
                                  Where KPaeayn <= CType(keyword.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date) And (CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 2 Or CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 3 Or CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 4)

            For Each element As XElement In YadavariTekrarBar4

                ' The cases compare Tekrar as text, so a value such as "2.0" would pass the
                ' numeric filter above and match no case here.
                Select Case CType(element.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, String)
                    Case "2" 'هفته خاصی
                        ' ys is the item's start date; every date from it to TaPayan is tested for
                        ' a matching weekday.
                        Dim ys As Date = CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date)
                        ' Weekday with Saturday as the first day returns 1 to 7; only this value
                        ' is compared, so the choice of first day does not change which dates
                        ' match.
                        Dim RoozHaftehShoro As Byte = Weekday(CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date), FirstDayOfWeek.Saturday)
                        Dim TaPayan As Date
                        ' TaPayan is the earlier of the item's end and the window end, so the walk
                        ' never goes past cell 41.
                        If CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date) > KPalayeyn Then
                            TaPayan = KPalayeyn
                        Else
                            TaPayan = CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date)
                        End If

                        Try
                            ' Walks every day from ys to TaPayan inclusive. If the start lies
                            ' after the window end, the count is negative and Enumerable.Range
                            ' throws; the empty Catch then leaves the item with no marks.
                            For Each tarikh As Date In From t As Integer In Enumerable.Range(0, (TaPayan - ys).Days + 1) Select ys.AddDays(t)
                                If Weekday(tarikh, FirstDayOfWeek.Saturday) = RoozHaftehShoro Then
                                    jCell = Anasor.IndexOf("#" & tarikh.Month & "/" & tarikh.Day & "/" & tarikh.Year & "#")
                                    ' Matching weekdays before the window are not in Anasor
                                    ' (IndexOf gives -1) and are skipped.
                                    If jCell <> -1 Then : iTaghvim(jCell).Payam = True : End If
                                End If
                            Next

                        Catch ex As Exception

                        End Try
                    Case "3"
                        ' Takes the item's day of month in TaghvimShamsi's calendar and places it
                        ' in the month being shown. Example: an item starting on day 15 marks day
                        ' 15 of the current month if that date lies between its start and end.
                        Dim ruz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth(CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date))
                        Dim RoozMiladi As Date
                        Try
                            RoozMiladi = DateConvertor.ShamsiToMiladi(SalEntekhaby, MahEntekhaby, ruz)
                            ' Continue For inside the Try moves on to the next element of the
                            ' outer loop.
                            If RoozMiladi > CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Date Then : Continue For : End If
                            If RoozMiladi < CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Date Then : Continue For : End If
                            jCell = Anasor.IndexOf("#" & RoozMiladi.Month & "/" & RoozMiladi.Day & "/" & RoozMiladi.Year & "#")
                            If jCell <> -1 Then : iTaghvim(jCell).Payam = True : End If
                        Catch ex As Exception
                            Debug.WriteLine("تاریخ معتبر نیست در هر ماه")
                        End Try
                    Case "4"
                        ' Keeps the start's month and day but uses SalEntekhaby as the year, so
                        ' only the year being shown is tested.
                        Dim ruz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth(CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date))
                        Dim mah As Byte = TaghvimShamsi.Shamsi.GetMonth(CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date))
                        Dim RoozMiladi As Date
                        Try
                            RoozMiladi = DateConvertor.ShamsiToMiladi(SalEntekhaby, mah, ruz)
                            If RoozMiladi > CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Date Then : Continue For : End If
                            If RoozMiladi < CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date).Date Then : Continue For : End If
                            jCell = Anasor.IndexOf("#" & RoozMiladi.Month & "/" & RoozMiladi.Day & "/" & RoozMiladi.Year & "#")
                            If jCell <> -1 Then : iTaghvim(jCell).Payam = True : End If
                        Catch ex As Exception
                            Debug.WriteLine("تاریخ معتبر نیست در هر سالانه")
                        End Try
                End Select
            Next
        End With
        rooz = Nothing
        Anasor = Nothing
        KPalayeyn = Nothing
        NamanYadavariha = Nothing
        xmlYadavariha = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Handles all-day Tekrar 1 items that started before the window and are still running at its
    ''' start. Each one marks from cell 0 up to its end date and is then removed from the document,
    ''' so the caller's start-in-window query never handles it a second time.
    ''' </summary>
    Private Sub MohasebehYadavariTamamRoozHarRoozEdamehDar(ByRef xmlYadavariha As XDocument, ByVal KPaeayn As Date)
        Dim jCell As Byte
        Dim YadavariAsli As IEnumerable(Of XElement)
        ' Selects items with TarikhShoro <= KPaeayn <= TarikhPayan, Tekrar 1 and TamamRooz true.
        YadavariAsli = From keyword In xmlYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) _
                   Order By CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) Ascending _
                   Where KPaeayn >= CType(keyword.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) And KPaeayn <= CType(keyword.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date) And CType(keyword.Elements(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Double) = 1 And CType(keyword.Elements(XName.Get("TamamRooz", "http://tempuri.org/Yadavariha.xsd")).Value, Boolean)
        ' The new TarikhShoro value lives only in the XDocument loaded for this rebuild; the file
        ' is loaded again on every call. Because the query is deferred, the loop below
        ' re-evaluates it, and clamped items still pass since KPaeayn >= KPaeayn.
        For Each element As XElement In YadavariAsli
            If CType(element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, Date) < KPaeayn Then
                ' The Value setter on the element sequence writes the Date as text into the first
                ' matching child. Later CType(..., Date) reads parse it back.
                element.Elements(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value = KPaeayn
            End If
        Next
        If YadavariAsli IsNot Nothing Then
            ' jCell stays 0 because every selected item covers the window's start, so its run of
            ' cells always begins at cell 0.
            jCell = 0
            For Each element As XElement In YadavariAsli
                jCell = 0
                ' Example: an end date 5 days after cell 0's date gives CellShoro 5 and marks
                ' cells 0 to 5; an end beyond the grid is capped at 41.
                Dim CellShoro As Integer = DateDiff(DateInterval.Day, iTaghvim(jCell).TarikhRooz, CType(element.Elements(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, Date))
                If CellShoro > 41 Then : CellShoro = 41 : End If
                For iCell As Integer = 0 To CellShoro
                    If jCell + iCell = 42 Then : Exit For : End If
                    iTaghvim(jCell + iCell).Payam = True
                Next
            Next
        End If
        ' Remove runs the deferred query once more; clamped items still match, so exactly the
        ' items handled above are removed.
        YadavariAsli.Remove()
        YadavariAsli = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Maps a cell index to row index \ 7 and column index Mod 7. Example: 23 gives row 3, column
    ''' 2. An index above 41 matches no case and leaves col and row as the caller passed them.
    ''' </summary>
    Private Sub MohasebehColVaRowRoozha(ByVal idCellool As Byte, ByRef col As Byte, ByRef row As Byte)
        Select Case idCellool
            Case 0 To 6
                row = 0
                col = idCellool
            Case 7 To 13
                row = 1
                col = idCellool - 7S
            Case 14 To 20
                row = 2
                col = idCellool - 14S
            Case 21 To 27
                row = 3
                col = idCellool - 21S
            Case 28 To 34
                row = 4
                col = idCellool - 28S
            Case 35 To 41
                row = 5
                col = idCellool - 35S
        End Select
    End Sub

    Private Sub rooz_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' RoozEntekhaby comes from the button's text, which is the day number set when the grid
        ' was built.
        Dim rb As RadioButton = sender
        RoozEntekhaby = rb.Content
        ' Each block maps one unselected style to its selected counterpart by comparing style
        ' references. FindResource throws on a missing key, and the empty Catch means a missing
        ' key only disables that one mapping. The order of blocks does not matter, because no
        ' block assigns a key that a later block tests.
        Try
            If rb.Style Is FindResource("RadioButtonStyleOver") Then
                rb.Style = FindResource("RadioButtonStyleSelected")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverEffect") Then
                rb.Style = FindResource("RadioButtonStyleSelected")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverTatyl") Then
                rb.Style = FindResource("RadioButtonStyleSelectedTatyl")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverTatylEffect") Then
                rb.Style = FindResource("RadioButtonStyleSelectedTatyl")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleEmroozOver") Then
                rb.Style = FindResource("RadioButtonStyleEmroozSelected")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleEmroozOverEffect") Then
                rb.Style = FindResource("RadioButtonStyleEmroozSelected")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleEmroozOverTatyl") Then
                rb.Style = FindResource("RadioButtonStyleSelectedTatyl")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleEmroozOverTatylEffect") Then
                rb.Style = FindResource("RadioButtonStyleSelectedTatyl")
            End If
        Catch ex As Exception
        End Try
        ' Raised on every check, including the check that ends each rebuild, and including cells
        ' of the previous or next month before rooz_GotFocus pages away.
        Call TaghvimShamsi.BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        RaiseEvent TarikhTaghirKard(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    Private Sub rooz_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Reverses the styles set by rooz_Checked, but to the plain Over keys rather than the
        ' Effect keys used at build time. A cell dated today that carries the plain Selected style
        ' is left unchanged.
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelected") Then
                If rb.Tag = Now.Date Then
                Else
                    rb.Style = FindResource("RadioButtonStyleOver")
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleEmroozSelected") Then
                rb.Style = FindResource("RadioButtonStyleEmroozOver")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelectedTatyl") Then
                If rb.Tag = Now.Date Then
                    rb.Style = FindResource("RadioButtonStyleEmroozOverTatyl")
                Else
                    rb.Style = FindResource("RadioButtonStyleOverTatyl")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rooz_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Setting IsChecked first runs rooz_Checked, so the cell's day is stored and the event
        ' raised before any page change below.
        rb.IsChecked = True
        ' Only cells outside the month carry these two styles. A date before day 1 of the month
        ' being shown goes to the previous month, any other goes to the next, and the cell's day
        ' number becomes the day focused there. Example: a leading cell showing 30 calls
        ' BoroBeMahGhably(30).
        Try
            If rb.Style Is FindResource("RadioButtonGheyrJaryTatylEffect") Then
                If CDate(rb.Tag) < DateConvertor.ShamsiToMiladi(SalEntekhaby, MahEntekhaby, 1S) Then
                    Call BoroBeMahGhably(rb.Content)
                Else
                    Call BoroBeMahBaady(rb.Content)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonGheyrJaryEffect") Then
                If CDate(rb.Tag) < DateConvertor.ShamsiToMiladi(SalEntekhaby, MahEntekhaby, 1S) Then
                    Call BoroBeMahGhably(rb.Content)
                Else
                    Call BoroBeMahBaady(rb.Content)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rooz_PreviewKeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs)
        Dim rb As RadioButton = sender
        ' The name is "rooz" followed by the index, so the text from position 5 is the cell index,
        ' which is also the button's position in grdRoozha.Children.
        Dim IDPlane As Byte = Mid(rb.Name, 5S)
        ' Every handled key sets e.Handled so the RadioButton's own arrow-key behaviour does not
        ' move focus as well. Right moves to the lower index and Left to the higher one.
        Select Case e.Key
            Case Key.Right
                ' The first cell has no cell before it: the previous month opens at the day before.
                If IDPlane = 0 Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -1, rb.Tag))))
                Else
                    CType(grdRoozha.Children(IDPlane - 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Left
                ' Likewise the last cell opens the next month at the day after.
                If IDPlane = 41 Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 1, rb.Tag))))
                Else
                    CType(grdRoozha.Children(IDPlane + 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            ' Cells 0 to 6 form the top row. Up from them opens the previous month at the day of
            ' the month falling seven days before the cell's date; other cells move one row up, to
            ' index - 7.
            Case Key.Up
                If rb.Name = "rooz0" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz1" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz2" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz3" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz4" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz5" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                ElseIf rb.Name = "rooz6" Then
                    e.Handled = True : Call BoroBeMahGhably(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, -7, rb.Tag))))
                Else
                    CType(grdRoozha.Children(IDPlane - 7S), RadioButton).Focus()
                    e.Handled = True
                End If
            ' Cells 35 to 41 form the bottom row. Down from them opens the next month at the day
            ' of the month falling seven days after the cell's date; other cells move to index +
            ' 7.
            Case Key.Down
                If rb.Name = "rooz35" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz36" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz37" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz38" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz39" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz40" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                ElseIf rb.Name = "rooz41" Then
                    e.Handled = True : Call BoroBeMahBaady(TaghvimShamsi.Shamsi.GetDayOfMonth(DateConvertor.MiladiToShamsi(DateAdd(DateInterval.Day, 7, rb.Tag))))
                Else
                    CType(grdRoozha.Children(IDPlane + 7S), RadioButton).Focus()
                    e.Handled = True
                End If
            ' PageUp and PageDown change month and focus day 1 of the new month.
            Case Key.PageUp
                e.Handled = True : Call BoroBeMahGhably(1S)
            Case Key.PageDown
                e.Handled = True : Call BoroBeMahBaady(1S)
            Case Key.Space
                ' Calling with no arguments rebuilds the page at the current date.
                e.Handled = True : Call AmadehSaziRoozHa()
        End Select
    End Sub

    Private Sub rooz_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Reports the state fields rather than reading the clicked button; they hold the clicked
        ' day only if its Checked handler has already run.
        RaiseEvent RoozClickShod(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    Private Sub rooz_PreviewMouseDoubleClick(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        RaiseEvent RoozDBClickShod(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    ''' <summary>
    ''' Steps back one month and rebuilds, focusing day r. Month 1 wraps to month 12 of the year
    ''' before. At the lower year limit nothing is rebuilt, and btnBaady, whose click calls this
    ''' method, is disabled.
    ''' </summary>
    Private Sub BoroBeMahGhably(Optional ByVal r As Byte = 1)
        If SalEntekhaby = TaghvimShamsi.KaranPaeinSalShamsi And MahEntekhaby = 1 Then
            btnBaady.IsEnabled = False
            Return
        Else
            If SalEntekhaby < TaghvimShamsi.KaranPaeinSalShamsi Then
                btnBaady.IsEnabled = False
                Return
            Else
                btnGhably.IsEnabled = True
                btnBaady.IsEnabled = True
                ' Example: month 1 of year Y becomes month 12 of year Y - 1; month 5 becomes month
                ' 4 of the same year.
                If MahEntekhaby = 1 Then
                    MahEntekhaby = 12
                    SalEntekhaby -= 1
                Else
                    MahEntekhaby -= 1S
                End If
                Call AmadehSaziRoozHa(SalEntekhaby, MahEntekhaby, r)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of BoroBeMahGhably: one month forward with month 12 wrapping to month 1 of the
    ''' next year. At the upper limit it disables btnGhably, whose click calls this method.
    ''' </summary>
    Private Sub BoroBeMahBaady(Optional ByVal r As Byte = 1)
        If SalEntekhaby = TaghvimShamsi.KaranBalaSalShamsi And MahEntekhaby = 12 Then
            btnGhably.IsEnabled = False
            Return
        Else
            If SalEntekhaby > TaghvimShamsi.KaranBalaSalShamsi Then
                btnGhably.IsEnabled = False
                Return
            Else
                btnGhably.IsEnabled = True
                btnBaady.IsEnabled = True
                If MahEntekhaby = 12 Then
                    MahEntekhaby = 1
                    SalEntekhaby += 1
                Else
                    MahEntekhaby += 1S
                End If
                Call AmadehSaziRoozHa(SalEntekhaby, MahEntekhaby, r)
            End If
        End If
    End Sub

    Private Sub grdRoozhaVaHaftteh_MouseWheel(ByVal sender As Object, ByVal e As Input.MouseWheelEventArgs) Handles grdRoozhaVaHaftteh.MouseWheel
        ' A negative delta (wheel toward the user) moves forward and a positive one moves back;
        ' deltas of 0 and 1 do nothing.
        If e.Delta < 1 Then
            Call BoroBeMahBaady()
        ElseIf e.Delta > 1 Then
            Call BoroBeMahGhably()
        End If
    End Sub

#Region "Mahha"
    ''' <summary>
    ''' There are 12 month buttons; index i sits at row i \ 4, column i Mod 4, and Tag is the month
    ''' number 1 to 12. Focusing month m below checks it and raises TarikhTaghirKard.
    ''' </summary>
    Private Sub AmadehSaziMahHa(Optional ByVal m As Byte = 0)
        Dim rb As RadioButton
        Dim idCellool As Byte = 0
        ' With no argument, the month comes from the current date, as the Space key uses it.
        If m = 0 Then : m = TaghvimShamsi.MahJary : End If
        ' Set before the buttons exist because the loop focuses the button whose month equals m,
        ' and its Checked handler then reads Tag again.
        MahEntekhaby = m
        For Each ch As Object In grdMahHa.Children
            If TypeOf (ch) Is RadioButton Then
                RemoveHandler CType(ch, RadioButton).PreviewKeyDown, AddressOf mah_PreviewKeyDown
                RemoveHandler CType(ch, RadioButton).GotFocus, AddressOf mah_GotFocus
                RemoveHandler CType(ch, RadioButton).Checked, AddressOf mah_Checked
                RemoveHandler CType(ch, RadioButton).Unchecked, AddressOf mah_Unchecked
                RemoveHandler CType(ch, RadioButton).Click, AddressOf mah_Click
            End If
        Next
        grdMahHa.Children.Clear()
        Dim idMah As Byte
        ' The Select only writes out row idMah \ 4 and column idMah Mod 4 for each of the 12
        ' indexes.
        For idMah = 0 To 11S
            rb = New RadioButton
            rb.Style = FindResource("RadioButtonStyleOverMahVaSalEffect")
            Select Case idMah
                Case 0
                    Grid.SetRow(rb, 0)
                    Grid.SetColumn(rb, 0)
                Case 1
                    Grid.SetRow(rb, 0)
                    Grid.SetColumn(rb, 1)
                Case 2
                    Grid.SetRow(rb, 0)
                    Grid.SetColumn(rb, 2)
                Case 3
                    Grid.SetRow(rb, 0)
                    Grid.SetColumn(rb, 3)
                Case 4
                    Grid.SetRow(rb, 1)
                    Grid.SetColumn(rb, 0)
                Case 5
                    Grid.SetRow(rb, 1)
                    Grid.SetColumn(rb, 1)
                Case 6
                    Grid.SetRow(rb, 1)
                    Grid.SetColumn(rb, 2)
                Case 7
                    Grid.SetRow(rb, 1)
                    Grid.SetColumn(rb, 3)
                Case 8
                    Grid.SetRow(rb, 2)
                    Grid.SetColumn(rb, 0)
                Case 9
                    Grid.SetRow(rb, 2)
                    Grid.SetColumn(rb, 1)
                Case 10
                    Grid.SetRow(rb, 2)
                    Grid.SetColumn(rb, 2)
                Case 11
                    Grid.SetRow(rb, 2)
                    Grid.SetColumn(rb, 3)
            End Select
            rb.Content = TaghvimShamsi.NamMahHayShamsi(idMah)
            AddHandler rb.PreviewKeyDown, AddressOf mah_PreviewKeyDown
            AddHandler rb.GotFocus, AddressOf mah_GotFocus
            AddHandler rb.Checked, AddressOf mah_Checked
            AddHandler rb.Unchecked, AddressOf mah_Unchecked
            AddHandler rb.Click, AddressOf mah_Click
            ' "mah" & index lets mah_PreviewKeyDown recover the index from position 4 of the name;
            ' children are added in the same order.
            rb.Name = "mah" & idCellool
            ' Tag holds the month number 1 to 12 that mah_Checked copies into MahEntekhaby.
            rb.Tag = idMah + 1
            grdMahHa.Children.Add(rb)
            ' Focusing triggers mah_GotFocus, then mah_Checked, which raises TarikhTaghirKard for
            ' the focused month.
            If idMah + 1S = m Then : rb.Focus() : End If
            idCellool += 1S
        Next
        ' On the month page the header shows only the year.
        txtControl.Text = SalEntekhaby
        rb = Nothing
        idCellool = Nothing
        GC.Collect()
    End Sub

    Private Sub mah_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Only the month changes; RoozEntekhaby keeps its old value, and the event reports that
        ' day with the new month.
        MahEntekhaby = rb.Tag
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverMahVaSal") Then
                rb.Style = FindResource("RadioButtonStyleSelectedMahVaSal")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverMahVaSalEffect") Then
                rb.Style = FindResource("RadioButtonStyleSelectedMahVaSal")
            End If
        Catch ex As Exception
        End Try
        ' Runs before the event, so listeners receive the fields after this call.
        Call TaghvimShamsi.BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        RaiseEvent TarikhTaghirKard(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    Private Sub mah_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Returns a selected month or year style to the plain Over key, not to the Effect key used
        ' at build time.
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelectedMahVaSal") Then
                rb.Style = FindResource("RadioButtonStyleOverMahVaSal")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelectedMahVaSalEffect") Then
                rb.Style = FindResource("RadioButtonStyleOverMahVaSal")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mah_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Checking on focus is what makes arrow-key movement also select the month.
        rb.IsChecked = True
        Try
            If rb.Style Is FindResource("RadioButtonGheyrJaryMahVaSalEffect") Then
                If Mid(rb.Content, 4) = "9" Then
                ElseIf Mid(rb.Content, 4) = "0" Then
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mah_PreviewKeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs)
        Dim rb As RadioButton = sender
        ' Text from position 4 of "mahN" is the index, which matches the child position in
        ' grdMahHa.
        Dim IDPlane As Byte = Mid(rb.Name, 4S)
        Select Case e.Key
            ' The four columns step by 1 horizontally and the rows by 4 vertically. Leaving the
            ' grid at an edge changes the year and picks a month. Example: Up from mah1 opens the
            ' previous year at month 10 (bottom row, same column); Down from mah9 opens the next
            ' year at month 2.
            Case Key.Right
                If IDPlane = 0 Then
                    e.Handled = True : Call BorobeMahHaQabl(12S)
                Else
                    CType(grdMahHa.Children(IDPlane - 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Left
                If IDPlane = 11 Then
                    e.Handled = True : Call BoroBeMahHaBaad(1S)
                Else
                    CType(grdMahHa.Children(IDPlane + 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Up
                If rb.Name = "mah0" Then
                    e.Handled = True : Call BorobeMahHaQabl(9S)
                ElseIf rb.Name = "mah1" Then
                    e.Handled = True : Call BorobeMahHaQabl(10S)
                ElseIf rb.Name = "mah2" Then
                    e.Handled = True : Call BorobeMahHaQabl(11S)
                ElseIf rb.Name = "mah3" Then
                    e.Handled = True : Call BorobeMahHaQabl(12S)
                Else
                    e.Handled = True
                    CType(grdMahHa.Children(IDPlane - 4S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Down
                If rb.Name = "mah8" Then
                    e.Handled = True : Call BoroBeMahHaBaad(1S)
                ElseIf rb.Name = "mah9" Then
                    e.Handled = True : Call BoroBeMahHaBaad(2S)
                ElseIf rb.Name = "mah10" Then
                    e.Handled = True : Call BoroBeMahHaBaad(3S)
                ElseIf rb.Name = "mah11" Then
                    e.Handled = True : Call BoroBeMahHaBaad(4S)
                Else
                    e.Handled = True
                    CType(grdMahHa.Children(IDPlane + 4S), RadioButton).Focus()
                    e.Handled = True
                End If
            ' Prior and Next (PageUp and PageDown) keep the month and move the year by one.
            Case Key.Prior
                e.Handled = True : Call BorobeMahHaQabl(MahEntekhaby)
            Case Key.Next
                e.Handled = True : Call BoroBeMahHaBaad(MahEntekhaby)
            Case Key.Space
                e.Handled = True : Call AmadehSaziMahHa()
            ' Enter, like a click, opens the day page for the current fields.
            Case Key.Enter
                e.Handled = True : Call BoroBeSafhehy(SafheH.RoozHa)
            ' End and Home are not marked handled, so the RadioButton's own handling still sees
            ' them.
            Case Key.End
            Case Key.Home
        End Select
    End Sub

    Private Sub mah_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Switching to the day page rebuilds it from the fields, so the day grid shows the month
        ' just checked.
        Call BoroBeSafhehy(SafheH.RoozHa)
    End Sub

    ''' <summary>
    ''' Moves to the next year and rebuilds the month page with month m focused. At the upper year
    ''' limit it only disables btnGhably, whose click calls this method on the month page.
    ''' </summary>
    Private Sub BoroBeMahHaBaad(ByVal m As Byte)
        If SalEntekhaby = TaghvimShamsi.KaranBalaSalShamsi Then
            btnGhably.IsEnabled = False
            Return
        Else
            If SalEntekhaby > TaghvimShamsi.KaranBalaSalShamsi Then
                btnGhably.IsEnabled = False
                Return
            Else
                btnGhably.IsEnabled = True
                btnBaady.IsEnabled = True
                SalEntekhaby += 1
                Call AmadehSaziMahHa(m)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of BoroBeMahHaBaad: one year back, stopping at the lower limit and disabling
    ''' btnBaady.
    ''' </summary>
    Private Sub BorobeMahHaQabl(ByVal m As Byte)
        If SalEntekhaby = TaghvimShamsi.KaranPaeinSalShamsi Then
            btnBaady.IsEnabled = False
            Return
        Else
            If SalEntekhaby < TaghvimShamsi.KaranPaeinSalShamsi Then
                btnBaady.IsEnabled = False
                Return
            Else
                btnGhably.IsEnabled = True
                btnBaady.IsEnabled = True
                SalEntekhaby -= 1
                Call AmadehSaziMahHa(m)
            End If
        End If
    End Sub

    Private Sub grdMahHa_MouseWheel(ByVal sender As Object, ByVal e As Input.MouseWheelEventArgs) Handles grdMahHa.MouseWheel
        ' Scrolling keeps the focused month and moves one year per notch, in the same direction as
        ' on the day page.
        If e.Delta < 1 Then
            Call BoroBeMahHaBaad(MahEntekhaby)
        ElseIf e.Delta > 1 Then
            Call BorobeMahHaQabl(MahEntekhaby)
        End If
    End Sub
#End Region

#Region "Sal Ha"
    ''' <summary>
    ''' Builds 12 year buttons: the 10 years of s's decade plus one year before and one after.
    ''' Example: a year ending in 3 gives VAhedHa 4, so DahgAhn is the year ending in 9 just before
    ''' the decade, and the page runs through the year ending in 0 just after it. Button index n
    ''' sits at row n \ 4, column 3 - n Mod 4, so each row fills from column 3 down to 0.
    ''' </summary>
    Private Sub AmadehSaziSalHa(Optional ByVal s As Integer = -1)
        Dim idSal As Integer
        Dim SalHa As Integer
        Dim rb As RadioButton
        If s = -1 Then : s = TaghvimShamsi.SalJary : End If
        SalEntekhaby = s
        Dim VAhedHa, DahgAhn As Integer
        ' Mid from position 4 takes the year's fourth digit onward, so the arithmetic assumes
        ' four-digit years.
        VAhedHa = CInt(Mid(SalEntekhaby.ToString, 4S)) + 1
        DahgAhn = SalEntekhaby - VAhedHa
        For Each ch As Object In grdSalHa.Children
            If TypeOf (ch) Is RadioButton Then
                RemoveHandler CType(ch, RadioButton).PreviewKeyDown, AddressOf sal_PreviewKeyDown
                RemoveHandler CType(ch, RadioButton).GotFocus, AddressOf sal_GotFocus
                RemoveHandler CType(ch, RadioButton).Checked, AddressOf sal_Checked
                RemoveHandler CType(ch, RadioButton).Unchecked, AddressOf sal_Unchecked
                RemoveHandler CType(ch, RadioButton).Click, AddressOf sal_Click
            End If
        Next

        grdSalHa.Children.Clear()
        idSal = 0
        For SalHa = DahgAhn To DahgAhn + 11S
            rb = New RadioButton

            ' The two extra years use the out-of-range style. sal_GotFocus uses that style to page
            ' to the neighbouring decade.
            If SalHa = DahgAhn Then
                Grid.SetRow(rb, 0)
                Grid.SetColumn(rb, 3)
                rb.Style = FindResource("RadioButtonGheyrJaryMahVaSalEffect")
            ElseIf SalHa = DahgAhn + 11S Then
                Grid.SetRow(rb, 2)
                Grid.SetColumn(rb, 0)
                rb.Style = FindResource("RadioButtonGheyrJaryMahVaSalEffect")
            Else
                rb.Style = FindResource("RadioButtonStyleOverMahVaSalEffect")
                ' Placement by last digit: digits 0 to 2 fill row 0, digits 3 to 6 fill row 1 and
                ' digits 7 to 9 fill row 2, each row from right to left.
                Select Case Mid(SalHa.ToString, 4S)
                    Case "0"
                        Grid.SetRow(rb, 0)
                        Grid.SetColumn(rb, 2)
                    Case "1"
                        Grid.SetRow(rb, 0)
                        Grid.SetColumn(rb, 1)
                    Case "2"
                        Grid.SetRow(rb, 0)
                        Grid.SetColumn(rb, 0)
                    Case "3"
                        Grid.SetRow(rb, 1)
                        Grid.SetColumn(rb, 3)
                    Case "4"
                        Grid.SetRow(rb, 1)
                        Grid.SetColumn(rb, 2)
                    Case "5"
                        Grid.SetRow(rb, 1)
                        Grid.SetColumn(rb, 1)
                    Case "6"
                        Grid.SetRow(rb, 1)
                        Grid.SetColumn(rb, 0)
                    Case "7"
                        Grid.SetRow(rb, 2)
                        Grid.SetColumn(rb, 3)
                    Case "8"
                        Grid.SetRow(rb, 2)
                        Grid.SetColumn(rb, 2)
                    Case "9"
                        Grid.SetRow(rb, 2)
                        Grid.SetColumn(rb, 1)
                End Select
            End If
            rb.Content = SalHa.ToString
            ' Years outside the allowed range are collapsed but still added, so indexes 0 to 11
            ' and the names sal0 to sal11 always line up with Children.
            If SalHa < TaghvimShamsi.KaranPaeinSalShamsi Or SalHa > TaghvimShamsi.KaranBalaSalShamsi Then
                rb.Visibility = Windows.Visibility.Collapsed
            End If
            rb.FlowDirection = FlowDirection.RightToLeft
            AddHandler rb.PreviewKeyDown, AddressOf sal_PreviewKeyDown
            AddHandler rb.GotFocus, AddressOf sal_GotFocus
            AddHandler rb.Checked, AddressOf sal_Checked
            AddHandler rb.Unchecked, AddressOf sal_Unchecked
            AddHandler rb.Click, AddressOf sal_Click
            rb.Name = "sal" & idSal
            grdSalHa.Children.Add(rb)
            ' Focusing the requested year runs sal_GotFocus and sal_Checked, which stores that
            ' year.
            If SalHa = s Then
                rb.Focus()
            End If
            idSal += 1S
        Next
        ' Children(1) and Children(10) are the first and last year of the decade itself, leaving
        ' out the two extra years.
        txtControl.Text = CType(grdSalHa.Children(1), RadioButton).Content & " - " & CType(grdSalHa.Children(10), RadioButton).Content
        VAhedHa = 0
        DahgAhn = 0
        rb = Nothing
        idSal = Nothing
        GC.Collect()
    End Sub

    Private Sub sal_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' The year comes from the button text.
        SalEntekhaby = rb.Content
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverMahVaSal") Then
                rb.Style = FindResource("RadioButtonStyleSelectedMahVaSal")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleOverMahVaSalEffect") Then
                rb.Style = FindResource("RadioButtonStyleSelectedMahVaSal")
            End If
        Catch ex As Exception
        End Try
        ' The month and day are left unchanged; only the year comes from this button.
        Call TaghvimShamsi.BarresySehatTarikh(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
        RaiseEvent TarikhTaghirKard(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
    End Sub

    Private Sub sal_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelectedMahVaSal") Then
                rb.Style = FindResource("RadioButtonStyleOverMahVaSal")
            End If
        Catch ex As Exception
        End Try
        Try
            If rb.Style Is FindResource("RadioButtonStyleSelectedMahVaSalEffect") Then
                rb.Style = FindResource("RadioButtonStyleOverMahVaSal")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub sal_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim rb As RadioButton = sender
        ' Checking first stores the year. An extra year then rebuilds the page around itself: one
        ' ending in 9 opens the decade before and one ending in 0 the decade after, with that year
        ' focused.
        rb.IsChecked = True
        Try
            If rb.Style Is FindResource("RadioButtonGheyrJaryMahVaSalEffect") Then
                If Mid(rb.Content, 4S) = "9" Then
                    BoroBeSalhaQabl(rb.Content)
                ElseIf Mid(rb.Content, 4S) = "0" Then
                    BoroBeSalhaBaad(rb.Content)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub sal_PreviewKeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs)
        Dim rb As RadioButton = sender
        ' Text from position 4 of "salN" is the index, matching the child position in grdSalHa.
        Dim IDPlane As Byte = Mid(rb.Name, 4S)
        Select Case e.Key
            ' Each page holds consecutive years in index order, so edge moves use year arithmetic:
            ' ±1 across a row end, ±4 for a row (one row is four columns), ±10 for PageUp and
            ' PageDown. The target year becomes the focus of the newly built page.
            Case Key.Right
                ' The first and last cells step to the year beyond them on the page before or after.
                If IDPlane = 0 Then
                    e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 1)
                Else
                    CType(grdSalHa.Children(IDPlane - 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Left
                If IDPlane = 11 Then
                    e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 1)
                Else
                    CType(grdSalHa.Children(IDPlane + 1S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Up
                If rb.Name = "sal0" Then
                    e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 4)
                ElseIf rb.Name = "sal1" Then
                    e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 4)
                ElseIf rb.Name = "sal2" Then
                    e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 4)
                ElseIf rb.Name = "sal3" Then
                    e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 4)
                Else
                    CType(grdSalHa.Children(IDPlane - 4S), RadioButton).Focus()
                    e.Handled = True
                End If
            Case Key.Down
                If rb.Name = "sal8" Then
                    e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 4)
                ElseIf rb.Name = "sal9" Then
                    e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 4)
                ElseIf rb.Name = "sal10" Then
                    e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 4)
                ElseIf rb.Name = "sal11" Then
                    e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 4)
                Else
                    CType(grdSalHa.Children(IDPlane + 4S), RadioButton).Focus()
                    e.Handled = True
                End If

            Case Key.PageUp
                e.Handled = True : Call BoroBeSalhaQabl(rb.Content - 10)
            Case Key.PageDown
                e.Handled = True : Call BoroBeSalhaBaad(rb.Content + 10)
            Case Key.Space
                e.Handled = True : Call AmadehSaziSalHa()
            ' Enter, like a click, moves to the month page for the year just checked.
            Case Key.Enter
                e.Handled = True : Call BoroBeSafhehy(SafheH.MahHa)
            Case Key.End
            Case Key.Home
        End Select
    End Sub

    Private Sub sal_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Call BoroBeSafhehy(SafheH.MahHa)
    End Sub

    ''' <summary>
    ''' A year beyond the upper limit is ignored rather than clamped, so a move near the top simply
    ''' does nothing. The lower limit is not tested here.
    ''' </summary>
    Private Sub BoroBeSalhaBaad(ByVal s As Integer)
        If s > TaghvimShamsi.KaranBalaSalShamsi Then
            Return
        Else
            Call AmadehSaziSalHa(s)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of BoroBeSalhaBaad for the lower limit.
    ''' </summary>
    Private Sub BoroBeSalhaQabl(ByVal s As Integer)
        If s < TaghvimShamsi.KaranPaeinSalShamsi Then
            Return
        Else
            Call AmadehSaziSalHa(s)
        End If
    End Sub

    Private Sub grdSalHa_MouseWheel(ByVal sender As Object, ByVal e As Input.MouseWheelEventArgs) Handles grdSalHa.MouseWheel
        If e.Delta < 1 Then
            ' Children(1) is the first year of the decade, so adding 10 focuses the first year of
            ' the next decade.
            Call BoroBeSalhaBaad(CType(grdSalHa.Children(1), RadioButton).Content + 10)
        ElseIf e.Delta > 1 Then
            Call BoroBeSalhaQabl(CType(grdSalHa.Children(1), RadioButton).Content - 10)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Hides all three grids, shows the requested one and rebuilds it from the state fields, then
    ''' records the page. The rebuild raises TarikhTaghirKard through its focus step.
    ''' </summary>
    Public Sub BoroBeSafhehy(ByVal s As SafheH)
        grdMahHa.Visibility = Windows.Visibility.Collapsed
        grdSalHa.Visibility = Windows.Visibility.Collapsed
        grdRoozhaVaHaftteh.Visibility = Windows.Visibility.Collapsed
        Select Case s
            Case SafheH.RoozHa
                grdRoozhaVaHaftteh.Visibility = Windows.Visibility.Visible
                Call AmadehSaziRoozHa(SalEntekhaby, MahEntekhaby, RoozEntekhaby)
                grdRoozhaVaHaftteh.Focus()
                SafhehJary = SafheH.RoozHa
            Case SafheH.MahHa
                grdMahHa.Visibility = Windows.Visibility.Visible
                Call AmadehSaziMahHa(MahEntekhaby)
                SafhehJary = SafheH.MahHa
            Case SafheH.SalHa
                grdSalHa.Visibility = Windows.Visibility.Visible
                Call AmadehSaziSalHa(SalEntekhaby)
                SafhehJary = SafheH.SalHa
        End Select
    End Sub

    Private Sub btnGhably_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnGhably.Click
        ' btnGhably always moves forward (next month, next year or next decade), matching the
        ' method that disables it at the upper limit.
        Select Case SafhehJary
            Case SafheH.RoozHa
                Call BoroBeMahBaady()
            Case SafheH.MahHa
                Call BoroBeMahHaBaad(MahEntekhaby)
            Case SafheH.SalHa
                Call BoroBeSalhaBaad(CType(grdSalHa.Children(1), RadioButton).Content + 10)
        End Select
    End Sub

    Private Sub btnBaady_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnBaady.Click
        ' btnBaady always moves backward, matching the method that disables it at the lower limit.
        Select Case SafhehJary
            Case SafheH.RoozHa
                Call BoroBeMahGhably()
            Case SafheH.MahHa
                Call BorobeMahHaQabl(MahEntekhaby)
            Case SafheH.SalHa
                Call BoroBeSalhaQabl(CType(grdSalHa.Children(1), RadioButton).Content - 10)
        End Select
    End Sub

    Private Sub txtControl_MouseEnter(ByVal sender As Object, ByVal e As Input.MouseEventArgs) Handles txtControl.MouseEnter
        ' Hover colour for the clickable header; MouseLeave restores black.
        txtControl.Foreground = New SolidColorBrush(Color.FromRgb(0, 102, 221))
    End Sub

    Private Sub txtControl_MouseLeave(ByVal sender As Object, ByVal e As Input.MouseEventArgs) Handles txtControl.MouseLeave
        txtControl.Foreground = New SolidColorBrush(Colors.Black)
    End Sub

    Private Sub txtControl_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs) Handles txtControl.PreviewMouseLeftButtonDown
        ' A header click goes up one level: days to months, months to years. On the year page it
        ' does nothing.
        Select Case SafhehJary
            Case SafheH.RoozHa
                Call BoroBeSafhehy(SafheH.MahHa)
            Case SafheH.MahHa
                Call BoroBeSafhehy(SafheH.SalHa)
        End Select
    End Sub

    Private Sub txtControl_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs) Handles txtControl.PreviewMouseLeftButtonUp
        ' Marks the button-up as handled so nothing else responds to the release that follows a
        ' header click.
        e.Handled = True
    End Sub

    Private Sub vboxControl_MouseWheel(ByVal sender As Object, ByVal e As Input.MouseWheelEventArgs) Handles vboxControl.MouseWheel
        ' The same per-page wheel behaviour as the handlers on the individual grids, applied to
        ' vboxControl.
        Select Case SafhehJary
            Case SafheH.RoozHa
                If e.Delta < 1 Then
                    Call BoroBeMahBaady()
                ElseIf e.Delta > 1 Then
                    Call BoroBeMahGhably()
                End If
            Case SafheH.MahHa
                If e.Delta < 1 Then
                    Call BoroBeMahHaBaad(MahEntekhaby)
                ElseIf e.Delta > 1 Then
                    Call BorobeMahHaQabl(MahEntekhaby)
                End If
            Case SafheH.SalHa
                If e.Delta < 1 Then
                    Call BoroBeSalhaBaad(CType(grdSalHa.Children(1), RadioButton).Content + 10)
                ElseIf e.Delta > 1 Then
                    Call BoroBeSalhaQabl(CType(grdSalHa.Children(1), RadioButton).Content - 10)
                End If
        End Select
    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Resets all three fields to the current date before the rebuild, so the day page opens on
        ' today.
        SalEntekhaby = TaghvimShamsi.SalJary
        MahEntekhaby = TaghvimShamsi.MahJary
        RoozEntekhaby = TaghvimShamsi.RoozJary
        Call BoroBeSafhehy(SafheH.RoozHa)
    End Sub

    Private Sub Viewbox_MouseLeftButtonUp(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        ' Marks the button-up as handled so handlers further along the route do not see it.
        e.Handled = True
    End Sub

    Private Sub MinCal_PreviewKeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs) Handles Me.PreviewKeyDown
        ' F1 opens a help topic through SubVaFuncEshteraky.AvardanHelp and is marked handled so no
        ' child control receives it.
        If e.Key = Key.F1 Then
            SubVaFuncEshteraky.AvardanHelp("Topic_TaghvimKoochak.htm")
            e.Handled = True
        End If
    End Sub

End Class
