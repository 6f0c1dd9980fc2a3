' Builds prayer-time tables (morning azan, sunrise, noon azan, sunset, maghrib azan) for a city
' chosen from an XML list. The table covers a whole Persian year, the current Persian month, or
' today. Three popup lists pick the mode, the city and the year, and the show button parses the
' city's "longitude:latitude" tag. It then calls one of three calculators. Each calculator asks
' clsOvghatSharee for the day's times, optionally adds a summer hour, and writes an intermediate
' OwghatSharee XML tree. XLinqToFlowDoc turns that tree into a XAML FlowDocument for fdrOwghat,
' using the shared index counter to alternate row shading.
Imports SunCalendar.TaghvimShamsi
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.IO
Imports System.Windows.Markup
Imports System.Xml

Partial Public Class Owghat

    ''' <summary>
    ''' Fills the three pickers and restores saved choices. Setting each SelectedIndex raises its
    ''' SelectionChanged handler, which copies the choice into the matching toggle button's Tag and
    ''' Content, so the buttons are ready before any calculation runs.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        For SalTemp As Integer = KaranPaeinSalShamsi To KaranBalaSalShamsi
            ' Years are added as Integers in ascending order, so a year's list position is its
            ' offset from KaranPaeinSalShamsi.
            lstSalHa.Items.Add(SalTemp)

            ' Preselects SalJary only if it falls inside the range. Otherwise the list starts with
            ' no selection and the year button shows its prompt.
            If SalTemp = TaghvimShamsi.SalJary Then
                lstSalHa.SelectedIndex = lstSalHa.Items.Count - 1
            End If
        Next


        ' Anchors each popup under the toggle button that opens it.
        popupRoozMahSal.PlacementTarget = tbtnRoozMahSal
        popupShahrEntekhaby.PlacementTarget = tbtnShahrEntekhaby
        popupSal.PlacementTarget = tbtnSalEntekhaby

        ' Selecting the first mode entry runs lstRoozMahSal_SelectionChanged, which sets
        ' tbtnRoozMahSal.Tag and enables or disables the year button.
        lstRoozMahSal.SelectedIndex = 0

        ' The cities must be loaded before the saved city name can be matched below.
        AvardanShahrHa()

        ' Finds the list items whose text equals the city saved in settings. The management entry
        ' added last by AvardanShahrHa is included in the search too.
        Dim q = From x In lstShahrEntekhaby.Items _
                Where x.content = My.Settings.ShahrEntekhaby _
                Select x
        ' If nothing matches, le stays a fresh item that is not in the list, so IndexOf returns
        ' -1. The selection is then cleared and the city button shows its prompt.
        Dim le As New ListBoxItem
        If q.Count > 0 Then
            le = q.FirstOrDefault
        End If
        lstShahrEntekhaby.SelectedIndex = lstShahrEntekhaby.Items.IndexOf(le)
        q = Nothing
        le = Nothing

        ' Restores the saved choice of shifting summer-half times by one hour.
        chOwghatTabestani.IsChecked = My.Settings.OwghatTabestany
    End Sub

    ''' <summary>
    ''' با استفاده از این رویه ، فایل ای اکس ام ال طول و عرض جغرافیایی استانهای کشور ایجاد می گردد
    ''' </summary>
    Private Sub SakhtFileXML()
        ' Appends one Item per name to the existing ToolVaArzShahrha.xml, pairing each name with
        ' the longitude and latitude at the same array position. The three arrays must stay in the
        ' same order. Nothing already in the file is removed, so each run adds a full set of Items
        ' again.
        Dim MahalHa() As String = Split("هیچ کدام,اراک,اردبیل,ارومیه,اصفهان,اهواز,ایلام,ابرکوه,ابهر,احمدی,الیگودرز,امیرآباد,انارک,اندیمشک,اردکان - سپیدان,اردکان,ایرانشهر,آبادان,آباده,آمل,آقاجری,آسیابک,آستانه,آذرشهر,آذران,بجنورد,بندرعباس,بندرخمیر,بوشهر,بیرجند,بابل,بابلسر,بافق,باختران,بالاده - فارس,بالاده - مازندران,بندرانزلی,بندر چارک,بندردیلم,بندرامام,بندرلنگه,بندرماهشهر,بندرترکمن,باقرآباد,بستک,بهبهان,بهشهر,بیجار,بینالود,برازجان,بروجرد,بستان آباد,پارسیان,تبریز,تهران,تفرش,تفت,تاج آباد,تالش,تیران,تنکابن,تربت جام,جگین,جهرم,جاجرم,جمیل آباد,جراحی,جاسک,جیحون آباد,جلفا-آذربایجان شرقی,جلفا-اصفهان,چابهار,چناران,حاجی آباد,حیدر آباد,خلخال,خارک,خاش,خاتون آباد,خمین,خرم آباد - لرستان,خرم آباد -  خراسان,خرمشهر,خسرو آباد - خوزستان,خور,خوی,خورموج,دماوند,دامغان,داراب,دهلران,دلیجان,دزفول,دیوان دره,رشت,رفسنجان,رام هرمز,رامسر,ری,رضوان,زاهدان,زنجان,زابل,زاهدان- فارس,زرند-کرمان,ساری,سمنان,سنندج,سبزوار,سقز,سراب,سربیشه,سلطان آباد - خراسان,شهرکرد,شیراز,عباس آباد,علی آباد - یزد,فسا,فیروزآباد,فیروزکوه,قزوین,قم,قائم آباد,قائم شهر,قشم,قوچان,کرمان,کرمانشاه,کهنوج,کلاته,گرگان,گلپایگان,گنبد,گنبد کاووس,لار - آذربایجان شرقی,لار - فارس,لطف آباد,کازرون,کامیاران,کرج,کرند,کرخه,کاشان,مشهد,محلات,ماهان,ماکو,ملایر,منجیل,مرند,مرِیوان,مرودشت,مسجد سلیمان,مهران,مهریز,میاندره,میاندوآب,میانه,محمدآباد,ندوشان,نهاوند,نائین,نجف آباد,نهاوند,نهبندان,نکا,نیریز,نیشابور,نیک شهر,نوشهر,ورزنه,همدان,هندی جان,هرمز,هویزه,یاسوج,یزد,شاهرود,گناباد,شهر من", ",")
        ' Latitudes in degrees, matched by index to MahalHa.
        Dim ArzeJoghrafiayieMahalHa() As Object = {0, 34.09, 38.25, 37.55, 32.68, 31.32, 33.64, 31.1, 36.09, 27.56, 33.25, 33.2, 33.25, 32.27, 30.2, 32.19, 27.15, 30.22, 31.08, 36.23, 30.42, 35.19, 37.17, 37.45, 37.25, 37.47, 27.19, 26.57, 28.97, 32.86, 36.4, 36.45, 31.4, 34.0, 29.17, 36.12, 37.3, 26.45, 30.05, 30.3, 26.35, 30.35, 37.0, 33.02, 27.15, 30.3, 36.45, 35.52, 36.3, 29.22, 33.55, 37.5, 27.12, 38.08, 35.7, 34.45, 31.45, 30.2, 37.58, 32.45, 36.45, 35.16, 27.17, 28.3, 36.58, 34.24, 30.49, 25.38, 34.58, 38.57, 32.58, 25.2, 36.39, 28.19, 30.33, 37.37, 29.15, 28.15, 30.01, 33.4, 33.46, 35.06, 30.29, 30.1, 32.55, 38.35, 28.4, 35.47, 36.1, 28.5, 32.41, 33.59, 32.2, 35.55, 37.28, 30.3, 31.15, 36.53, 35.35, 27.34, 29.5, 36.68, 31.0, 28.46, 30.46, 36.57, 35.58, 35.31, 36.15, 36.15, 37.55, 32.3, 34.13, 32.33, 29.62, 33.34, 31.41, 29.0, 28.52, 35.5, 36.28, 34.64, 31.44, 36.3, 26.55, 37.1, 30.29, 34.34, 27.55, 36.33, 36.84, 33.27, 34.15, 37.2, 38.3, 27.4, 37.32, 29.38, 34.47, 35.48, 34.16, 31.02, 34.05, 36.31, 33.55, 30.05, 39.15, 34.19, 36.46, 38.3, 35.3, 29.5, 31.55, 33.07, 31.35, 35.37, 36.97, 37.3, 37.52, 32.02, 34.1, 32.54, 32.4, 35.56, 31.35, 36.39, 29.15, 36.1, 26.15, 36.4, 32.25, 34.8, 30.14, 27.35, 31.27, 30.67, 31.89, 36.42, 34.21, 1000000}
        ' Longitudes in degrees, matched by index to MahalHa. For example, position 54 pairs the
        ' name تهران with longitude 51.41 and latitude 35.7.
        Dim ToolJoghrafiayieMahalHa() As Object = {0, 49.7, 48.3, 45.07, 51.64, 48.68, 46.42, 53.2, 49.13, 56.42, 49.45, 46.16, 53.4, 48.21, 52.05, 53.59, 60.4, 48.2, 52.4, 52.2, 49.5, 50.3, 49.59, 45.59, 47.16, 57.33, 56.29, 55.35, 50.84, 59.21, 52.5, 52.45, 55.25, 46.3, 51.56, 51.48, 49.3, 54.2, 50.1, 49.05, 54.58, 49.1, 54.1, 51.58, 54.25, 50.15, 53.35, 47.35, 58.3, 51.1, 48.5, 46.5, 53.04, 46.28, 51.41, 49.57, 54.14, 54.24, 48.58, 51.8, 51.12, 60.35, 57.13, 53.31, 56.27, 48.28, 48.48, 57.45, 48.59, 45.38, 51.37, 60.4, 59.06, 55.55, 55.38, 48.32, 50.28, 61.15, 55.25, 50.07, 48.34, 57.57, 48.15, 48.25, 58.18, 45.0, 51.3, 52.0, 54.17, 54.3, 47.16, 50.4, 48.3, 47.02, 49.59, 56.05, 49.35, 50.41, 51.25, 56.06, 60.86, 48.5, 61.32, 53.52, 56.34, 53.06, 53.39, 47.0, 57.4, 46.2, 47.4, 59.4, 59.58, 50.86, 52.52, 58.23, 53.49, 53.39, 52.35, 52.5, 50.0, 50.88, 60.02, 52.53, 56.1, 58.27, 57.06, 47.09, 57.4, 55.41, 54.44, 50.18, 58.45, 55.25, 47.52, 54.14, 59.2, 51.4, 46.56, 51.0, 46.15, 47.29, 51.3, 59.58, 50.3, 57.18, 44.31, 48.51, 49.3, 45.45, 46.25, 52.4, 49.18, 46.1, 54.28, 53.39, 46.1, 47.4, 59.05, 53.35, 48.22, 53.0, 51.15, 49.31, 60.05, 53.19, 54.19, 58.5, 60.1, 51.3, 52.4, 48.52, 49.43, 55.0, 48.04, 51.59, 54.35, 54.97, 58.4, 1000000}

        ' The XML file lives under the OwghatSharee folder beside the path returned by
        ' SubVaFuncEshteraky.FileManKojast. AvardanShahrHa reads the same file.
        Dim FileOwghatShareeXML As XDocument = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")

        ' Takes the root's namespace so new Item elements sit in it. AvardanShahrHa only finds
        ' Items in the tempuri ToolVaArzShahrha.xsd namespace, so the file's root must use that
        ' namespace.
        Dim xNS As XNamespace = FileOwghatShareeXML.Root.Name.NamespaceName

        Dim ElRoot As XElement = FileOwghatShareeXML.Root

        Dim IndexMohasebeh As Integer = 0
        For Each stemp In MahalHa
            Dim ItemTemp As New XElement(xNS + "Item")
            ' Attributes carry no namespace. NamShahr, Tool and Arz are the exact names
            ' AvardanShahrHa reads back.
            ItemTemp.Add(New XAttribute("NamShahr", stemp))
            ItemTemp.Add(New XAttribute("Tool", ToolJoghrafiayieMahalHa(IndexMohasebeh)))
            ItemTemp.Add(New XAttribute("Arz", ArzeJoghrafiayieMahalHa(IndexMohasebeh)))
            ' Moves to the next position in the coordinate arrays for the next name.
            IndexMohasebeh = IndexMohasebeh + 1

            ElRoot.Add(ItemTemp)
        Next

        ' Writes the file back over the one it was loaded from.
        FileOwghatShareeXML.Save(SubVaFuncEshteraky.FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")

        xNS = Nothing
        ElRoot = Nothing
        FileOwghatShareeXML = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds the city list from the XML file. Each item shows a city name and carries "Tool:Arz"
    ''' in its Tag. The constructor calls it, and so does the management dialog path after the
    ''' dialog returns True.
    ''' </summary>
    Private Sub AvardanShahrHa()
        ' Clears the selection before removing items, so SelectionChanged sees -1 and shows the
        ' prompt. Otherwise it could see a stale index that the handler treats as the management
        ' entry.
        lstShahrEntekhaby.SelectedIndex = -1
        lstShahrEntekhaby.Items.Clear()

        Dim FileOwghatShareeXML As XDocument = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")

        ' Only Item elements in this exact namespace are read. Cities are sorted by name as
        ' strings, so the order follows string comparison of the Persian names.
        Dim ShahrHa = From x In FileOwghatShareeXML.Descendants(XName.Get("Item", "http://tempuri.org/ToolVaArzShahrha.xsd")) _
                      Order By x.@NamShahr

        For Each sl As XElement In ShahrHa
            Dim lstit As New ListBoxItem
            lstit.Content = sl.@NamShahr
            ' Stores longitude first, then latitude. For example, Tool 51.41 and Arz 35.7 become
            ' "51.41:35.7", which btnNamayesh_Click splits on the colon.
            lstit.Tag = sl.@Tool & ":" & sl.@Arz

            lstShahrEntekhaby.Items.Add(lstit)
        Next

        ' The management entry must stay the last item. lstShahrEntekhaby_SelectionChanged opens
        ' the city management dialog when the last index is selected.
        Dim le As New ListBoxItem
        le.Content = "مدیریت شهرها ..."
        le.Tag = "new"
        lstShahrEntekhaby.Items.Add(le)

        FileOwghatShareeXML = Nothing
        ShahrHa = Nothing
        le = Nothing
    End Sub


    ''' <summary>
    ''' با استفاده از این رویه اوقات شرعی یک سال شمسی برای یک شهر خاص محاسبه می گردد
    ''' </summary>
    ''' <param name="s">سال شمسی</param>
    ''' <param name="lg">طول جغرافیایی</param>
    ''' <param name="lat">عرض جغرافیایی</param>
    ''' <param name="OwghatTabestany">اوقات شرعی با تغییر ساعت تابستانی و زمستانی تعدیل شود یا نه</param>
    ''' <param name="NamShahr">نام شهر از فایل اکس ام ال استخراج می گردد</param>
    Private Sub MohasebehOwghatSharee(ByVal s As Integer, ByVal lg As Double, ByVal lat As Double, ByVal OwghatTabestany As Boolean, ByVal NamShahr As String)
        ' Building the date through PersianCalendar gives the ordinary Date of 1 Farvardin of
        ' Persian year s.
        Dim dtSal As Date = New Date(s, 1, 1, (New PersianCalendar))

        ' One Date per day of the Persian year, 365 or 366 entries depending on
        ' Shamsi.GetDaysInYear.
        Dim RooztaSal As IEnumerable(Of Date) = (From i In Enumerable.Range(0, Shamsi.GetDaysInYear(s)) Select dtSal.AddDays(i))

        ' The Info element holds the table title and the summer flag. XLinqToFlowDoc reads both
        ' back by these attribute names.
        Dim ElItems As XElement = <OwghatSharee>
                                      <Info Onvan=<%= "اوقات شرعی شهر " & NamShahr & " سال " & s %> OwghatTabestany=<%= OwghatTabestany %>/>
                                  </OwghatSharee>

        Dim AzaanSobh As String = Nothing
        Dim Toloo As String = Nothing
        Dim Zohr As String = Nothing
        Dim Ghoroob As String = Nothing
        Dim AzaanMaghreb As String = Nothing
        Dim dtAzaanSobh As DateTime
        Dim dtToloo As DateTime
        Dim dtZohr As DateTime
        Dim dtGhoroob As DateTime
        Dim dtAzaanMaghreb As DateTime
        ' One calculator instance is reused for every day of the year.
        Dim clsOS As New clsOvghatSharee

        For Each rooz In RooztaSal

            ' Month and day are passed zero-based. For 15 Tir (month 4), it receives 3 and 14. The
            ' five times come back through the ByRef string arguments.
            clsOS.ProcessALL(Shamsi.GetMonth(rooz) - 1, Shamsi.GetDayOfMonth(rooz) - 1, lg, lat, AzaanSobh, Toloo, Zohr, Ghoroob, AzaanMaghreb)

            ' Each returned time string is converted to a DateTime by implicit conversion, so only
            ' its time-of-day part is used in the output.
            dtAzaanSobh = AzaanSobh
            dtToloo = Toloo
            dtZohr = Zohr
            dtGhoroob = Ghoroob
            dtAzaanMaghreb = AzaanMaghreb

            ' With summer time on, the first six Persian months get one hour added. 1 Farvardin
            ' and 31 Shahrivar take the hour back off, so their net shift is zero. For example, a
            ' 12:05 noon on 10 Tir prints 13:05, but on 31 Shahrivar it stays 12:05.
            If OwghatTabestany Then
                If Shamsi.GetMonth(rooz) <= 6 Then
                    dtAzaanSobh = dtAzaanSobh.AddHours(1)
                    dtToloo = dtToloo.AddHours(1)
                    dtZohr = dtZohr.AddHours(1)
                    dtGhoroob = dtGhoroob.AddHours(1)
                    dtAzaanMaghreb = dtAzaanMaghreb.AddHours(1)

                    If (Shamsi.GetMonth(rooz) = 6 AndAlso Shamsi.GetDayOfMonth(rooz) = 31) Or (Shamsi.GetMonth(rooz) = 1 AndAlso Shamsi.GetDayOfMonth(rooz) = 1) Then
                        dtAzaanSobh = dtAzaanSobh.AddHours(-1)
                        dtToloo = dtToloo.AddHours(-1)
                        dtZohr = dtZohr.AddHours(-1)
                        dtGhoroob = dtGhoroob.AddHours(-1)
                        dtAzaanMaghreb = dtAzaanMaghreb.AddHours(-1)

                    End If
                End If
            End If

            ' Weekday counting from Saturday returns 1 for Saturday through 7 for Friday.
            ' Subtracting 1 gives a zero-based index into NamRoozhayHafteh. The month name is
            ' looked up zero-based the same way.
            ElItems.Add(<Item Tarikh=<%= NamRoozhayHafteh(Weekday(rooz, FirstDayOfWeek.Saturday) - 1) & " " & Shamsi.GetDayOfMonth(rooz) & " " & NamMahHayShamsi(Shamsi.GetMonth(rooz) - 1) %>
                            Sobh=<%= dtAzaanSobh.ToString("HH:mm") %>
                            Toloo=<%= dtToloo.ToString("HH:mm") %>
                            Zohr=<%= dtZohr.ToString("HH:mm") %>
                            Ghoroob=<%= dtGhoroob.ToString("HH:mm") %>
                            Maghreb=<%= dtAzaanMaghreb.ToString("HH:mm") %>/>)

        Next
        ' Wraps the tree in a document so Descendants can feed every element, Info and Items
        ' alike, to XLinqToFlowDoc.
        Dim xdd As New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        xdd.Add(ElItems)

        ' Replaces whatever table fdrOwghat was showing.
        fdrOwghat.Document = XLinqToFlowDoc(From x In xdd.Descendants() Select x)
        xdd = Nothing
        ElItems = Nothing
        clsOS = Nothing
        dtSal = Nothing
        AzaanSobh = Nothing
        Toloo = Nothing
        Zohr = Nothing
        Ghoroob = Nothing
        AzaanMaghreb = Nothing
        dtAzaanSobh = Nothing
        dtToloo = Nothing
        dtZohr = Nothing
        dtGhoroob = Nothing
        dtAzaanMaghreb = Nothing
    End Sub

    ''' <summary>
    ''' Same pipeline as the yearly table, but for a single row built from today's date (Now.Date)
    ''' and its Persian month and day.
    ''' </summary>
    Private Sub MohasebehOwghaShareeEmrooz(ByVal lg As Double, ByVal lat As Double, ByVal OwghatTabestany As Boolean, ByVal NamShahr As String)
        Dim dtSal As Date = Now.Date

        Dim AzaanSobh As String = Nothing
        Dim Toloo As String = Nothing
        Dim Zohr As String = Nothing
        Dim Ghoroob As String = Nothing
        Dim AzaanMaghreb As String = Nothing
        Dim clsOS As New clsOvghatSharee
        ' Today's Persian month and day are passed zero-based, as in the yearly calculation.
        clsOS.ProcessALL(Shamsi.GetMonth(dtSal) - 1, Shamsi.GetDayOfMonth(dtSal) - 1, lg, lat, AzaanSobh, Toloo, Zohr, Ghoroob, AzaanMaghreb)

        Dim dtAzaanSobh As DateTime = AzaanSobh
        Dim dtToloo As DateTime = Toloo
        Dim dtZohr As DateTime = Zohr
        Dim dtGhoroob As DateTime = Ghoroob
        Dim dtAzaanMaghreb As DateTime = AzaanMaghreb


        ' Applies the same summer rule as the yearly table. Months 1 to 6 gain an hour, except 1
        ' Farvardin and 31 Shahrivar, which net to no change.
        If OwghatTabestany Then
            If Shamsi.GetMonth(dtSal) <= 6 Then
                dtAzaanSobh = dtAzaanSobh.AddHours(1)
                dtToloo = dtToloo.AddHours(1)
                dtZohr = dtZohr.AddHours(1)
                dtGhoroob = dtGhoroob.AddHours(1)
                dtAzaanMaghreb = dtAzaanMaghreb.AddHours(1)

                If (Shamsi.GetMonth(dtSal) = 6 AndAlso Shamsi.GetDayOfMonth(dtSal) = 31) Or (Shamsi.GetMonth(dtSal) = 1 AndAlso Shamsi.GetDayOfMonth(dtSal) = 1) Then
                    dtAzaanSobh = dtAzaanSobh.AddHours(-1)
                    dtToloo = dtToloo.AddHours(-1)
                    dtZohr = dtZohr.AddHours(-1)
                    dtGhoroob = dtGhoroob.AddHours(-1)
                    dtAzaanMaghreb = dtAzaanMaghreb.AddHours(-1)
                End If
            End If
        End If

        ' The title omits the year. The Info element is still needed because XLinqToFlowDoc reads
        ' the title and summer flag from it.
        Dim ElItems As XElement = <OwghatSharee>
                                      <Info Onvan=<%= "اوقات شرعی امروز" & " شهر " & NamShahr %> OwghatTabestany=<%= OwghatTabestany %>/>
                                  </OwghatSharee>

        ElItems.Add(<Item Tarikh=<%= NamRoozhayHafteh(Weekday(dtSal, FirstDayOfWeek.Saturday) - 1) & " " & Shamsi.GetDayOfMonth(dtSal) & " " & NamMahHayShamsi(Shamsi.GetMonth(dtSal) - 1) %>
                        Sobh=<%= dtAzaanSobh.ToString("HH:mm") %>
                        Toloo=<%= dtToloo.ToString("HH:mm") %>
                        Zohr=<%= dtZohr.ToString("HH:mm") %>
                        Ghoroob=<%= dtGhoroob.ToString("HH:mm") %>
                        Maghreb=<%= dtAzaanMaghreb.ToString("HH:mm") %>/>)

        Dim xdd As New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        xdd.Add(ElItems)

        fdrOwghat.Document = XLinqToFlowDoc(From x In xdd.Descendants() Select x)
        xdd = Nothing

        ElItems = Nothing
        clsOS = Nothing
        AzaanSobh = Nothing
        Toloo = Nothing
        Zohr = Nothing
        Ghoroob = Nothing
        AzaanMaghreb = Nothing
        dtAzaanSobh = Nothing
        dtToloo = Nothing
        dtZohr = Nothing
        dtGhoroob = Nothing
        dtAzaanMaghreb = Nothing

    End Sub

    ''' <summary>
    ''' Builds a table for every day of month MahJary of year SalJary. The year picker plays no part
    ''' in this mode.
    ''' </summary>
    Private Sub MohasebehOwghaShareeMahJari(ByVal lg As Double, ByVal lat As Double, ByVal OwghatTabestany As Boolean, ByVal NamShahr As String)
        ' Builds the Date of the first day of the current Persian month through PersianCalendar.
        Dim dtMahJari As New Date(SalJary, MahJary, 1, (New PersianCalendar))

        ' Enumerates 29, 30 or 31 days, as Shamsi.GetDaysInMonth reports for that month.
        Dim RoozhayiKeDarMahMojod As IEnumerable(Of Date) = (From i In Enumerable.Range(0, Shamsi.GetDaysInMonth(SalJary, MahJary)) Select dtMahJari.AddDays(i))

        Dim AzaanSobh As String = Nothing
        Dim Toloo As String = Nothing
        Dim Zohr As String = Nothing
        Dim Ghoroob As String = Nothing
        Dim AzaanMaghreb As String = Nothing
        Dim dtAzaanSobh As DateTime
        Dim dtToloo As DateTime
        Dim dtZohr As DateTime
        Dim dtGhoroob As DateTime
        Dim dtAzaanMaghreb As DateTime

        ' The title names the city, the current month's name (looked up zero-based) and the
        ' current year.
        Dim ElItems As XElement = <OwghatSharee>
                                      <Info Onvan=<%= "اوقات شرعی شهر " & NamShahr & " " & NamMahHayShamsi(MahJary - 1) & " " & SalJary %> OwghatTabestany=<%= OwghatTabestany %>/>
                                  </OwghatSharee>

        Dim clsOS As New clsOvghatSharee

        For Each rooz In RoozhayiKeDarMahMojod

            ' Same zero-based month and day arguments as in the other two calculators.
            clsOS.ProcessALL(Shamsi.GetMonth(rooz) - 1, Shamsi.GetDayOfMonth(rooz) - 1, lg, lat, AzaanSobh, Toloo, Zohr, Ghoroob, AzaanMaghreb)

            dtAzaanSobh = AzaanSobh
            dtToloo = Toloo
            dtZohr = Zohr
            dtGhoroob = Ghoroob
            dtAzaanMaghreb = AzaanMaghreb


            ' Same summer-hour rule as the yearly table, applied per day of the month.
            If OwghatTabestany Then
                If Shamsi.GetMonth(rooz) <= 6 Then
                    dtAzaanSobh = dtAzaanSobh.AddHours(1)
                    dtToloo = dtToloo.AddHours(1)
                    dtZohr = dtZohr.AddHours(1)
                    dtGhoroob = dtGhoroob.AddHours(1)
                    dtAzaanMaghreb = dtAzaanMaghreb.AddHours(1)

                    If (Shamsi.GetMonth(rooz) = 6 AndAlso Shamsi.GetDayOfMonth(rooz) = 31) Or (Shamsi.GetMonth(rooz) = 1 AndAlso Shamsi.GetDayOfMonth(rooz) = 1) Then
                        dtAzaanSobh = dtAzaanSobh.AddHours(-1)
                        dtToloo = dtToloo.AddHours(-1)
                        dtZohr = dtZohr.AddHours(-1)
                        dtGhoroob = dtGhoroob.AddHours(-1)
                        dtAzaanMaghreb = dtAzaanMaghreb.AddHours(-1)

                    End If
                End If
            End If

            ' Each Item row uses the attribute names that XLinqToFlowDoc reads for its six cells.
            ElItems.Add(<Item Tarikh=<%= NamRoozhayHafteh(Weekday(rooz, FirstDayOfWeek.Saturday) - 1) & " " & Shamsi.GetDayOfMonth(rooz) & " " & NamMahHayShamsi(Shamsi.GetMonth(rooz) - 1) %>
                            Sobh=<%= dtAzaanSobh.ToString("HH:mm") %>
                            Toloo=<%= dtToloo.ToString("HH:mm") %>
                            Zohr=<%= dtZohr.ToString("HH:mm") %>
                            Ghoroob=<%= dtGhoroob.ToString("HH:mm") %>
                            Maghreb=<%= dtAzaanMaghreb.ToString("HH:mm") %>/>)
        Next
        Dim xdd As New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        xdd.Add(ElItems)

        fdrOwghat.Document = XLinqToFlowDoc(From x In xdd.Descendants() Select x)
        xdd = Nothing
        ElItems = Nothing
        clsOS = Nothing
        dtMahJari = Nothing
        AzaanSobh = Nothing
        Toloo = Nothing
        Zohr = Nothing
        Ghoroob = Nothing
        AzaanMaghreb = Nothing
        dtAzaanSobh = Nothing
        dtToloo = Nothing
        dtZohr = Nothing
        dtGhoroob = Nothing
        dtAzaanMaghreb = Nothing
    End Sub

    ''' <summary>
    ''' با استفاده از این تابع یک سند فلویی از یک فایل اکس ام ال ساخته می شود
    ''' </summary>
    ''' <param name="q">اگر سند اکس ام ال ، تگ خاصی نداشته باشد همگی درآن در سند فلویی استفاده می شوند</param>
    Private Function XLinqToFlowDoc(ByVal q As IEnumerable(Of XElement)) As FlowDocument
        ' Builds the XAML for a right-to-left Persian table. It has a title row, a header row, one
        ' row per Item and a footer row saying whether summer time was applied. The title comes
        ' from the first Info element's Onvan attribute found among q's descendants.
        Dim elFlowDocument As XElement = <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml" FontSize="14" FlowDirection="RightToLeft" Language="fa-IR">
                                             <Table BorderThickness="1" BorderBrush="Gainsboro">
                                                 <Table.Columns>
                                                     <TableColumn Width="20*"/>
                                                     <TableColumn/>
                                                     <TableColumn/>
                                                     <TableColumn/>
                                                     <TableColumn/>
                                                     <TableColumn/>
                                                 </Table.Columns>
                                                 <TableRowGroup>
                                                     <TableRow Background="Crimson" Foreground="White">
                                                         <TableCell TextAlignment="Center" ColumnSpan="6">
                                                             <Paragraph Margin="4"><%= q...<Info>.@Onvan %></Paragraph>
                                                         </TableCell>
                                                     </TableRow>
                                                     <TableRow Background="Crimson" Foreground="White">
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">تاریخ</Paragraph>
                                                         </TableCell>
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">اذان صبح</Paragraph>
                                                         </TableCell>
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">طلوع خورشید</Paragraph>
                                                         </TableCell>
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">اذان ظهر</Paragraph>
                                                         </TableCell>
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">غروب خورشید</Paragraph>
                                                         </TableCell>
                                                         <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                                             <Paragraph Margin="4">اذان مغرب</Paragraph>
                                                         </TableCell>
                                                     </TableRow>
                                                     <!--Data rows-->
                                                     <%= From elm As XElement In q...<Item> Select
                                                         <TableRow xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" Background=<%= EntekhabRang() %>>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Tarikh %></Paragraph>
                                                             </TableCell>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Sobh %></Paragraph>
                                                             </TableCell>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Toloo %></Paragraph>
                                                             </TableCell>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Zohr %></Paragraph>
                                                             </TableCell>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Ghoroob %></Paragraph>
                                                             </TableCell>
                                                             <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                                                 <Paragraph Margin="1"><%= elm.@Maghreb %></Paragraph>
                                                             </TableCell>
                                                         </TableRow> %>
                                                     <TableRow Background="Crimson" Foreground="White">
                                                         <TableCell TextAlignment="Center" ColumnSpan="6">
                                                             <Paragraph Margin="4"><%= IIf(q...<Info>.@OwghatTabestany, "اوقات تابستانی لحاظ شده است .", "اوقات تابستانی لحاظ نشده است .") %></Paragraph>
                                                         </TableCell>
                                                     </TableRow>
                                                 </TableRowGroup>
                                             </Table>
                                         </FlowDocument>

        ' Parses the generated XAML text into a real FlowDocument. Any element name outside the
        ' presentation namespace would make XamlReader.Load throw.
        Dim f As FlowDocument
        f = XamlReader.Load(New XmlTextReader(New StringReader(elFlowDocument.ToString)))

        ' Takes the font from the application's packed Fonts folder.
        f.FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Segoe UI")
        ' A column width equal to the page's maximum width keeps the table in a single column
        ' instead of splitting it across several.
        f.ColumnWidth = f.MaxPageWidth
        ' Resets the shared row counter after the rows have been built, so the next table again
        ' starts its first data row White.
        index = 0

        Return f
    End Function

    ''' <summary>
    ''' Called once per data row while the row query is evaluated. It alternates shading: the
    ''' counter becomes 1 for the first row (White), 2 for the second (Transparent), and so on.
    ''' </summary>
    Private Function EntekhabRang() As String
        index += 1
        If index Mod 2 = 0 Then
            Return "Transparent"
        Else
            Return "White"
        End If
    End Function
    Private Sub Owghat_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Gives rowRokh a fixed pixel height equal to the layout's measured height minus 31
        ' pixels, taken once when the page loads.
        rowRokh.Height = New GridLength(LayoutRoot.ActualHeight - 31.0, GridUnitType.Pixel)
    End Sub

    ''' <summary>
    ''' Row counter shared by all instances of the page. EntekhabRang increments it and
    ''' XLinqToFlowDoc resets it.
    ''' </summary>
    Private Shared index As Integer = 0

    ''' <summary>
    ''' Unchecking the toggle button closes the year picker once a year is selected. The mouse-down
    ''' and Enter-key handlers do the same.
    ''' </summary>
    Private Sub lstSalHa_MouseDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstSalHa.MouseDoubleClick
        If lstSalHa.SelectedIndex > -1 Then
            tbtnSalEntekhaby.IsChecked = False
        End If
    End Sub

    Private Sub lstSalHa_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstSalHa.MouseDown
        If lstSalHa.SelectedIndex > -1 Then
            tbtnSalEntekhaby.IsChecked = False
        End If
    End Sub

    Private Sub lstSalHa_PreviewKeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles lstSalHa.PreviewKeyDown
        If lstSalHa.SelectedIndex > -1 AndAlso e.Key = Key.Enter Then
            tbtnSalEntekhaby.IsChecked = False
        End If
    End Sub

    ''' <summary>
    ''' The year button's Content is later passed to MohasebehOwghatSharee as the year, so it must
    ''' hold the year text whenever a year is chosen.
    ''' </summary>
    Private Sub lstSalHa_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstSalHa.SelectionChanged
        If lstSalHa.SelectedIndex = -1 Then
            tbtnSalEntekhaby.Content = "یک سال را انتخاب کنید ."
            tbtnSalEntekhaby.Tag = Nothing
        Else
            tbtnSalEntekhaby.Tag = lstSalHa.SelectedItem.ToString
            tbtnSalEntekhaby.Content = lstSalHa.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' Focuses the list when the popup opens, so arrow keys and Enter work at once.
    ''' </summary>
    Private Sub popupSal_Opened(sender As System.Object, e As System.EventArgs) Handles popupSal.Opened
        lstSalHa.Focus()
    End Sub

    ''' <summary>
    ''' Closes the city picker when a city is chosen by double click. Mouse down and Enter do the
    ''' same below.
    ''' </summary>
    Private Sub lstShahrEntekhaby_MouseDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstShahrEntekhaby.MouseDoubleClick
        If lstShahrEntekhaby.SelectedIndex > -1 Then
            tbtnShahrEntekhaby.IsChecked = False
        End If
    End Sub

    Private Sub lstShahrEntekhaby_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstShahrEntekhaby.MouseDown
        If lstShahrEntekhaby.SelectedIndex > -1 Then
            tbtnShahrEntekhaby.IsChecked = False
        End If
    End Sub

    Private Sub lstShahrEntekhaby_PreviewKeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles lstShahrEntekhaby.PreviewKeyDown
        If lstShahrEntekhaby.SelectedIndex > -1 AndAlso e.Key = Key.Enter Then
            tbtnShahrEntekhaby.IsChecked = False
        End If
    End Sub

    ''' <summary>
    ''' Handles three cases. Index -1 shows the prompt. The last index is the management entry,
    ''' which opens the dialog. Any other index copies the city's "Tool:Arz" tag and name onto the
    ''' toggle button.
    ''' </summary>
    Private Sub lstShahrEntekhaby_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstShahrEntekhaby.SelectionChanged
        If lstShahrEntekhaby.SelectedIndex = -1 Then
            tbtnShahrEntekhaby.Content = "یک شهر را انتخاب کنید ."
            tbtnShahrEntekhaby.Tag = Nothing
        ElseIf lstShahrEntekhaby.SelectedIndex = lstShahrEntekhaby.Items.Count - 1 Then
            ' Drops the selection of the management entry first, so it never stays selected. This
            ' re-enters the handler with -1 and shows the prompt.
            lstShahrEntekhaby.SelectedIndex = -1

            Dim wndModiryatShahrHa As New ModiryatShahrHa
            ' The page sits in the tools page's Frame, so the window holding it owns the dialog.
            wndModiryatShahrHa.Owner = Window.GetWindow(Me)

            ' ShowDialog returns a nullable Boolean. The list is reloaded only on True, so
            ' cancelling leaves it unchanged.
            If wndModiryatShahrHa.ShowDialog Then
                AvardanShahrHa()
            End If
        Else
            tbtnShahrEntekhaby.Tag = lstShahrEntekhaby.SelectedItem.tag
            tbtnShahrEntekhaby.Content = lstShahrEntekhaby.SelectedItem.content

        End If
    End Sub

    Private Sub popupShahrEntekhaby_Opened(sender As System.Object, e As System.EventArgs) Handles popupShahrEntekhaby.Opened
        lstShahrEntekhaby.Focus()
    End Sub

    ''' <summary>
    ''' Runs only when a city is chosen and it is not the entry named "هیچ کدام". The mode letter in
    ''' tbtnRoozMahSal.Tag then picks the year, month or today calculator.
    ''' </summary>
    Private Sub btnNamayesh_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnNamayesh.Click
        If Not (tbtnShahrEntekhaby.Tag = Nothing Or tbtnShahrEntekhaby.Content = "هیچ کدام") Then
            ' Splits the city tag on the colon: index 0 is longitude and index 1 is latitude. For
            ' example, "51.41:35.7" gives 51.41 and 35.7.
            Dim s() As String = Split(tbtnShahrEntekhaby.Tag, ":")

            ' Tags "s", "m" and "r" come from the mode list items. Any other tag shows nothing.
            Select Case tbtnRoozMahSal.Tag
                Case "s" ' "اوقات شرعی یک سال شمسی"
                    ' Coordinates are parsed with invariant number formatting, so a dot is the
                    ' decimal separator whatever the machine's culture. The year is the year
                    ' button's text converted implicitly to Integer.
                    MohasebehOwghatSharee(tbtnSalEntekhaby.Content, _
                                          Convert.ToDouble(Decimal.Parse(s(0), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                          Convert.ToDouble(Decimal.Parse(s(1), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                          chOwghatTabestani.IsChecked.Value, _
                                          tbtnShahrEntekhaby.Content)
                ' The current month and year are used, so the year picker's value is ignored here.
                Case "m" ' "اوقات شرعی یک ماه شمسی"
                    MohasebehOwghaShareeMahJari(Convert.ToDouble(Decimal.Parse(s(0), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                                Convert.ToDouble(Decimal.Parse(s(1), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                                chOwghatTabestani.IsChecked.Value, _
                                                tbtnShahrEntekhaby.Content)
                ' Today's date is used, so the year picker's value is ignored here.
                Case "r"
                    MohasebehOwghaShareeEmrooz(Convert.ToDouble(Decimal.Parse(s(0), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                               Convert.ToDouble(Decimal.Parse(s(1), Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)), _
                                               chOwghatTabestani.IsChecked.Value, _
                                               tbtnShahrEntekhaby.Content)
            End Select
            s = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the mode picker when a mode is chosen by double click. Mouse down and Enter do the
    ''' same below.
    ''' </summary>
    Private Sub lstRoozMahSal_MouseDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstRoozMahSal.MouseDoubleClick
        If lstRoozMahSal.SelectedIndex > -1 Then
            tbtnRoozMahSal.IsChecked = False
        End If
    End Sub

    Private Sub lstRoozMahSal_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstRoozMahSal.MouseDown
        If lstRoozMahSal.SelectedIndex > -1 Then
            tbtnRoozMahSal.IsChecked = False
        End If
    End Sub

    Private Sub lstRoozMahSal_PreviewKeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles lstRoozMahSal.PreviewKeyDown
        If lstRoozMahSal.SelectedIndex > -1 AndAlso e.Key = Key.Enter Then
            tbtnRoozMahSal.IsChecked = False
        End If
    End Sub

    ''' <summary>
    ''' Focuses the mode list when its popup opens, so keyboard selection works immediately.
    ''' </summary>
    Private Sub popupRoozMahSal_Opened(sender As System.Object, e As System.EventArgs) Handles popupRoozMahSal.Opened
        lstRoozMahSal.Focus()
    End Sub

    ''' <summary>
    ''' Copies the mode letter and its caption onto the toggle button. The year button is enabled
    ''' only for the yearly mode "s", since the other modes use the current month or today.
    ''' </summary>
    Private Sub lstRoozMahSal_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstRoozMahSal.SelectionChanged
        tbtnRoozMahSal.Tag = lstRoozMahSal.SelectedItem.tag
        tbtnRoozMahSal.Content = lstRoozMahSal.SelectedItem.content
        If Not (lstRoozMahSal.SelectedItem.tag = "s") Then
            tbtnSalEntekhaby.IsEnabled = False
        Else
            tbtnSalEntekhaby.IsEnabled = True

        End If
    End Sub
End Class
