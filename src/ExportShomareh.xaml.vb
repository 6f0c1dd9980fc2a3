Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml
Imports System.Xml.Linq
Imports <xmlns="urn:schemas-microsoft-com:office:spreadsheet">
Imports <xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet">

Partial Public Class ExportShomareh : Inherits System.Windows.Window
    ''' <summary>
    ''' Builds an Excel XML spreadsheet from the saved contact list and writes it to the path the
    ''' user picks. Each Item becomes one Row, sorted by its Famil attribute, below a fixed header
    ''' row of sixteen titles. Optional values go through IIf, which yields Nothing for an absent or
    ''' empty field. Embedding Nothing in an XML literal adds no element, so that cell is simply
    ''' left out. Every data cell carries ss:Index, so later cells still land in their own column.
    ''' For example, with no Email, cell 6 is skipped and the website cell still says ss:Index 7.
    ''' </summary>
    Private Sub ExportToSpreadSheet()
        ' The WPF SaveFileDialog from Microsoft.Win32 only collects a path and never writes
        ' anything itself. Its FileName, read after ShowDialog returns True, is the full path that
        ' the workbook is saved to.
        Dim dlg As New Microsoft.Win32.SaveFileDialog
        ' This holds the dialog's outcome, which is read exactly once by the If below to choose
        ' between the export branch and the cancel branch.
        Dim result As Nullable(Of Boolean)
        ' The entire export, including loading the contacts and saving the workbook, sits inside
        ' this With block. That is why the Save call further down can use .FileName to reach the
        ' path this dialog returned.
        With dlg
            ' The False call is made before the dialog opens. The matching TaghirZaban(True)
            ' further down runs when a file was chosen and saved, and when the dialog is cancelled.
            TaghirZaban(False)
            ' The dialog rejects a path whose folder does not exist. So when it returns True, the
            ' directory part of FileName already exists by the time Save runs.
            .CheckPathExists = True
            ' No default extension is set. The xml filter below is the only thing that points the
            ' user toward an .xml name.
            .DefaultExt = ""
            ' With link dereferencing on, picking a shortcut returns the path of its target rather
            ' than the shortcut file. The workbook is then saved to that target path.
            .DereferenceLinks = True
            ' An empty FileName opens the dialog with no suggested name. On every export the user
            ' starts from a blank name box rather than the previous choice.
            .FileName = ""
            ' The filter string pairs a label with a pattern, separated by a bar, and this single
            ' pair shows only .xml files. The saved workbook is plain XML, and its mso-application
            ' processing instruction lets Windows open it with Excel despite the .xml extension.
            .Filter = "XML files (*.xml)|*.xml"
            ' The title is Persian, matching the Persian header row and the right-to-left
            ' worksheets this method writes.
            .Title = "دریافت خروجی فایل اکسل"
            ' Name validation makes the dialog itself refuse file names with invalid characters. A
            ' name that comes back from it can be passed straight to XDocument.Save.
            .ValidateNames = True
            ' ShowDialog blocks until the user confirms or cancels. Nothing below runs while the
            ' dialog is open, so TaghirZaban(False) stays in effect for the dialog's whole
            ' lifetime.
            result = .ShowDialog
            ' ShowDialog returns a Nullable(Of Boolean). Cancel gives False and Nothing also
            ' counts as False here, so nothing is read or written unless the user picked a file.
            If result Then
                ' The contact file is read fresh on every export, so the sheet reflects what is
                ' saved on disk at this moment.
                Dim xdoc As XDocument = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
                ' The query is lazy, so it runs twice: once for Count in the header row total and
                ' again when the rows are embedded. The source root must contain an Ashkhas
                ' element. Without one, FirstOrDefault returns Nothing and the Elements call on it
                ' throws.
                Dim result1 = From x In xdoc.Root.Elements("Ashkhas").FirstOrDefault.Elements("Item")
                              Order By x.@Famil
                              Select <Row xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet"
                                         xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                                         ss:AutoFitHeight="0">
                                         <Cell ss:Index="1">
                                             <Data ss:Type="String"><%= x.@Nam %></Data>
                                         </Cell>
                                         <Cell ss:Index="2">
                                             <Data ss:Type="String"><%= x.@Famil %></Data>
                                         </Cell>
                                         <Cell ss:Index="3">
                                             <Data ss:Type="String"><%= x.@NamMostaar %></Data>
                                         </Cell>
                                         <Cell ss:Index="4">
                                             <Data ss:Type="String"><%= x.@Mobile %></Data>
                                         </Cell>
                                         <%= IIf(CDate(x.@Tavalod) = Date.MinValue, Nothing,
                                             <Cell xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet"
                                                 xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                                                 ss:Index="5">
                                                 <Data ss:Type="DateTime"><%= CDate(x.@Tavalod) %></Data>
                                             </Cell>) %>
                                         <%= IIf(x.@Email = Nothing, Nothing,
                                             <Cell xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet"
                                                 xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                                                 ss:Index="6"
                                                 ss:StyleID="s67"
                                                 ss:HRef=<%= "mailto:" & x.@Email %>>
                                                 <Data ss:Type="String"><%= x.@Email %></Data>
                                             </Cell>) %>
                                         <%= IIf(x.@Website = Nothing, Nothing,
                                             <Cell xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet"
                                                 xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                                                 ss:Index="7"
                                                 ss:StyleID="s67"
                                                 ss:HRef=<%= "http://" & x.@Website %>>
                                                 <Data ss:Type="String"><%= x.@Website %></Data>
                                             </Cell>) %>
                                         <%= IIf(x.@ShomarehSabetKhaneh = Nothing, Nothing,
                                             <Cell ss:Index="8">
                                                 <Data ss:Type="Number"><%= x.@ShomarehSabetKhaneh %></Data>
                                             </Cell>) %>
                                         <Cell ss:Index="9">
                                             <Data ss:Type="String"><%= x.@AddressKhaneh %></Data>
                                         </Cell>
                                         <%= IIf(x.@CodePostiKhaneh = Nothing, Nothing,
                                             <Cell ss:Index="10">
                                                 <Data ss:Type="Number"><%= x.@CodePostiKhaneh %></Data>
                                             </Cell>) %>
                                         <Cell ss:Index="11">
                                             <Data ss:Type="String"><%= x.@MahalKar %></Data>
                                         </Cell>
                                         <Cell ss:Index="12">
                                             <Data ss:Type="String"><%= x.@Shoghl %></Data>
                                         </Cell>
                                         <%= IIf(x.@ShomarehSabetKar = Nothing, Nothing,
                                             <Cell ss:Index="13">
                                                 <Data ss:Type="Number"><%= x.@ShomarehSabetKar %></Data>
                                             </Cell>) %>
                                         <%= IIf(x.@FaxKar = Nothing, Nothing,
                                             <Cell ss:Index="14">
                                                 <Data ss:Type="Number"><%= x.@FaxKar %></Data>
                                             </Cell>) %>
                                         <Cell ss:Index="15">
                                             <Data ss:Type="String"><%= x.@AddressKar %></Data>
                                         </Cell>
                                         <%= IIf(x.@CodePostiKar = Nothing, Nothing,
                                             <Cell ss:Index="16">
                                                 <Data ss:Type="Number"><%= x.@CodePostiKar %></Data>
                                             </Cell>) %>
                                     </Row>
                ' ExpandedColumnCount of 16 matches the highest ss:Index used in a row.
                ' ExpandedRowCount is the contact count plus one for the header row. For example,
                ' 40 contacts give 41. Both must cover every row and cell written, or Excel
                ' refuses the file.
                Dim xdoc2 As XDocument = <?xml version="1.0"?>
                            <?mso-application progid="Excel.Sheet"?>
                            <Workbook xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                                      xmlns:o="urn:schemas-microsoft-com:office:office"
                                      xmlns:x="urn:schemas-microsoft-com:office:excel"
                                      xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet"
                                      xmlns:html="http://www.w3.org/TR/REC-html40">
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
                                    <Table ss:ExpandedColumnCount="16" ss:ExpandedRowCount=<%= result1.Count + 1 %> x:FullColumns="1"
                                           x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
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
                                            <Cell>
                                                <Data ss:Type="String">نام</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">نام خانوادگی</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">نام مستعار</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">موبایل</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">تاریخ تولد</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">ایمیل</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">وب سایت</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">شماره ثابت خانه</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">آدرس خانه</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">کد پستی خانه</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">محل کار</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">شغل</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">شماره ثابت محل کار</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">شماره فکس محل کار</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">آدرس محل کار</Data>
                                            </Cell>
                                            <Cell>
                                                <Data ss:Type="String">کد پستی محل کار</Data>
                                            </Cell>
                                        </Row>
                                        <%= result1 %>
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
                                    <Table ss:ExpandedColumnCount="1" ss:ExpandedRowCount="1" x:FullColumns="1"
                                           x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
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
                                    <Table ss:ExpandedColumnCount="1" ss:ExpandedRowCount="1" x:FullColumns="1"
                                           x:FullRows="1" ss:DefaultColumnWidth="54" ss:DefaultRowHeight="14.25">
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
                ' The whole workbook is built in memory before this single write. A failure in the
                ' query or a date conversion therefore leaves any existing file untouched. The
                ' dialog asks before overwriting by default.
                xdoc2.Save(.FileName)
                ' This drops the only local reference to the in-memory workbook once it has been
                ' written to disk. The saved file does not depend on this object any longer.
                xdoc2 = Nothing
                ' This restores the state that TaghirZaban(False) changed before the dialog, and
                ' it runs before DialogResult closes the window. An exception from loading the
                ' contacts, running the query or saving leaves the method before this call is
                ' reached.
                TaghirZaban(True)
                ' Setting DialogResult closes this window and reports success to the caller. It is
                ' valid only when the window was opened with ShowDialog.
                DialogResult = True
            Else
                ' On cancel, no file is read or written, and DialogResult is not set. The window
                ' therefore stays open, and the user can press OK again to retry the export.
                TaghirZaban(True)
            End If
        End With
        ' The dialog reference is cleared only after the With block ends, because every line
        ' inside the block reads from dlg.
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' Handles connects this method to btnOK's Click event. The whole export, from the dialog
    ''' through loading the contact file to saving the workbook, runs synchronously on the UI
    ''' thread, so the window does not respond until it finishes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        ' On a successful save, ExportToSpreadSheet sets DialogResult and this window closes. On
        ' cancel, the call returns with the window still open.
        ExportToSpreadSheet()
    End Sub
End Class
