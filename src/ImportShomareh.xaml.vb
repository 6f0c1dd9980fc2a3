' Imports contacts from an Excel XML Spreadsheet file into the phone book XML file under
' FileManKojast, and can also write a blank template in that format. On Loaded, GerftanGoroohHa
' fills cmbGorooh from the phone book's groups. btnOpenFile only puts the chosen path into
' txtAddress. btnOK passes that path and the selected group's Tag to ImportFromSpreadSheet, which
' turns the first worksheet's rows into ItemAshkhas objects. It then hands the list to
' SabtItemHayJadid, which appends them to the phone book file and saves it. The window sets
' DialogResult to True only after a successful import or a saved template.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shell
Imports Microsoft.Win32
Imports System.Xml.Linq
Imports System.IO
Imports System.Windows.Threading
Imports System.Net.Mail
Imports System.Windows.Markup
Imports <xmlns="urn:schemas-microsoft-com:office:spreadsheet">
Imports <xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet">
Imports <xmlns:x="urn:schemas-microsoft-com:office:excel">
Imports <xmlns:o="urn:schemas-microsoft-com:office:office">
Partial Public Class ImportShomareh
    Inherits System.Windows.Window


#Region "نگهداشت تنظیمات"

    ''' <summary>
    ''' The window needs no setup beyond its XAML, because the group list is filled later in the
    ''' Loaded handler.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "ورود شماره"
    ''' <summary>
    ''' Reads the file in one pass and keeps every row in memory before anything is written, so a
    ''' bad value in any row leaves the phone book unchanged. IDGorooh is Nothing when the "none"
    ''' entry is selected; otherwise it is the ID of the group that every imported contact joins.
    ''' </summary>
    Private Function ImportFromSpreadSheet(ByVal AddressFile As String, Optional IDGorooh As String = Nothing) As Boolean
        Try
            Dim x As XDocument
            ' DTD processing is ignored and no XmlResolver is set, so the spreadsheet file cannot
            ' pull in outside entities or files. Whitespace-only text is dropped. A missing path
            ' or malformed XML throws here and is shown by the Catch below.
            Using Reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(AddressFile, New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Ignore, .XmlResolver = Nothing, .IgnoreWhitespace = True})
                x = XDocument.Load(Reader)
            End Using

            ' The default namespace and the ss prefix both map to the spreadsheet URN, so this
            ' query also matches unprefixed Worksheet elements such as those in the template. Only
            ' the first worksheet in document order is read, and the template's second and third
            ' sheets are ignored.
            Dim WS = (From W In x...<ss:Worksheet>).FirstOrDefault

            ' A file with no worksheet returns False without a message, so the dialog stays open
            ' with no visible sign of the failure.
            If IsNothing(WS) Then
                x = Nothing
                Return False
            End If

            ' Collects every parsed contact so that SabtItemHayJadid can write them all in one
            ' load and save of the phone book.
            Dim AshkhasJadid As List(Of ItemAshkhas) = New List(Of ItemAshkhas)
            Dim i As Integer

            ' The Row elements include the header row, so four of them give MaxI = 3 and read data
            ' rows 1 to 3. The blank template has one Row, so MaxI is 0 and the loop does not run,
            ' which also keeps the progress division from seeing zero.
            Dim MaxI As Integer = WS...<ss:Table>...<ss:Row>.Count - 1

            ' Progress is shown on the window's taskbar button while rows are read and again while
            ' SabtItemHayJadid saves them.
            Me.TaskbarItemInfo.ProgressState = TaskbarItemProgressState.Normal
            For i = 1 To MaxI
                ' The value grows in steps of 50 / MaxI and reaches 50 on the last row. For
                ' example, with MaxI = 4 it goes 12.5, 25, 37.5, 50.
                Me.TaskbarItemInfo.ProgressValue = (i * 50) / MaxI
                ' ElementAt(i) takes the i-th Row element, not the row numbered i, so a blank row
                ' that the file leaves out is skipped. A row with no cells gives -1 here, so the
                ' inner loop is skipped and a contact holding only its new ID is still added.
                Dim NAsliTedadSotun As Integer = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.Count - 1

                ' Each row gets a fresh GUID, so importing the same file twice adds each person
                ' twice, with different IDs.
                Dim KasiKeMashghoolBeSabtAst As ItemAshkhas = New ItemAshkhas
                KasiKeMashghoolBeSabtAst.ID = Guid.NewGuid.ToString

                ' n holds the spreadsheet column of the current cell. It starts at 0 for each row,
                ' so a first cell without ss:Index is column 1.
                Dim n As Integer = 0
                ' jj is the position among the Cell elements that are present, which differs from
                ' the column number when the file leaves out empty cells.
                For jj As Integer = 0 To NAsliTedadSotun 'محاسبه واقعی تعداد سلول ها
                    ' A cell without ss:Index sits in the column after the previous cell. A cell
                    ' with ss:Index jumps to that column. Example: cells with no index, then
                    ' Index="4", then no index give n = 1, 4, 5. So the name, mobile and birth
                    ' date are read, and columns 2 and 3 are left unset. CInt throws on a
                    ' non-numeric index, and the Catch handles it.
                    If WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj).@ss:Index Is Nothing Then
                        n += 1
                    Else
                        n = CInt(WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj).@ss:Index)
                    End If

                    ' Column numbers 1 to 16 follow the order of the header cells in the template
                    ' written by ZakhirehQalebSheet. Any other column number is ignored.
                    Select Case n
                        Case 1 'نام
                            ' When a cell has no Data child, the Value of the empty sequence is
                            ' Nothing, so the property receives Nothing rather than an empty
                            ' string.
                            KasiKeMashghoolBeSabtAst.Nam = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 2 'نام خانوادگی
                            KasiKeMashghoolBeSabtAst.Famil = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 3 'نام مستعار
                            KasiKeMashghoolBeSabtAst.NamMostaar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 4 'موبایل
                            ' The mobile text goes through MobileMotabar before it is stored. All
                            ' other text columns are stored exactly as read.
                            KasiKeMashghoolBeSabtAst.Mobile = MobileMotabar(WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value)
                        Case 5 'تاریخ تولد
                            ' CDate throws on text it cannot read as a date; the catch below shows
                            ' that error and nothing is imported.
                            KasiKeMashghoolBeSabtAst.Tavalod = CDate(WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value)
                        Case 6 'ایمیل
                            KasiKeMashghoolBeSabtAst.Email = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 7 'وب سایت
                            KasiKeMashghoolBeSabtAst.Website = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 8 'شماره ثابت خانه
                            KasiKeMashghoolBeSabtAst.ShomarehSabetKhaneh = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value

                            ' A VB string compared with = Nothing is also true for "", so both a
                            ' missing and an empty value end up as "". New XAttribute in
                            ' SabtItemHayJadid throws on a Nothing value, and this keeps that from
                            ' happening for this field when its cell is present.
                            If KasiKeMashghoolBeSabtAst.ShomarehSabetKhaneh = Nothing Then
                                KasiKeMashghoolBeSabtAst.ShomarehSabetKhaneh = ""
                            End If

                        Case 9 'آدرس خانه
                            KasiKeMashghoolBeSabtAst.AddressKhaneh = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 10 'کد پستی خانه
                            KasiKeMashghoolBeSabtAst.CodePostiKhaneh = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 11 'محل کار
                            KasiKeMashghoolBeSabtAst.MahalKar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 12 'شغل
                            KasiKeMashghoolBeSabtAst.Shoghl = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 13 'شماره ثابت محل کار
                            KasiKeMashghoolBeSabtAst.ShomarehSabetKar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                            ' Same Nothing-to-"" replacement as the home phone, for the same
                            ' XAttribute reason.
                            If KasiKeMashghoolBeSabtAst.ShomarehSabetKar = Nothing Then
                                KasiKeMashghoolBeSabtAst.ShomarehSabetKar = ""
                            End If

                        Case 14 'شماره فکس محل کار
                            KasiKeMashghoolBeSabtAst.FaxKar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                            ' Same replacement for the fax column.
                            If KasiKeMashghoolBeSabtAst.FaxKar = Nothing Then
                                KasiKeMashghoolBeSabtAst.FaxKar = ""
                            End If
                        Case 15 'آدرس محل کار
                            KasiKeMashghoolBeSabtAst.AddressKar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                        Case 16 'کد پستی محل کار
                            KasiKeMashghoolBeSabtAst.CodePostiKar = WS...<ss:Table>...<ss:Row>.ElementAt(i)...<ss:Cell>.ElementAt(jj)...<ss:Data>.Value
                    End Select

                Next

                ' The contact is added even when none of its cells matched a column, as long as
                ' the Row element exists.
                AshkhasJadid.Add(KasiKeMashghoolBeSabtAst)

                NAsliTedadSotun = Nothing 'بازنشانی دیم و جم
                KasiKeMashghoolBeSabtAst = Nothing
                n = Nothing
            Next

            i = Nothing
            ' The group ID is passed through unchanged. A failed save returns False, and
            ' SabtItemHayJadid has already shown its own message.
            If Not SabtItemHayJadid(AshkhasJadid, IDGorooh) Then Return False
            AshkhasJadid.Clear()
        Catch ex As Exception

            ' Errors from loading or reading, including CInt and CDate failures, are shown as raw
            ' exception text. None of the rows are saved.
            MsgBox(ex.Message)
            Return False
        End Try

        ' False, which keeps the dialog open, comes from a file with no worksheet, an error shown
        ' above or a save that SabtItemHayJadid reported as failed.
        Return True
    End Function

    ''' <summary>
    ''' Loads the whole phone book XML, appends one Item element per contact under the first Ashkhas
    ''' element and, when a group ID is given, appends a matching ItemAza element to that group's
    ''' Aza element. The file is then saved back to the same path. It returns True only if the save
    ''' happened.
    ''' </summary>
    Private Function SabtItemHayJadid(iAshkhas As List(Of ItemAshkhas), Optional IDGorooh As String = Nothing) As Boolean
        ' The file is loaded fresh on each call, so the items are added to whatever is on disk at
        ' that moment.
        Dim x = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        ' New Item elements are created in the root element's namespace, so they carry the same
        ' namespace as the document root.
        Dim ns As XNamespace = x.Root.Name.NamespaceName

        ' New contacts are appended at the end of the first Ashkhas element. This lookup sits
        ' outside the Try, so an exception here propagates to ImportFromSpreadSheet's Catch
        ' instead of this method's message box.
        Dim AshkhasItems As XElement = x.Root.Elements("Ashkhas").FirstOrDefault

        Dim GoroohItem As IEnumerable(Of XElement) = Nothing
        If Not IDGorooh Is Nothing Then
            ' Finds the ItemGorooh whose IDGorooh attribute equals the given ID and takes its Aza
            ' children. The IDs in cmbGorooh come from this same file in GerftanGoroohHa. This
            ' lookup also sits outside the Try.
            GoroohItem = (From Gh As XElement In x.Root.Elements("Gorooh").FirstOrDefault.Elements("ItemGorooh") Where Gh.@IDGorooh = IDGorooh).FirstOrDefault.Elements("Aza")
        End If

        ' ii is used only for the progress value below.
        Dim ii As Integer = 1
        Try
            For Each kasiKeMAshghoolBeSabtAst As ItemAshkhas In iAshkhas
                ' Each contact becomes one Item element. Its attributes have the same names as the
                ' ItemAshkhas properties, including Aks, which the spreadsheet never fills.
                Dim XItem As XElement = New XElement(ns + "Item")
                XItem.Add(New XAttribute("ID", kasiKeMAshghoolBeSabtAst.ID))
                XItem.Add(New XAttribute("Nam", kasiKeMAshghoolBeSabtAst.Nam))
                XItem.Add(New XAttribute("Famil", kasiKeMAshghoolBeSabtAst.Famil))
                XItem.Add(New XAttribute("NamMostaar", kasiKeMAshghoolBeSabtAst.NamMostaar))
                XItem.Add(New XAttribute("Mobile", kasiKeMAshghoolBeSabtAst.Mobile))
                ' Tavalod is a Date, so XAttribute writes it in XML date-time form rather than in
                ' the text form it had in the spreadsheet.
                XItem.Add(New XAttribute("Tavalod", kasiKeMAshghoolBeSabtAst.Tavalod))
                XItem.Add(New XAttribute("Email", kasiKeMAshghoolBeSabtAst.Email))
                XItem.Add(New XAttribute("Website", kasiKeMAshghoolBeSabtAst.Website))
                XItem.Add(New XAttribute("Aks", kasiKeMAshghoolBeSabtAst.Aks))
                XItem.Add(New XAttribute("ShomarehSabetKhaneh", kasiKeMAshghoolBeSabtAst.ShomarehSabetKhaneh))
                XItem.Add(New XAttribute("AddressKhaneh", kasiKeMAshghoolBeSabtAst.AddressKhaneh))
                XItem.Add(New XAttribute("CodePostiKhaneh", kasiKeMAshghoolBeSabtAst.CodePostiKhaneh))
                XItem.Add(New XAttribute("MahalKar", kasiKeMAshghoolBeSabtAst.MahalKar))
                XItem.Add(New XAttribute("Shoghl", kasiKeMAshghoolBeSabtAst.Shoghl))
                XItem.Add(New XAttribute("ShomarehSabetKar", kasiKeMAshghoolBeSabtAst.ShomarehSabetKar))
                XItem.Add(New XAttribute("FaxKar", kasiKeMAshghoolBeSabtAst.FaxKar))
                XItem.Add(New XAttribute("AddressKar", kasiKeMAshghoolBeSabtAst.AddressKar))
                XItem.Add(New XAttribute("CodePostiKar", kasiKeMAshghoolBeSabtAst.CodePostiKar))

                ' The Item is added to the in-memory document only. Nothing reaches disk until the
                ' Save after the loop.
                AshkhasItems.Add(XItem)

                If Not IDGorooh Is Nothing Then
                    ' Membership is recorded by an ItemAza whose IDOzv equals the new Item's ID
                    ' attribute, which ties the contact to the group.
                    Dim XItemAza As XElement = New XElement("ItemAza")
                    XItemAza.Add(New XAttribute("IDOzv", kasiKeMAshghoolBeSabtAst.ID))
                    ' The ItemAza goes into the first Aza element of the chosen group.
                    GoroohItem.FirstOrDefault.Add(XItemAza)
                    XItemAza = Nothing
                End If

                ii += 1
                ' Progress here uses the count of the list, advancing by 50 / Count for each saved
                ' contact.
                TaskbarItemInfo.ProgressValue = (ii * 50) / iAshkhas.Count
            Next
            ' The file is saved only after every item has been added. Any exception in the loop
            ' skips the save, so the phone book on disk is left as it was and False is returned.
            x.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Catch ex As Exception

            ' The message is shown right-aligned with right-to-left reading, and the exception
            ' text is appended after a line break.
            MessageBox.Show("خطایی در ورود داده ها بوجود آماده است لطفا برای بررسی خطا متن زیر را برای ما ارسال کنید" & vbCr & ex.Message, "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
            Return False
        End Try

        GoroohItem = Nothing
        x = Nothing
        AshkhasItems = Nothing
        ns = Nothing

        Return True
    End Function
#End Region

#Region "شناسایی گروه ها"

    ''' <summary>
    ''' Rebuilds cmbGorooh from the first Gorooh element's ItemGorooh children. Each ComboBoxItem
    ''' shows NamGorooh and carries IDGorooh in Tag. A leading "none" entry has a Tag of Nothing,
    ''' and btnOK passes that Tag on as the group ID.
    ''' </summary>
    Private Sub GerftanGoroohHa()
        Dim x = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        ' Select gives one sequence of ItemGorooh elements per Gorooh element, and FirstOrDefault
        ' keeps only the first sequence.
        Dim Goroohha = (From G In x.Root.Elements("Gorooh") Select G.Elements("ItemGorooh")).FirstOrDefault

        ' Clearing first lets repeated calls replace the list instead of adding to it.
        cmbGorooh.Items.Clear()
        Dim ComboItem As ComboBoxItem = New ComboBoxItem
        ComboItem.Content = "هیچ کدام"
        ComboItem.Tag = Nothing
        cmbGorooh.Items.Add(ComboItem)
        For Each g As XElement In Goroohha
            ComboItem = New ComboBoxItem
            ComboItem.Content = g.@NamGorooh
            ComboItem.Tag = g.@IDGorooh
            cmbGorooh.Items.Add(ComboItem)
        Next

        ' Starts on the "none" entry, so an import adds no group membership unless the user picks
        ' a group.
        cmbGorooh.SelectedIndex = 0

        Goroohha = Nothing
        x = Nothing
    End Sub

#End Region

#Region "ذخیره قالب شماره ها"

    ''' <summary>
    ''' Asks for a path and writes an empty XML Spreadsheet workbook whose first sheet has only the
    ''' header row that ImportFromSpreadSheet expects.
    ''' </summary>
    Private Sub ZakhirehQalebSheet()
        Dim uSF As SaveFileDialog = New SaveFileDialog
        With uSF
            ' TaghirZaban(False) is called before the save dialog opens.
            TaghirZaban(False)
            .CheckPathExists = True
            .DefaultExt = ""
            .DereferenceLinks = True
            .FileName = ""
            .Filter = "XML files (*.xml)|*.xml"
            .Title = "ذخیره قالب شماره ها"
            .ValidateNames = True

            ' ShowDialog returns a nullable Boolean, and only an explicit confirmation compares
            ' equal to True.
            If .ShowDialog = True Then
                ' The mso-application instruction marks the file as an Excel XML Spreadsheet. The
                ' first Table has 16 columns, and its one Row holds headers with ss:Index 1 to 16
                ' in the order of ImportFromSpreadSheet's Select Case. Read back, it gives MaxI =
                ' 0 and imports nothing. Column styles give text, whole-number or date formats so
                ' that typed values keep a form the import can read.
                Dim ExD As XDocument = <?xml version="1.0"?>
                                       <?mso-application progid="Excel.Sheet"?>
                                       <Workbook xmlns:html="http://www.w3.org/TR/REC-html40">
                                           <DocumentProperties xmlns="urn:schemas-microsoft-com:office:office">
                                               <Author>Sydanex</Author>
                                               <LastAuthor>Sydanex</LastAuthor>
                                               <Created>2012-11-07T15:07:35Z</Created>
                                               <Version>14.00</Version>
                                           </DocumentProperties>
                                           <OfficeDocumentSettings xmlns="urn:schemas-microsoft-com:office:office">
                                               <AllowPNG/>
                                           </OfficeDocumentSettings>
                                           <ExcelWorkbook xmlns="urn:schemas-microsoft-com:office:excel">
                                               <WindowHeight>7740</WindowHeight>
                                               <WindowWidth>20400</WindowWidth>
                                               <WindowTopX>0</WindowTopX>
                                               <WindowTopY>60</WindowTopY>
                                               <ProtectStructure>False</ProtectStructure>
                                               <ProtectWindows>False</ProtectWindows>
                                           </ExcelWorkbook>
                                           <Styles>
                                               <Style ss:ID="Default" ss:Name="Normal">
                                                   <Alignment ss:Vertical="Bottom"/>
                                                   <Borders/>
                                                   <Font ss:FontName="Body Font" x:CharSet="178" x:Family="Swiss" ss:Size="11" ss:Color="#000000"/>
                                                   <Interior/>
                                                   <NumberFormat/>
                                                   <Protection/>
                                               </Style>
                                               <Style ss:ID="s62" ss:Name="Hyperlink">
                                                   <Font ss:FontName="Body Font" x:CharSet="178" x:Family="Swiss" ss:Size="11" ss:Color="#0000FF" ss:Underline="Single"/>
                                               </Style>
                                               <Style ss:ID="s63">
                                                   <NumberFormat ss:Format="@"/>
                                               </Style>
                                               <Style ss:ID="s64">
                                                   <NumberFormat ss:Format="0"/>
                                               </Style>
                                               <Style ss:ID="s65">
                                                   <NumberFormat ss:Format="[$-1020000]d\ mmmm\ yyyy;@"/>
                                               </Style>
                                               <Style ss:ID="s67" ss:Parent="s62">
                                                   <NumberFormat ss:Format="@"/>
                                               </Style>
                                           </Styles>
                                           <Worksheet ss:Name="ورقه1" ss:RightToLeft="1">
                                               <Table ss:ExpandedColumnCount="16" ss:ExpandedRowCount=<%= 1 %> x:FullColumns="1" x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
                                                   <Column ss:StyleID="s63" ss:AutoFitWidth="0" ss:Span="2"/>
                                                   <Column ss:Index="4" ss:StyleID="s64" ss:AutoFitWidth="0"/>
                                                   <Column ss:StyleID="s65" ss:Width="80.25"/>
                                                   <Column ss:StyleID="s63" ss:AutoFitWidth="0" ss:Span="1"/>
                                                   <Column ss:Index="8" ss:StyleID="s64" ss:AutoFitWidth="0"/>
                                                   <Column ss:StyleID="s63" ss:AutoFitWidth="0"/>
                                                   <Column ss:StyleID="s64" ss:AutoFitWidth="0"/>
                                                   <Column ss:StyleID="s63" ss:AutoFitWidth="0" ss:Span="1"/>
                                                   <Column ss:Index="13" ss:StyleID="s64" ss:AutoFitWidth="0" ss:Span="1"/>
                                                   <Column ss:Index="15" ss:StyleID="s63" ss:AutoFitWidth="0"/>
                                                   <Column ss:StyleID="s64" ss:AutoFitWidth="0"/>
                                                   <Row ss:AutoFitHeight="0">
                                                       <Cell ss:Index="1"><Data ss:Type="String">نام</Data></Cell>
                                                       <Cell ss:Index="2"><Data ss:Type="String">نام خانوادگی</Data></Cell>
                                                       <Cell ss:Index="3"><Data ss:Type="String">نام مستعار</Data></Cell>
                                                       <Cell ss:Index="4"><Data ss:Type="String">موبایل</Data></Cell>
                                                       <Cell ss:Index="5"><Data ss:Type="String">تاریخ تولد</Data></Cell>
                                                       <Cell ss:Index="6"><Data ss:Type="String">ایمیل</Data></Cell>
                                                       <Cell ss:Index="7"><Data ss:Type="String">وب سایت</Data></Cell>
                                                       <Cell ss:Index="8"><Data ss:Type="String">شماره ثابت خانه</Data></Cell>
                                                       <Cell ss:Index="9"><Data ss:Type="String">آدرس خانه</Data></Cell>
                                                       <Cell ss:Index="10"><Data ss:Type="String">کد پستی خانه</Data></Cell>
                                                       <Cell ss:Index="11"><Data ss:Type="String">محل کار</Data></Cell>
                                                       <Cell ss:Index="12"><Data ss:Type="String">شغل</Data></Cell>
                                                       <Cell ss:Index="13"><Data ss:Type="String">شماره ثابت محل کار</Data></Cell>
                                                       <Cell ss:Index="14"><Data ss:Type="String">شماره فکس محل کار</Data></Cell>
                                                       <Cell ss:Index="15"><Data ss:Type="String">آدرس محل کار</Data></Cell>
                                                       <Cell ss:Index="16"><Data ss:Type="String">کد پستی محل کار</Data></Cell>
                                                   </Row>
                                               </Table>
                                               <WorksheetOptions xmlns="urn:schemas-microsoft-com:office:excel">
                                                   <PageSetup>
                                                       <Header x:Margin="0.3"/>
                                                       <Footer x:Margin="0.3"/>
                                                       <PageMargins x:Bottom="0.75" x:Left="0.7" x:Right="0.7" x:Top="0.75"/>
                                                   </PageSetup>
                                                   <Unsynced/>
                                                   <Print>
                                                       <ValidPrinterInfo/>
                                                       <PaperSizeIndex>9</PaperSizeIndex>
                                                       <HorizontalResolution>600</HorizontalResolution>
                                                       <VerticalResolution>600</VerticalResolution>
                                                   </Print>
                                                   <Selected/>
                                                   <DisplayRightToLeft/>
                                                   <Panes>
                                                       <Pane>
                                                           <Number>3</Number>
                                                           <ActiveRow>1</ActiveRow>
                                                           <ActiveCol>15</ActiveCol>
                                                       </Pane>
                                                   </Panes>
                                                   <ProtectObjects>False</ProtectObjects>
                                                   <ProtectScenarios>False</ProtectScenarios>
                                               </WorksheetOptions>
                                           </Worksheet>
                                           <Worksheet ss:Name="ورقه2" ss:RightToLeft="1">
                                               <Table ss:ExpandedColumnCount="1" ss:ExpandedRowCount="1" x:FullColumns="1" x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
                                                   <Row ss:AutoFitHeight="0"/>
                                               </Table>
                                               <WorksheetOptions xmlns="urn:schemas-microsoft-com:office:excel">
                                                   <PageSetup>
                                                       <Header x:Margin="0.3"/>
                                                       <Footer x:Margin="0.3"/>
                                                       <PageMargins x:Bottom="0.75" x:Left="0.7" x:Right="0.7" x:Top="0.75"/>
                                                   </PageSetup>
                                                   <Unsynced/>
                                                   <DisplayRightToLeft/>
                                                   <ProtectObjects>False</ProtectObjects>
                                                   <ProtectScenarios>False</ProtectScenarios>
                                               </WorksheetOptions>
                                           </Worksheet>
                                           <Worksheet ss:Name="ورقه3" ss:RightToLeft="1">
                                               <Table ss:ExpandedColumnCount="1" ss:ExpandedRowCount="1" x:FullColumns="1" x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
                                                   <Row ss:AutoFitHeight="0"/>
                                               </Table>
                                               <WorksheetOptions xmlns="urn:schemas-microsoft-com:office:excel">
                                                   <PageSetup>
                                                       <Header x:Margin="0.3"/>
                                                       <Footer x:Margin="0.3"/>
                                                       <PageMargins x:Bottom="0.75" x:Left="0.7" x:Right="0.7" x:Top="0.75"/>
                                                   </PageSetup>
                                                   <Unsynced/>
                                                   <DisplayRightToLeft/>
                                                   <ProtectObjects>False</ProtectObjects>
                                                   <ProtectScenarios>False</ProtectScenarios>
                                               </WorksheetOptions>
                                           </Worksheet>
                                       </Workbook>
                ' Writes to the chosen path. Combined with the default save dialog settings, an
                ' existing file is replaced after the user confirms.
                ExD.Save(.FileName)
                ExD = Nothing
                ' TaghirZaban(True) runs here when the file was saved, and below when the dialog is
                ' cancelled.
                TaghirZaban(True)
                ' Setting DialogResult closes this window when it was opened with ShowDialog, so
                ' fetching the template also ends the import dialog.
                DialogResult = True
            Else
                TaghirZaban(True)
            End If

        End With
        uSF = Nothing
    End Sub


#End Region

#Region "کنترل کنش های جانبی"

    ''' <summary>
    ''' Only records the chosen path in txtAddress. Nothing is read until btnOK, and the user can
    ''' also type a path by hand.
    ''' </summary>
    Private Sub btnOpenFile_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnOpenFile.Click
        Dim uOF As OpenFileDialog = New OpenFileDialog
        With uOF
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = ""
            .DereferenceLinks = True
            .FileName = ""
            .Filter = "XML files (*.xml)|*.xml"
            .Title = "ورود فایل شماره ها"
            .ValidateNames = True
            If .ShowDialog = True Then
                txtAddress.Text = .FileName
            End If
        End With
        uOF = Nothing
    End Sub

    ''' <summary>
    ''' The group list is built once, when the window has loaded.
    ''' </summary>
    Private Sub ImportShomareh_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        GerftanGoroohHa()
    End Sub

    Private Sub btnDaryaftQaleb_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDaryaftQaleb.Click
        ' Saves the template. When the user confirms the save dialog, ZakhirehQalebSheet also
        ' closes this window through DialogResult.
        ZakhirehQalebSheet()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        ' The Tag of the selected ComboBoxItem is read late-bound and is Nothing for the "none"
        ' entry. An empty or wrong path makes the load inside ImportFromSpreadSheet throw, which
        ' is shown and returns False, so the dialog stays open for another try.
        If ImportFromSpreadSheet(txtAddress.Text, cmbGorooh.SelectedItem.tag) Then
            DialogResult = True
        End If
    End Sub


    ''' <summary>
    ''' F1 opens the help topic for importing data. Marking the event handled stops the key from
    ''' reaching the focused control.
    ''' </summary>
    Private Sub ImportShomareh_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Input.Key.F1 Then
            AvardanHelp("Topic_DaftarTelephone.htm#VoroodDadehHa")
            e.Handled = True
        End If
    End Sub

#End Region

End Class
