' A WPF control that keeps an SMS list in an XML file under FileManKojast, shows it as a table and
' lets the user queue, send and delete messages. Every refresh reads the file again and passes its
' elements to XLinqToFlowDoc. That method turns each Item into a XAML table row, parses the markup
' with XamlReader and returns the FlowDocument shown in fdrPayamResan. The send and delete
' handlers change the file, save it, then refresh. No document is held between calls; the shared
' index only alternates row colours during one build.
Imports System.Xml
Imports System.Xml.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media

Partial Public Class PayamResan
    ''' <summary>
    ''' Shared by every instance of the control. EntekhabRang increments it once per data row, and
    ''' XLinqToFlowDoc sets it back to 0 after each build.
    ''' </summary>
    Private Shared index As Integer = 0
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub GerftanPayamHa()
        ' Every call reloads the file from disk, so the table always reflects the last saved
        ' state, including changes made by the dialogs this control opens.
        Dim k As XDocument = XDocument.Load(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")

        fdrPayamResan.Document = XLinqToFlowDoc(From elm In k.Descendants)

        k = Nothing
    End Sub

    ''' <summary>
    ''' q holds all elements of the file. Only Item elements in the PayamResan.xsd namespace become
    ''' rows, ordered by the text of TarikhErsal, highest first. Each Item gives five cells: text,
    ''' mobile number, formatted date, flash or normal, and the status description. The header rows
    ''' and the footer count are fixed markup around them.
    ''' </summary>
    Private Function XLinqToFlowDoc(ByVal q As IEnumerable(Of XElement)) As FlowDocument
        Dim xdoc As XElement = _
            <FlowDocument xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml" FontSize="14" FlowDirection="RightToLeft" Language="fa-IR">
                <Table BorderThickness="1" BorderBrush="Gainsboro">
                    <Table.Columns>
                        <TableColumn Width="1.8*"/>
                        <TableColumn Width="0.6*"/>
                        <TableColumn Width="*"/>
                        <TableColumn Width="0.5*"/>
                        <TableColumn Width="*"/>
                    </Table.Columns>
                    <TableRowGroup>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell TextAlignment="Center" ColumnSpan="5">
                                <Paragraph Margin="4">فهرست پیامک ها</Paragraph>
                            </TableCell>
                        </TableRow>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">متن پیامک</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">گیرنده</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">تاریخ - ساعت</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">نوع پیامک</Paragraph>
                            </TableCell>
                            <TableCell BorderThickness="1" BorderBrush="Gainsboro" TextAlignment="Center">
                                <Paragraph Margin="4">وضعیت</Paragraph>
                            </TableCell>
                        </TableRow>
                        <!-- Data rows -->
                        <%= From elm In q.Descendants(XName.Get("Item", "http://tempuri.org/PayamResan.xsd")).OrderByDescending(Function(m) m.@TarikhErsal) _
                            Select _
                            <TableRow xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation" Background=<%= EntekhabRang() %>>
                                <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                    <Paragraph Margin="1"><%= elm.@Matn %></Paragraph>
                                </TableCell>
                                <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                    <Paragraph Foreground="MidnightBlue" Margin="1"><%= elm.@Mobile %></Paragraph>
                                </TableCell>
                                <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                    <Paragraph Foreground="MidnightBlue" Margin="1"><%= NevshtanTarikh(elm.@TarikhErsal) %></Paragraph>
                                </TableCell>
                                <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                    <Paragraph Foreground="MidnightBlue" Margin="1"><%= IIf(elm.@Flash, "فلش", "عادی") %></Paragraph>
                                </TableCell>
                                <TableCell TextAlignment="Center" BorderThickness="1" BorderBrush="Gainsboro">
                                    <Paragraph Foreground="MidnightBlue" Margin="1"><%= TabdilBargashtySMSBeTozih(CInt(elm.@Vazeyat)) %></Paragraph>
                                </TableCell>
                            </TableRow> %>
                        <TableRow Background="Crimson" Foreground="White">
                            <TableCell TextAlignment="Center" ColumnSpan="5">
                                <Paragraph Margin="4"><%= String.Format("{0} {1}", "تعداد پیام های موجود :", q.Descendants(XName.Get("Item", "http://tempuri.org/PayamResan.xsd")).Count) %></Paragraph>
                            </TableCell>
                        </TableRow>
                    </TableRowGroup>
                </Table>
            </FlowDocument>

        ' The literal is serialised to XAML text and parsed back, so WPF builds real Table objects
        ' from it. An Item value that breaks the XAML makes XamlReader.Load throw.
        Dim xstr As String = xdoc.ToString
        Dim doc As FlowDocument = System.Windows.Markup.XamlReader.Load(New XmlTextReader(New IO.StringReader(xstr)))

        doc.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Segoe UI")
        ' Setting the column width to the page width keeps the FlowDocument in one column instead
        ' of several narrow ones.
        doc.ColumnWidth = doc.MaxPageWidth
        ' The reset runs only after the row query has been enumerated, so the next build again
        ' starts its first row at 1 (White).
        index = 0
        Return doc
    End Function

    ''' <summary>
    ''' Alternates row backgrounds. The first call after a reset gives index 1, which is odd, so
    ''' White. The second gives 2, so Transparent, and so on.
    ''' </summary>
    Private Function EntekhabRang() As String
        index += 1
        If (index Mod 2 = 0) Then
            Return "Transparent"
        Else
            Return "White"
        End If
    End Function
    ''' <summary>
    ''' v is the TarikhErsal attribute text. A missing attribute shows "-". Otherwise the text is
    ''' converted to Date with the current culture and passed to BargardandanTarikh.
    ''' </summary>
    Private Function NevshtanTarikh(ByVal v As Object) As Object
        Dim str As String
        Try
            If v IsNot Nothing Then

                Return BargardandanTarikh(CType(v, Date), True)
            Else
                Return "-"
            End If
        Catch ex As Exception
            str = v.ToString
            If str.Contains("ب.ظ") Then
                str = str.Replace("ب.ظ", "PM")
            Else
                str = str.Replace("ق.ظ", "AM")

            End If
            Return BargardandanTarikh(CDate(str), True)
        End Try
    End Function

    Private Sub txtMatnSMS_GotFocus(sender As Object, e As Windows.RoutedEventArgs) Handles txtMatnSMS.GotFocus
        ' Clears the placeholder text on focus so typing does not append to it. Any other text is
        ' kept.
        If txtMatnSMS.Text = "متن پیامک را وارد کنید ." Then
            txtMatnSMS.Text = Nothing

        End If
    End Sub

    Private Sub txtMatnSMS_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtMatnSMS.TextChanged
        ' Starts at -1. After PayamFarsi returns, its value is both the multiplier for the
        ' per-message length and the number shown in txtbTedadPayam.
        Dim TedadPayam As Integer = -1
        ' Empty text and the placeholder both clear the counters. Any exception raised while doing
        ' so is swallowed.
        If txtMatnSMS.Text = Nothing Or txtMatnSMS.Text = "متن پیامک را وارد کنید ." Then
            Try
                txtbTedadMandeh.Text = Nothing

                txtbTedadPayam.Text = Nothing
            Catch ex As Exception

            End Try
        Else

            If PayamFarsi(txtMatnSMS.Text, TedadPayam) Then

                ' The remaining count is the distance between the text length and the total
                ' capacity of TedadPayam messages. Math.Abs keeps it non-negative. For example,
                ' with 1 message and a per-message length of 160, a 100-character text shows 60.
                txtbTedadMandeh.Text = Math.Abs(Len(txtMatnSMS.Text) - (TedadPayam * My.Settings.ToolPayamFarsi))

            Else
                txtbTedadMandeh.Text = Math.Abs(Len(txtMatnSMS.Text) - (TedadPayam * My.Settings.ToolPayamLatin))
            End If
            txtbTedadPayam.Text = TedadPayam
            TedadPayam = 0

        End If
    End Sub

    Private Sub btnErsal_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnErsal.Click
        ' Nothing is written unless numbers have been chosen and real text, not the placeholder,
        ' was entered. The ErsalPayam dialog below still opens in either case.
        If Shomareh.ShomarehHayMobile.Count > 0 Then
            If Not txtMatnSMS.Text = Nothing AndAlso Not txtMatnSMS.Text = "متن پیامک را وارد کنید ." Then

                Dim k As XDocument = XDocument.Load(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")
                ' New items use the root element's namespace. The table only lists Items in the
                ' PayamResan.xsd namespace, so they appear only when the root is in that
                ' namespace.
                Dim ns As XNamespace = k.Root.Name.NamespaceName
                Dim root As XElement = k.Root
                ' One GUID is shared by every item of this click as IDDasteh, which ties the batch
                ' together. Each item also gets its own GUID as ID.
                Dim idDaseh As String = Guid.NewGuid.ToString
                For Each mobile As String In Shomareh.ShomarehHayMobile

                    Dim item As New XElement(ns + "Item")
                    item.Add(New XAttribute("ID", Guid.NewGuid.ToString))

                    item.Add(New XAttribute("Matn", txtMatnSMS.Text))
                    item.Add(New XAttribute("Mobile", mobile))
                    item.Add(New XAttribute("Flash", chFlash.IsChecked))
                    ' Items start with the ErsalNashodeh status, stored as its numeric value. They
                    ' carry no TarikhErsal here, so the date column shows "-" for them.
                    item.Add(New XAttribute("Vazeyat", CSByte(TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh)))
                    item.Add(New XAttribute("IDDasteh", idDaseh))

                    root.Add(item)


                Next
                k.Save(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")

                ns = Nothing
                root = Nothing
                k = Nothing
                idDaseh = Nothing


                ' After saving, the chosen numbers are cleared so the next send starts from an
                ' empty list.
                Shomareh.ShomarehHayMobile.Clear()
                Shomareh.AmadehSaziBarayEdit()

            End If

        End If


        Dim fen As New ErsalPayam

        ' The parent must be a Window or the CType cast throws. The dialog is modal, so the
        ' refresh below runs only after it closes.
        fen.Owner = CType(Me.Parent, Window)
        fen.ShowDialog()

        GerftanPayamHa()
    End Sub

    Private Sub PayamResan_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Sizes the message row to the layout height minus 115 pixels. LayoutRoot must be at least
        ' 115 pixels tall, because GridLength rejects negative sizes.
        rowPayam.Height = New GridLength(LayoutRoot.ActualHeight - 115, GridUnitType.Pixel)
        GerftanPayamHa()
    End Sub

    Private Sub btnEtelaatHesab_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnEtelaatHesab.Click
        Dim fen As New EtelaatHesab
        fen.Owner = CType(Me.Parent, Window)
        fen.ShowDialog()
    End Sub

    Private Sub btnDaryaftAkharinVazeyat_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnDaryaftAkharinVazeyat.Click
        Dim fen As New AkharinVazeyat
        fen.Owner = CType(Me.Parent, Window)
        ' ShowDialog returns a nullable Boolean. Only True triggers a refresh, while False or
        ' Nothing leaves the table as it is.
        If fen.ShowDialog Then
            GerftanPayamHa()
        End If
    End Sub

    Private Sub btnHazfErsalNashodeh_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnHazfErsalNashodeh.Click
        If MessageBox.Show("حذف پیام های ارسال نشده را تایید می کنید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign) = _
            Windows.MessageBoxResult.Yes Then
            Dim xdoc As XDocument = XDocument.Load(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")
            ' Compares the stored Vazeyat text with the numeric value of ErsalNashodeh, the same
            ' value btnErsal_Click writes. This matches only items that are still unsent.
            Dim qa = From elm In xdoc.Descendants(XName.Get("Item", "http://tempuri.org/PayamResan.xsd")) Where elm.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh

            ' Extensions.Remove takes a snapshot of the query before detaching, so removing
            ' matches while they are enumerated is allowed.
            qa.Remove()

            xdoc.Save(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")
            GerftanPayamHa()
        End If
    End Sub

    Private Sub btnHazfHameh_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnHazfHameh.Click
        ' The default button is No here, unlike the unsent-only delete, so pressing Enter keeps
        ' the messages.
        If MessageBox.Show("آیا واقعا می خواهید تمام پیام ها حذف شوند ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = _
         Windows.MessageBoxResult.Yes Then
            Dim xdoc As XDocument = XDocument.Load(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")
            ' Removes every Item in the PayamResan.xsd namespace, whatever its status. Other
            ' elements in the file are left in place.
            Dim qa = From x In xdoc.Descendants(XName.Get("Item", "http://tempuri.org/PayamResan.xsd"))

            qa.Remove()

            xdoc.Save(FileManKojast + "\Abzar\PayamResan\PayamResan.xml")
            GerftanPayamHa()
        End If
    End Sub
End Class
