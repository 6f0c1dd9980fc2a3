' Manages the reminder list view. It reads reminders from Yadavariha.xml under FileManKojast,
' filters them by search text, and renders them as a XAML table that is parsed into a
' FlowDocument. Each row carries hyperlinks whose NavigateUri packs a command code and IDs
' separated by colons. OnNavigationRequest splits these to show a reminder's SMS statuses in a
' popup, raise an edit event, or delete the reminder and its linked waiting-list, SMS and calendar
' entries. SMS statuses come from SMS.xml, and the web service can refresh them, after which the
' new statuses are written back to that file. Bulk deletion clears either everything or only
' expired entries across the reminder, waiting-list, SMS and calendar files. SMS and calendar
' items whose status is not HamahangSaziNashodeh are marked PakNashodeh instead of being removed.
Imports System.Xml
Imports System.IO
Imports SunCalendar.ServiceSunCal
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Animation

''' <summary>
''' The control exposes two events and no public methods besides its constructor. Everything else is
''' driven by its own buttons, search box, loading storyboard and row hyperlinks.
''' </summary>
Public Class ModireyatYadavariHa
    ''' <summary>
    ''' Shared by every instance and by both row-colour functions. EntekhabRang and
    ''' EntekhabRangVazeyatSMS each add one and pick a colour from the parity. Both table builders
    ''' set it back to 0 after parsing, so the next table starts again with an odd count. Example:
    ''' three data rows give 1, 2, 3, which is White, Transparent, White.
    ''' </summary>
    Private Shared index As Integer = 0

    ''' <summary>
    ''' Raised with the Guid parsed from the second field of an edit link ("1:" followed by the
    ''' reminder ID). The subscriber does the editing.
    ''' </summary>
    Public Event DarkhastVirayeshYadavari(ByVal ID As System.Guid)
    ''' <summary>
    ''' Raised only by btnBargasht_Click.
    ''' </summary>
    Public Event BazgashtBeSabtPayamHa()

    Public Sub New()
        InitializeComponent()
        ' Hyperlink.RequestNavigate bubbles up from the hyperlinks inside the generated
        ' FlowDocuments. This one handler on the control therefore receives the clicks on every
        ' row's SMS, edit and delete links, in both the reminder table and the status popup.
        Me.AddHandler(Hyperlink.RequestNavigateEvent, New RoutedEventHandler(AddressOf OnNavigationRequest))
    End Sub

#Region "توابع مربوط به یادآوری"

    ''' <summary>
    ''' جستجو در یادآوری ها
    ''' </summary>
    ''' <param name="Matn">متنی که باید جستجو شود</param>
    Private Sub JostojooDarYadavariHa(Optional ByVal Matn As String = "")

        ''' <summary>
        ''' جسجتو در یادآوری ها داخل فایل اکس ام ال
        ''' </summary>
        Dim JostojooDarFileYadavariha As Func(Of XElement, Boolean) = Function(x As XElement) x.Descendants(XName.Get("Onvan", "http://tempuri.org/Yadavariha.xsd")).Value.ToString.Contains(Matn) Or x.Descendants(XName.Get("Matn", "http://tempuri.org/Yadavariha.xsd")).Value.ToString.Contains(Matn)

        ' The whole reminder file is read from disk on each call, so the list shows the file as it
        ' stands at that moment, including changes saved elsewhere.
        Dim xDocYadavariha As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")

        ' Deferred query: the filter runs only when the XML literal below enumerates it. An empty
        ' Matn matches every item because any string contains the empty string, which is how the
        ' full list is shown.
        Dim ItemsYadavariha = From Item In xDocYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) Where JostojooDarFileYadavariha(Item)

        ' The matching items are placed under a new root in the same namespace, giving the table
        ' builder the same shape as the source file.
        Dim xdInemudan = New XDocument(New XDeclaration("1.0", "utf-8", Nothing), <Yadavariha xmlns="http://tempuri.org/Yadavariha.xsd"><%= ItemsYadavariha %></Yadavariha>)

        ' All descendants are passed, the root included. XLinqToFlowDocYadavari then looks for
        ' Item elements beneath them and finds each item through the root, so each item under the
        ' root yields one row.
        fdrYadavari.Document = XLinqToFlowDocYadavari(From x In xdInemudan.Descendants Select x)

        ' These assignments only drop local references. The rendered FlowDocument does not depend
        ' on them.
        ItemsYadavariha = Nothing
        xdInemudan = Nothing
        xDocYadavariha = Nothing
    End Sub

    ''' <summary>
    ''' انتخاب یک رنگ برای سطر های جدول
    ''' </summary>
    Private Function EntekhabRang() As String
        ' Called once per data row while the XML literal is enumerated after sorting, so the
        ' colour follows the row's position in the sorted order.
        index += 1
        If index Mod 2 = 0 Then
            Return "Transparent"
        Else
            Return "White"
        End If
    End Function

    ''' <summary>
    ''' تبدیل ایکس لینک به سند فلویی یادآوری
    ''' </summary>
    ''' <param name="q">نود مورد نظر</param>
    Private Function XLinqToFlowDocYadavari(ByVal q As IEnumerable(Of XElement)) As FlowDocument
        ' Built as a XAML XML literal with four parts: a title row spanning the nine columns, a
        ' header row, one data row per Item sorted by the text of TarikhShoro, and a footer
        ' counting the Items. A row is grey when its TarikhPayan text, converted to a date, is
        ' earlier than Now. The last three cells hold hyperlinks whose NavigateUri encodes a
        ' command: "0:" plus the SMS value, "1:" plus the ID, or "-1:" plus the ID, SMS and
        ' GoogleCalendar values joined by colons. Changing the column count also means changing
        ' both ColumnSpan values.
        Dim document As XElement =
            <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml"
                FontSize="14"
                FlowDirection="RightToLeft"
                Language="fa-IR">
                <Table BorderThickness="1" BorderBrush="Gainsboro">
                    <Table.Columns>
                        <TableColumn Width="3*"/>
                        <TableColumn Width="*"/>
                        <TableColumn Width="0.7*"/>
                        <TableColumn Width="*"/>
                        <TableColumn Width="0.7*"/>
                        <TableColumn Width="0.5*"/>
                        <TableColumn Width="0.7*"/>
                        <TableColumn Width="0.5*"/>
                        <TableColumn Width="0.4*"/>
                    </Table.Columns>
                    <TableRowGroup>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell TextAlignment="Center" ColumnSpan="9">
                                <Paragraph Margin="4">فهرست یادآوری ها</Paragraph>
                            </TableCell>
                        </TableRow>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">عنوان : متن یادآوری</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">تاریخ شروع</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">ساعت شروع</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">تاریخ پایان</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">ساعت پایان</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">تکرار</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">پیامک</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">ویرایش</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">حذف</Paragraph>
                            </TableCell>
                        </TableRow>
                        <!--Data rows-->
                        <%= From elm In q.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) Order By elm.Descendants(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value Select
        <TableRow xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                  Background=<%= EntekhabRang() %>
                  Foreground=<%= IIf(elm.Descendants(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value < Now, "Gray", "Black") %>>
            <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph Margin="1"><%= String.Format("{0} : {1}", elm.Descendants(XName.Get("Onvan", "http://tempuri.org/Yadavariha.xsd")).Value, elm.Descendants(XName.Get("Matn", "http://tempuri.org/Yadavariha.xsd")).Value) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= BargardandanTarikh(elm.Descendants(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value, False) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= BargardandanZaman(elm.Descendants(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")).Value) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= BargardandanTarikh(elm.Descendants(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value, False) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= BargardandanZaman(elm.Descendants(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= NoveTekrar(elm.Descendants(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Foreground="Gray" Margin="1">
                    <Hyperlink NavigateUri=<%= "0:" & elm.Descendants(XName.Get("SMS", "http://tempuri.org/Yadavariha.xsd")).Value %>><%= IIf(IsNothing(elm.Descendants(XName.Get("SMS", "http://tempuri.org/Yadavariha.xsd")).Value), "", "وضعیت") %></Hyperlink>
                </Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Foreground="Gray" Margin="1">
                    <Hyperlink NavigateUri=<%= "1:" & elm.Descendants(XName.Get("ID", "http://tempuri.org/Yadavariha.xsd")).Value %>>ویرایش</Hyperlink>
                </Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Foreground="Gray" Margin="1">
                    <Hyperlink NavigateUri=<%= "-1:" & elm.Descendants(XName.Get("ID", "http://tempuri.org/Yadavariha.xsd")).Value & ":" & elm.Descendants(XName.Get("SMS", "http://tempuri.org/Yadavariha.xsd")).Value & ":" & elm.Descendants(XName.Get("GoogleCalendar", "http://tempuri.org/Yadavariha.xsd")).Value %>>حذف</Hyperlink>
                </Paragraph>
            </TableCell>
        </TableRow>
                        %>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell TextAlignment="Center" ColumnSpan="9">
                                <Paragraph Margin="4"><%= String.Format("{0} {1}", "تعداد یادآوری های :", q.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")).Count) %></Paragraph>
                            </TableCell>
                        </TableRow>
                    </TableRowGroup>
                </Table>
            </FlowDocument>

        ' The literal is serialised to text and parsed by XamlReader, turning the markup into live
        ' FlowDocument objects. Its hyperlinks then raise RequestNavigate to this control.
        Dim stringReading = document.ToString
        Dim fDoc = DirectCast(Windows.Markup.XamlReader.Load(New Xml.XmlTextReader(New StringReader(stringReading))), FlowDocument)
        ' The font is resolved against the Fonts folder packed into the application's resources
        ' through a pack URI.
        fDoc.FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Segoe UI")
        ' Setting ColumnWidth to MaxPageWidth keeps the table in a single column instead of
        ' letting the reader split the page into several narrow columns.
        fDoc.ColumnWidth = fDoc.MaxPageWidth
        ' Reset only after the rows have been generated, so the next table starts its alternation
        ' from the first colour again.
        index = 0
        Return fDoc
    End Function

    ''' <summary>
    ''' بازگرداندن ساعت بصورت شفاهی 
    ''' </summary>
    ''' <param name="mDate">تاریخ موجود</param>
    Private Function BargardandanZaman(ByVal mDate As Date) As String
        Dim txtZaman As String = Nothing
        ' Hours 0 to 11 get the first marker and 12 to 23 the second. The "hh" format is 12-hour,
        ' so 13:05 shows as 01:05 with the second marker, and 00:30 shows as 12:30 with the first.
        If mDate.Hour < 12 Then
            txtZaman = "ق.ظ"
        Else
            txtZaman = "ب.ظ"
        End If
        Return String.Format("{0} {1}", Format(mDate, "hh:mm"), txtZaman)
    End Function

    ''' <summary>
    ''' بازگرداندن نوع تکرار یادآوری
    ''' </summary>
    ''' <param name="i">عدد ورودی</param>
    Private Function NoveTekrar(ByVal i As Byte) As String
        ' The Tekrar text reaches this method already converted to a Byte at the call site, and
        ' text that cannot be converted fails there. Values 0 to 3 select the first four labels,
        ' and every other value from 4 to 255 gets the last label.
        Select Case i
            Case 0
                Return "نشود"
            Case 1
                Return "روزانه"
            Case 2
                Return "هفتگی"
            Case 3
                Return "ماهانه"
            Case Else
                Return "سالانه"
        End Select
    End Function

#End Region

    ''' <summary>
    ''' محاسبه عدد رشته خلاصه وضعیتها 
    ''' </summary>
    ''' <param name="IDGorooh">شناسه گروه پیامک</param>
    ''' <param name="xDocSMS">نود داخلی فایل ایکس ام ال اس ام اس</param>
    Private Function NevshtehSotoonSMS(ByVal IDGorooh As String, ByVal xDocSMS As XDocument) As String
        ' In Visual Basic, comparing a String to Nothing with = is also true for an empty string.
        ' So both a missing and an empty group ID return Nothing.
        If IDGorooh = Nothing Then Return Nothing
        Dim StrAkharinVazeyat As String = Nothing
        ' Matches SMS items by their IDDasteh attribute against the group ID.
        Dim ItemsSMS = From Item In xDocSMS.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd")) Where Item.@IDDasteh = IDGorooh
        ' No SMS for the group gives Nothing, and one SMS gives a label for its status. Two or
        ' more give a fixed label pointing the user to the detailed list.
        If ItemsSMS.Count = 0 Then Return Nothing
        If ItemsSMS.Count = 1 Then
            ' On a sequence, .@Vazeyat reads the attribute of its first element, which here is the
            ' only one. Constants from two enumerations are tested in order, so if two share a
            ' value the earlier Case wins. A status that matches none of them leaves the result
            ' Nothing.
            Select Case CStr(ItemsSMS.@Vazeyat)
                Case TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh
                    StrAkharinVazeyat = "هماهنگ نشده"
                Case TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh
                    StrAkharinVazeyat = "حذف نشده"
                Case TavabeSMS.BargashtiTavabeSMS.DarEntezarErsal
                    StrAkharinVazeyat = "در انتظار ارسال"
                Case TavabeSMS.BargashtiTavabeSMS.DarHalErsal
                    StrAkharinVazeyat = "در حال ارسال"
                Case TavabeSMS.BargashtiTavabeSMS.DarSafErsal
                    StrAkharinVazeyat = "در صف ارسال"
                Case TavabeSMS.BargashtiTavabeSMS.ErsalShodeh
                    StrAkharinVazeyat = "ارسال شده"
                Case TavabeSMS.BargashtiTavabeSMS.NarisdehBeGooshy
                    StrAkharinVazeyat = "نرسیده به گوشی"
                Case TavabeSMS.BargashtiTavabeSMS.NarisdehBeMokhaberat
                    StrAkharinVazeyat = "نرسیده به مخابرات"
                Case TavabeSMS.BargashtiTavabeSMS.ResidehbeGooshy
                    StrAkharinVazeyat = "رسیده به گوشی"
                Case TavabeSMS.BargashtiTavabeSMS.ResidehBeMokhaberat
                    StrAkharinVazeyat = "رسیده به مخابرات"
                Case TavabeSMS.BargashtiTavabeSMS.Natijeh
                    StrAkharinVazeyat = "عدم دسترسی به خاصیت"
            End Select
            Return StrAkharinVazeyat
        Else
            Return "مشاهده جزئیات"
        End If
    End Function

    ''' <summary>
    ''' نمایش تمام وضعیتهای اس ام اس
    ''' </summary>
    ''' <param name="IDDasteh">شناسه دسته</param>
    Private Sub GerftanVazeyatSMS(ByVal IDDasteh As String)
        ' Popup colours are read from user settings on each call, so a changed setting shows the
        ' next time the popup is filled.
        grdVazeyat.Background = New SolidColorBrush(My.Settings.RangZaminehYadavari)
        Dim RangNevshteh As New SolidColorBrush(My.Settings.RangNevshtehYadavari)
        fdrVazeyat.Foreground = RangNevshteh
        txtbBeRoozAvari.Foreground = RangNevshteh
        txtbBastan.Foreground = RangNevshteh
        RangNevshteh = Nothing

        ' SMS.xml is read fresh each time, so a refresh that saved new statuses is reflected when
        ' this runs again.
        Dim xDocSMS As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")

        ' Keeps only the SMS items whose IDDasteh equals the group ID taken from the clicked link
        ' or from the refresh link's Tag.
        Dim ItemsSMS = From Item In xDocSMS.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd")) Where Item.@IDDasteh = IDDasteh

        Dim xdInemudan = New XDocument(New XDeclaration("1.0", "utf-8", Nothing), <SMS xmlns="http://tempuri.org/SMS.xsd"><%= ItemsSMS %></SMS>)

        ' Same wrapping as the reminder search. The new SMS root lets XLinqToFlowDocSMS find the
        ' items as direct children of an element in the passed sequence.
        fdrVazeyat.Document = XLinqToFlowDocSMS(From x In xdInemudan.Descendants Select x)
        ' The group ID is kept in the refresh link's Tag. txtbBeRoozAvari_MouseDown passes it back
        ' to DaryaftAkharinVazeyatSMS.
        txtbBeRoozAvari.Tag = IDDasteh

        ItemsSMS = Nothing
        xdInemudan = Nothing
        xDocSMS = Nothing
    End Sub

    ''' <summary>
    ''' تبدیل ایکس لینک به سند فلویی اس ام اس
    ''' </summary>
    ''' <param name="q">نود مورد نطر</param>
    Private Function XLinqToFlowDocSMS(ByVal q As IEnumerable(Of XElement)) As FlowDocument
        ' Same scheme as XLinqToFlowDocYadavari, with three columns: mobile number, SMS date and
        ' status. There is one row per Item, sorted by the text of its TarikhSMS attribute. The
        ' footer counts Items that are direct children of the passed elements, which finds them
        ' under the wrapper root. Row colours come from EntekhabRangVazeyatSMS.
        Dim document As XElement =
            <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml"
                FontSize="14"
                FlowDirection="RightToLeft"
                Language="fa-IR">
                <Table BorderThickness="1" BorderBrush="Gainsboro">
                    <Table.Columns>
                        <TableColumn Width="0.6*"/>
                        <TableColumn Width="*"/>
                        <TableColumn Width="*"/>
                    </Table.Columns>
                    <TableRowGroup>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell BorderThickness="1" TextAlignment="Center">
                                <Paragraph Margin="4">شماره ارسالی</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" TextAlignment="Center">
                                <Paragraph Margin="4">تاریخ اس ام اس</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" TextAlignment="Center">
                                <Paragraph Margin="4">وضعیت</Paragraph>
                            </TableCell>
                        </TableRow>
                        <!--Data rows-->
                        <%= From elm In q.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd")) Order By elm.@TarikhSMS Select
        <TableRow xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation"
                  Background=<%= EntekhabRangVazeyatSMS() %>>
            <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph Margin="1"><%= elm.@Mobile %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= BargardandanTarikh(elm.@TarikhSMS, True) %></Paragraph>
            </TableCell>
            <TableCell BorderThickness="1" BorderBrush="Gainsboro">
                <Paragraph TextAlignment="Center" Margin="1"><%= TabdilBargashtySMSBeTozih(elm.@Vazeyat) %></Paragraph>
            </TableCell>
        </TableRow>
                        %>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell TextAlignment="Center" ColumnSpan="3">
                                <Paragraph Margin="4"><%= String.Format("{0} {1}", "تعداد  :", q.Elements(XName.Get("Item", "http://tempuri.org/SMS.xsd")).Count) %></Paragraph>
                            </TableCell>
                        </TableRow>
                    </TableRowGroup>
                </Table>
            </FlowDocument>

        Dim stringReading = document.ToString
        Dim fDoc = DirectCast(Windows.Markup.XamlReader.Load(New Xml.XmlTextReader(New StringReader(stringReading))), FlowDocument)
        fDoc.FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Segoe UI")
        fDoc.ColumnWidth = fDoc.MaxPageWidth
        ' Reset for the same reason as in XLinqToFlowDocYadavari, since both builders share this
        ' counter.
        index = 0
        Return fDoc
    End Function

    ''' <summary>
    ''' انتخاب یک رنگ برای سطر های جدول
    ''' </summary>
    Private Function EntekhabRangVazeyatSMS() As String
        ' Uses the shared index, so odd rows are Green and even rows Transparent, starting with
        ' Green after a reset.
        index += 1
        If index Mod 2 = 0 Then
            Return "Transparent"
        Else
            Return "Green"
        End If
    End Function

    ''' <summary>
    ''' درخواست و دریافت آخرین وضعیت اس ام اس
    ''' </summary>
    Private Sub DaryaftAkharinVazeyatSMS(ByVal IDDasteh As String)
        ' txtKhata stays Nothing unless an item fails. That one value later decides whether the
        ' file is saved and whether the status table is rebuilt.
        Dim txtKhata As String = Nothing
        Dim vazeyatDerYaftShod As Boolean = False
        ' A placeholder document with one paragraph is shown while the service is called. The same
        ' paragraph object is reused for any error text.
        Dim doc As New FlowDocument
        Dim para As New Paragraph
        para.FlowDirection = FlowDirection.RightToLeft
        para.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
        para.Inlines.Add(New Run("در حال برقراری ارتباط ..."))
        fdrVazeyat.Document = doc
        doc.Blocks.Add(para)
        ' Processes queued window messages so the placeholder can appear before the blocking
        ' service calls begin.
        System.Windows.Forms.Application.DoEvents()

        ''' <summary>
        ''' هماهنگ سازی این دسته یادآوری
        ''' </summary>
        Dim JostojooVazeyatSMSDasteh As Func(Of XElement, Boolean) = Function(x As XElement) x.@IDDasteh = IDDasteh

        ' Statuses are written to these in-memory elements and reach disk only through the single
        ' Save after the loop.
        Dim xDocSMS As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")

        Dim ItemsSMS = From Item In xDocSMS.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd")) Where JostojooVazeyatSMSDasteh(Item)

        '*****************اتصال به سرور*********************
        Dim Serversms As New WebServiceSunCalendar
        ' This local string holds the service reply. Inside this method it hides the popup control
        ' of the same name that OnNavigationRequest opens.
        Dim Vazeyat As String = Nothing
        For Each Item In ItemsSMS
            ' Cleared for each item, so a call that fails without a reply shows no earlier item's reply.
            Vazeyat = Nothing
            Try
                ' Each SMS is queried with the user name and password stored in settings, and its
                ' Yekta attribute converted to an integer.
                Vazeyat = Serversms.NatijehSMSZamanDar(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, CInt(Item.@Yekta))
                ' A positive reply is a status code: 1, 2 and 3 set DarHalErsal, DarEntezarErsal
                ' and ErsalShodeh, and any other positive value leaves the stored status as it
                ' was. Zero, negative replies and replies CInt cannot convert all reach the Catch
                ' with Vazeyat already set.
                If CInt(Vazeyat) > 0 Then
                    If Vazeyat = 1 Then
                        Item.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.DarHalErsal
                    ElseIf Vazeyat = 2 Then
                        Item.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.DarEntezarErsal
                    ElseIf Vazeyat = 3 Then
                        Item.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.ErsalShodeh
                    End If
                Else
                    Throw New Exception
                End If
            Catch ex As Exception
                ' Vazeyat is still Nothing when this item's call fails without a reply, which
                ' selects the "no connection" text.
                If Vazeyat IsNot Nothing Then
                    Try
                        ' The reply is turned into a message. If that conversion itself throws, a
                        ' fixed fallback text is used instead.
                        txtKhata = TabdilBargashtySMSBeTozih(Vazeyat)
                        If Vazeyat = TavabeSMS.BargashtiTavabeSMS.Login Then
                            vazeyatDerYaftShod = True
                        End If
                    Catch
                        txtKhata = "خطای نا مشخص"
                    End Try
                Else
                    txtKhata = "عدم وجود ارتباط"
                End If
                ' The placeholder text is replaced by the message inside the same paragraph, and
                ' the document is shown again.
                para.Inlines.Clear()
                para.Inlines.Add(New Run(txtKhata))
                fdrVazeyat.Document = doc
                doc.Blocks.Add(para)
                ' The first error ends the whole update. Statuses changed for earlier items in
                ' this loop are not saved, and a -30 reply opens the Login dialog below.
                Exit For
            End Try
        Next
        ' txtKhata still being Nothing means every item in the group was answered without reaching
        ' the Catch.
        If Not vazeyatDerYaftShod And txtKhata = Nothing Then xDocSMS.Save(FileManKojast & "\SMS\SMS.xml")
        ItemsSMS = Nothing
        xDocSMS = Nothing
        para = Nothing
        doc = Nothing
        ' Opened modally, centred on screen and owned by this control's Parent. Whenever the flag
        ' is set, txtKhata is set as well, so the table is not rebuilt afterwards and the error
        ' text stays visible.
        If vazeyatDerYaftShod Then
            With New Login
                .WindowStartupLocation = WindowStartupLocation.CenterScreen
                .Owner = Parent
                .ShowDialog()
            End With
        End If

        ' On success the table is rebuilt from the file just saved, so it shows the statuses
        ' written by the loop.
        If txtKhata = Nothing Then GerftanVazeyatSMS(IDDasteh)
    End Sub

#Region "تابع کد مربوط به کنترل های دستوری داخلی"

    ''' <summary>
    ''' Handles every RequestNavigate raised by the row hyperlinks. The command in the first field
    ''' of the link chooses among showing SMS statuses, raising the edit event, or deleting the
    ''' reminder after confirmation.
    ''' </summary>
    Private Sub OnNavigationRequest(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim hpl As Hyperlink = CType(e.OriginalSource, Hyperlink)

        If Not hpl Is Nothing Then
            ' Splitting on colons gives the command first, then the SMS group or reminder ID, and
            ' for deletes the SMS and GoogleCalendar values. Example: "-1:" followed by an ID, an
            ' SMS value and a calendar value gives four fields with command "-1".
            Dim txtDstori = Split(hpl.NavigateUri.ToString, ":")
            Select Case txtDstori(0)
                Case "0"
                    ' The status table for the group is built first, then the popup opens at the
                    ' mouse position. StaysOpen False closes it when the user clicks elsewhere.
                    GerftanVazeyatSMS(txtDstori(1))
                    ' Vazeyat here is the popup control, not the string used in
                    ' DaryaftAkharinVazeyatSMS.
                    With Vazeyat
                        .StaysOpen = False
                        .Placement = Primitives.PlacementMode.MousePoint
                        .IsOpen = True
                        .Focus()
                    End With
                Case "1"
                    ' The ID field is parsed into a Guid for the edit event.
                    RaiseEvent DarkhastVirayeshYadavari(New Guid(txtDstori(1)))
                Case "-1"
                    ' The confirmation defaults to Yes and uses right-to-left layout.
                    If MessageBox.Show("یادآوری حذف شود؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = Windows.MessageBoxResult.Yes Then
                        ' Removal runs in this order: the waiting list, then the reminder file,
                        ' then the SMS and calendar data for the values carried in fields 2 and 3
                        ' of the link.
                        HazfPayamAzFehrestEntezar(txtDstori(1))
                        HazfPayamAzYadavari(txtDstori(1))
                        If Not IsNothing(txtDstori(2)) Then HazfPayamAzSMS(txtDstori(2))
                        If Not IsNothing(txtDstori(3)) Then HazfYadavariAzGooCal(txtDstori(3))
                        ' If either sync flag is set in settings, the sync window runs modally and
                        ' finishes before the list is reloaded.
                        If My.Settings.NiazBeHamgamSazi Or My.Settings.NiazBeHamgamSaziGoogleCalendar Then
                            With New HamahangSaziSMS
                                .Owner = Parent
                                .ShowDialog()
                            End With
                        End If
                        ' Reloads with no search text, so the full list is shown and any earlier
                        ' filter is dropped from the view.
                        JostojooDarYadavariHa()
                        ' When the mini calendar is pinned, the first open window whose type name
                        ' contains wMinCal is refreshed after the deletion.
                        If My.Settings.PinMinCal Then
                            Dim MinCal As wMinCal = Nothing
                            For Each DlgPanel_Window As Window In Application.Current.Windows
                                If DlgPanel_Window.ToString.Contains("wMinCal") Then
                                    MinCal = DlgPanel_Window
                                    MinCal.RefreshMinCal()
                                    Exit For
                                End If
                            Next
                        End If
                    End If
            End Select
            txtDstori = Nothing
            ' Marking the event handled stops it from bubbling further up the element tree.
            e.Handled = True
        End If
    End Sub

#End Region

#Region "توابع مربوط به حذف یادآوری ها"

    ''' <summary>
    ''' Empties the reminder and waiting-list files, then updates SMS.xml and GooCal.xml in place.
    ''' Items there with status HamahangSaziNashodeh are removed outright. The rest are kept, marked
    ''' PakNashodeh, and the matching sync flags in settings are set.
    ''' </summary>
    Private Sub HazfTamamPayamHa()
        'حذف تمام یادآوری های موجود در فایل یادآوریها
        Dim xDocYadavary As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Dim Items = From Item In xDocYadavary.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd"))
        ' Remove on the query detaches every matched element from the document before it is saved.
        If Items.Count > 0 Then Items.Remove()
        xDocYadavary.Save(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Items = Nothing
        xDocYadavary = Nothing

        'حذف تمام یادآوری های موجود در فایل فهرست انتظار
        Dim xDocFehrestEntezar As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        Dim ItemsEntezar = From elm In xDocFehrestEntezar.Descendants(XName.Get("ItemEntezar", "http://tempuri.org/FehrestEntezar.xsd"))
        If ItemsEntezar.Count > 0 Then ItemsEntezar.Remove()
        xDocFehrestEntezar.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        ItemsEntezar = Nothing
        xDocFehrestEntezar = Nothing

        'حذف تمام پیامک های ارسال نشده و یا دریافت نشده
        Dim xDocSMS As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
        Dim ItemsSMS = From Item In xDocSMS.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd"))
        ' Walking from the last index down keeps ElementAt valid. ItemsSMS is re-evaluated on
        ' every call, and removing element i shifts only the elements after it. Example: with
        ' three items, removing index 2 leaves indices 1 and 0 pointing at the same elements as
        ' before.
        Dim c As Integer = ItemsSMS.Count - 1
        For i As Integer = c To 0 Step -1
            ' The status text is converted to a number and compared with HamahangSaziNashodeh.
            ' Matching items are dropped from the file.
            If CDbl(ItemsSMS.ElementAt(i).@Vazeyat) = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh Then
                ItemsSMS.ElementAt(i).Remove()
            Else
                'اگر یادآوری هنوز سر زمان نرسیده باشد، پس لازم است پس از اتمام کار برنامه انها بطور خودکار هماهنگ شود
                If ItemsSMS.ElementAt(i).@TarikhSMS > Now Then
                    ' Only SMS items whose TarikhSMS is still ahead of Now set NiazBeHamgamSazi.
                    ' Every item not removed is marked PakNashodeh either way.
                    My.Settings.NiazBeHamgamSazi = True
                    My.Settings.Save()
                End If
                ItemsSMS.ElementAt(i).@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh
            End If
        Next
        xDocSMS.Save(FileManKojast & "\SMS\SMS.xml")
        ItemsSMS = Nothing
        xDocSMS = Nothing

        'حذف تمام یادآوریهای ارسال نشده به گوگل کلندر
        Dim xDocGooCal As XDocument = XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Dim ItemsGooCal = From Item In xDocGooCal.Descendants(XName.Get("Item", "http://tempuri.org/GoogleCalendar.xsd"))
        c = ItemsGooCal.Count - 1
        For i As Integer = c To 0 Step -1
            ' Same backward walk as for SMS. Here every calendar item that is kept sets
            ' NiazBeHamgamSaziGoogleCalendar, whatever its date.
            If CDbl(ItemsGooCal.ElementAt(i).@Vazeyat) = TavabeGooCal.VazeyatYadaravriGoogle.HamahangSaziNashodeh Then
                ItemsGooCal.ElementAt(i).Remove()
            Else
                ItemsGooCal.ElementAt(i).@Vazeyat = TavabeGooCal.VazeyatYadaravriGoogle.PakNashodeh
                My.Settings.NiazBeHamgamSaziGoogleCalendar = True
                My.Settings.Save()
            End If
        Next
        xDocGooCal.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        ItemsGooCal = Nothing
        xDocGooCal = Nothing

        ' Looks for an open mini calendar window by its type name and refreshes only the first one
        ' found.
        If My.Settings.PinMinCal Then
            Dim MinCal As New wMinCal
            For Each DlgPanel_Window As Window In Application.Current.Windows
                If DlgPanel_Window.ToString.Contains("wMinCal") Then
                    MinCal = DlgPanel_Window
                    MinCal.RefreshMinCal()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like HazfTamamPayamHa but is limited by date. It removes reminders whose TarikhPayan
    ''' is past, and waiting-list entries whose time is past or whose reminder was removed here. It
    ''' handles only SMS items whose TarikhSMS is past and calendar items whose TarikhYadavari is
    ''' past. Stored text is converted to Date for each comparison with Now.
    ''' </summary>
    Private Sub HazfMonghazyShodeh()
        Dim xDocYadavary As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Dim Items = From Item In xDocYadavary.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) Where Item.Descendants(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")).Value < Now
        ' The alerts of the removed reminders go too, snoozed ones included: an alert left without
        ' its reminder makes the alert window throw when it falls due.
        Dim IDhaHazfShodeh = (From Item In Items Select Item.Descendants(XName.Get("ID", "http://tempuri.org/Yadavariha.xsd")).Value).ToList
        ' The IDs were copied to a list first because Items is a deferred query. After this Remove
        ' it would find nothing, and the waiting-list filter below would match no removed
        ' reminder.
        If Items.Count > 0 Then Items.Remove()
        xDocYadavary.Save(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Items = Nothing
        xDocYadavary = Nothing

        Dim xDocFehrestEntezar As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        ' An entry is removed if its ZamanYadavari has passed or if its IDYadavari belongs to one
        ' of the reminders just removed.
        Dim ItemsEntezar = From elm In xDocFehrestEntezar.Descendants(XName.Get("ItemEntezar", "http://tempuri.org/FehrestEntezar.xsd")) Where elm.@ZamanYadavari < Now OrElse IDhaHazfShodeh.Contains(elm.@IDYadavari)
        If ItemsEntezar.Count > 0 Then ItemsEntezar.Remove()
        xDocFehrestEntezar.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        ItemsEntezar = Nothing
        xDocFehrestEntezar = Nothing

        Dim xDocSMS As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
        Dim ItemsSMS = From Item In xDocSMS.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd")) Where Item.@TarikhSMS < Now
        Dim c As Integer = ItemsSMS.Count - 1
        ' Same backward walk as in HazfTamamPayamHa. ItemsSMS is re-evaluated with its date filter
        ' on each ElementAt, and removing index i shifts only later elements.
        For i As Integer = c To 0 Step -1
            If CDbl(ItemsSMS.ElementAt(i).@Vazeyat) = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh Then
                ItemsSMS.ElementAt(i).Remove()
            Else
                'اگر یادآوری هنوز سر زمان نرسیده باشد، پس لازم است پس از اتمام کار برنامه انها بطور خودکار هماهنگ شود
                If ItemsSMS.ElementAt(i).@TarikhSMS > Now Then
                    My.Settings.NiazBeHamgamSazi = True
                    My.Settings.Save()
                End If
                ItemsSMS.ElementAt(i).@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh
            End If
        Next
        xDocSMS.Save(FileManKojast & "\SMS\SMS.xml")
        ItemsSMS = Nothing
        xDocSMS = Nothing

        Dim xDocGooCal As XDocument = XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Dim ItemsGooCal = From Item In xDocGooCal.Descendants(XName.Get("Item", "http://tempuri.org/GoogleCalendar.xsd")) Where Item.@TarikhYadavari < Now
        c = ItemsGooCal.Count - 1
        ' Backward walk over the past calendar items, with the same ElementAt reasoning. Kept
        ' items are marked PakNashodeh and set the calendar sync flag.
        For i As Integer = c To 0 Step -1
            If CDbl(ItemsGooCal.ElementAt(i).@Vazeyat) = TavabeGooCal.VazeyatYadaravriGoogle.HamahangSaziNashodeh Then
                ItemsGooCal.ElementAt(i).Remove()
            Else
                ItemsGooCal.ElementAt(i).@Vazeyat = TavabeGooCal.VazeyatYadaravriGoogle.PakNashodeh
                My.Settings.NiazBeHamgamSaziGoogleCalendar = True
                My.Settings.Save()
            End If
        Next
        xDocGooCal.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        ItemsGooCal = Nothing
        xDocGooCal = Nothing

        ' Refreshes the pinned mini calendar window, if one is open, after the expired entries are
        ' gone.
        If My.Settings.PinMinCal Then
            Dim MinCal As New wMinCal
            For Each DlgPanel_Window As Window In Application.Current.Windows
                If DlgPanel_Window.ToString.Contains("wMinCal") Then
                    MinCal = DlgPanel_Window
                    MinCal.RefreshMinCal()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "توابع مربوط به فریم نمایش وضعیت های پیامک"

    Private Sub txtbBastan_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles txtbBastan.MouseDown
        ' Closes the SMS status popup.
        Vazeyat.IsOpen = False
    End Sub

    Private Sub txtbBastan_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtbBastan.MouseEnter
        ' Underlines the close text while the mouse is over it, as a link cue.
        txtbBastan.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBastan_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtbBastan.MouseLeave
        txtbBastan.TextDecorations = Nothing
    End Sub

    Private Sub txtbBeRoozAvari_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles txtbBeRoozAvari.MouseDown
        ' Tag holds the group ID stored by GerftanVazeyatSMS when the popup was filled.
        DaryaftAkharinVazeyatSMS(txtbBeRoozAvari.Tag)
    End Sub

    Private Sub txtbBeRoozAvari_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtbBeRoozAvari.MouseEnter
        txtbBeRoozAvari.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBeRoozAvari_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles txtbBeRoozAvari.MouseLeave
        txtbBeRoozAvari.TextDecorations = Nothing
    End Sub

#End Region

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles txtSearch.GotFocus
        ' Any previous text is cleared when the box gets focus. The list itself is not reloaded
        ' until a search runs.
        txtSearch.Text = Nothing
    End Sub

    ''' <summary>
    ''' The list is first filled only when the OnLoaded1 storyboard completes. Only then is a
    ''' MouseDown handler attached to grdSearch, an element inside txtSearch's template, so that
    ''' clicking it searches for the box's current text.
    ''' </summary>
    Private Sub ModireyatYadavariHa_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim stb As Storyboard = FindResource("OnLoaded1")
        If stb IsNot Nothing Then
            AddHandler stb.Completed, Sub()
                                          JostojooDarYadavariHa()
                                          AddHandler CType(txtSearch.Template.FindName("grdSearch", txtSearch), Grid).MouseDown, Sub(se, z)
                                                                                                                                     JostojooDarYadavariHa(txtSearch.Text)
                                                                                                                                 End Sub
                                      End Sub
        End If
    End Sub

#Region "توابع مربوط به رویدادهای اشیا داخلی کنترل"
    Private Sub btnBargasht_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBargasht.Click
        RaiseEvent BazgashtBeSabtPayamHa()
    End Sub

    Private Sub txtSearch_PreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.PreviewKeyDown
        ' Enter searches for the current text.
        If e.Key = Key.Enter Then
            JostojooDarYadavariHa(txtSearch.Text)
        Else
            ' A held Backspace, reported as a repeated key, clears the box at once and searches
            ' again with the cleared text.
            If e.Key = Key.Back AndAlso e.IsRepeat Then
                txtSearch.Text = Nothing
                JostojooDarYadavariHa(txtSearch.Text)
                e.Handled = True
            End If
            ' A Backspace or Delete that would leave the box empty clears it and searches again.
            ' That happens when the box holds at most one character or all of it is selected.
            ' Marking the key handled stops the TextBox from also editing the now-empty text.
            ' Example: text "a" plus Backspace gives an empty box and a fresh search.
            If e.Key = Key.Back Or e.Key = Key.Delete Then
                If txtSearch.Text.Length <= 1 Or txtSearch.SelectedText.Length = txtSearch.Text.Length Then
                    txtSearch.Text = Nothing
                    JostojooDarYadavariHa(txtSearch.Text)
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs) Handles txtSearch.TextChanged

    End Sub

    Private Sub btnHazfTamamYadavariHa_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazfTamamYadavariHa.Click
        ' The prompt defaults to No. On Yes everything is deleted and the list is reloaded with no
        ' filter.
        If MessageBox.Show("آیا از پاک کردن تمام یادآوری ها مطمئن هستید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = Windows.MessageBoxResult.Yes Then
            HazfTamamPayamHa()
            JostojooDarYadavariHa()
        End If
    End Sub

    Private Sub btnHazfMonghazyShodeh_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazfMonghazyShodeh.Click
        ' Uses the same confirmation text and No default as the delete-all button, then removes
        ' only the expired entries and reloads the unfiltered list.
        If MessageBox.Show("آیا از پاک کردن تمام یادآوری ها مطمئن هستید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = Windows.MessageBoxResult.Yes Then
            HazfMonghazyShodeh()
            JostojooDarYadavariHa()
        End If
    End Sub
#End Region

End Class
