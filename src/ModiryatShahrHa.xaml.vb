' Keeps a list of cities with their longitude and latitude in an XML file and lets the user add,
' edit or delete entries from a dialog. The file is read into a combo box: each item's content is
' the city name and its tag is "Tool:Arz", and an "add city" item tagged "new" comes last.
' Choosing an existing city fills the text boxes and disables the search grid. Choosing the "new"
' item enables a geocoding web lookup that can fill the boxes. Every add, edit or delete reloads
' the file from disk, changes it, saves it back and closes the dialog with DialogResult True.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Xml.Linq
Imports <xmlns="http://tempuri.org/ToolVaArzShahrha.xsd">
Partial Public Class ModiryatShahrHa

    Private Sub AvardanShahrHa()

        cmbShahr.SelectedIndex = -1
        cmbShahr.Items.Clear()

        Dim Doc = XDocument.Load(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
        ' The imported default XML namespace makes <Item> match elements in that namespace, so
        ' entries must carry it to be listed; they are sorted by name.
        Dim q = From c In Doc...<Item> Order By c.@NamShahr


        For Each Item In q

            Dim cbiItem As New ComboBoxItem

            cbiItem.Content = Item.@NamShahr
            ' Longitude comes first and latitude second, for example "51.4:35.7";
            ' cmbShahr_SelectionChanged splits the tag back in this order.
            cbiItem.Tag = Item.@Tool & ":" & Item.@Arz
            cmbShahr.Items.Add(cbiItem)


        Next

        Dim cbi1 As New ComboBoxItem
        cbi1.Content = "افزودن شهر ..."
        cbi1.Tag = "new"
        ' The "add" item is appended last and preselected, so the dialog opens in add mode;
        ' btnOK_Click treats the last index as this item.
        cbi1.IsSelected = True
        cmbShahr.Items.Add(cbi1)
        Doc = Nothing
        q = Nothing
        cbi1 = Nothing

    End Sub
    Private Sub Jostejoo(ByVal Search As String)

        Try

            ' The search text is escaped so spaces and Persian letters survive in the query
            ' string, and results are asked for in Persian.
            Dim req As WebRequest = WebRequest.Create("http://maps.googleapis.com/maps/api/geocode/xml?address=" & Uri.EscapeDataString(Search) & "&language=fa&sensor=false")
            Dim r As WebResponse = req.GetResponse()
            Dim str As Stream = r.GetResponseStream()
            Dim cDecoder As New StreamReader(str)
            Dim cDocument As New XmlDocument
            ' With no resolver, no external resources are fetched while the response is parsed.
            cDocument.XmlResolver = Nothing
            cDocument.LoadXml(cDecoder.ReadToEnd)
            ' The boxes are filled only when the status is OK, and SelectSingleNode takes the
            ' first result; any other status leaves the boxes unchanged with no message.
            If cDocument.SelectSingleNode("GeocodeResponse//status").InnerText = "OK" Then
                txtNamShahr.Text = cDocument.SelectSingleNode("GeocodeResponse//result//formatted_address").InnerText
                txtArz.Text = cDocument.SelectSingleNode("GeocodeResponse//result//geometry//location//lat").InnerText
                txtTool.Text = cDocument.SelectSingleNode("GeocodeResponse//result//geometry//location//lng").InnerText
            End If
            cDecoder.Close()
            r.Close()
            str.Dispose()
            cDecoder.Dispose()
            cDocument = Nothing
            req = Nothing

        Catch ex As Exception
            ' Any failure, whether network, parsing or a missing node, ends here with the same
            ' connection hint.
            MessageBox.Show("از برقراری ارتباط با اینترنت اطمینان حاصل نمائید و سپس دوباره سعی کنید .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        End Try
    End Sub
    Private Sub SabtShod()

        Dim Doc = XDocument.Load(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
        Dim q = From c In Doc...<Item> Where c.@NamShahr = txtNamShahr.Text

        ' The name must match exactly to count as a duplicate; a duplicate saves nothing and
        ' leaves the dialog open with no message.
        If q.Count <= 0 Then
            ' The new element takes the root's namespace so that the <Item> query in
            ' AvardanShahrHa finds it again.
            Dim ns As XNamespace = Doc.Root.Name.NamespaceName
            Dim xmlRoot = Doc.Root

            Dim xmlNewElement As New XElement(ns + "Item")
            xmlNewElement.Add(New XAttribute("NamShahr", txtNamShahr.Text))
            ' Parsing with invariant info means "." is the decimal point; a parse failure
            ' propagates to the catch in btnOK_Click, and nothing is saved.
            xmlNewElement.Add(New XAttribute("Tool", Double.Parse(txtTool.Text, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)))
            xmlNewElement.Add(New XAttribute("Arz", Double.Parse(txtArz.Text, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo)))
            xmlRoot.Add(xmlNewElement)
            Doc.Save(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
            ns = Nothing
            xmlRoot = Nothing
            Doc = Nothing
            Me.DialogResult = True
        Else
            Doc = Nothing
        End If

    End Sub
    Private Sub VirayeshShod(ByVal NamShahr As String)

        Dim Doc = XDocument.Load(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
        ' The entry is matched by its old name, taken from the combo item's content, so a changed
        ' name in txtNamShahr is a rename.
        Dim q = From c In Doc...<Item> Where c.@NamShahr = NamShahr

        ' If the entry is no longer in the file, nothing is saved and the dialog stays open.
        If q.Count > 0 Then
            Try

                ' A parse or save failure is shown, nothing is saved and the dialog stays open.
                ' The values are written with "." as the decimal point, as they are read.
                q(0).@Arz = Double.Parse(txtArz.Text, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo).ToString(Globalization.NumberFormatInfo.InvariantInfo)
                q(0).@Tool = Double.Parse(txtTool.Text, Globalization.NumberStyles.Any, Globalization.NumberFormatInfo.InvariantInfo).ToString(Globalization.NumberFormatInfo.InvariantInfo)
                q(0).@NamShahr = txtNamShahr.Text
                Doc.Save(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
                Doc = Nothing
                q = Nothing
                Me.DialogResult = True
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        Doc = Nothing
        q = Nothing

    End Sub
    Private Sub HazfShahr(ByVal NamShahr As String)

        ' No is the default button, so pressing Enter does not delete.
        If MessageBox.Show("آیا مایل به حذف شهر انتخابی هستید؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.No Then Exit Sub

        Dim Doc = XDocument.Load(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
        Dim q = From c In Doc...<Item> Where c.@NamShahr = NamShahr
        If q.Count > 0 Then
            Try

                ' Only the first entry with this name is removed; a failure is swallowed and the
                ' dialog stays open.
                q.FirstOrDefault.Remove()
                Doc.Save(FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml")
                Doc = Nothing
                q = Nothing
                Me.DialogResult = True
            Catch ex As Exception

            End Try
        End If
        Doc = Nothing
        q = Nothing

    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click

        ' An empty box equals Nothing in a VB string comparison, so all three boxes must hold
        ' text.
        If txtArz.Text = Nothing Or txtTool.Text = Nothing Or txtNamShahr.Text = Nothing Then Exit Sub
        If cmbShahr.SelectedIndex = -1 Then Exit Sub
        Try
            ' The last index is always the "add" item built in AvardanShahrHa, so it adds; any
            ' other item is edited.
            If cmbShahr.SelectedIndex = cmbShahr.Items.Count - 1 Then
                SabtShod()
            Else
                VirayeshShod(cmbShahr.SelectedItem.content)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub btnLaghv_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLaghv.Click
        ' Setting DialogResult closes the dialog, and the file is left untouched.
        Me.DialogResult = False
    End Sub
    Private Sub btnJostejoo_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnJostejoo.Click
        If txtJostejoo.Text = Nothing Then Exit Sub
        Jostejoo(txtJostejoo.Text)

    End Sub
    Private Sub txtArz_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtArz.GotFocus
        txtArz.SelectAll()
    End Sub
    Private Sub txtArz_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtArz.PreviewKeyDown


        ' Back, Delete, minus, Tab, the numpad decimal key and digits pass; every other key is
        ' marked handled and never reaches the box.
        If e.Key <> Input.Key.Back And e.Key <> Input.Key.Delete And e.Key <> Key.OemMinus And e.Key <> Input.Key.Tab Then
            If e.Key <> Key.Decimal Then
                If IsNumberKey(e.Key) = False Then
                    e.Handled = True
                End If
            End If
        End If

    End Sub
    Private Sub txtTool_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtTool.GotFocus
        txtTool.SelectAll()
    End Sub
    Private Sub txtTool_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtTool.PreviewKeyDown

        If e.Key <> Input.Key.Back And e.Key <> Input.Key.Delete And e.Key <> Key.OemMinus And e.Key <> Input.Key.Tab Then
            If e.Key <> Key.Decimal Then
                If IsNumberKey(e.Key) = False Then
                    e.Handled = True
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Relies on D0 to D9 and NumPad0 to NumPad9 being contiguous in the Key enum: Key.D5 returns
    ''' True, Key.A falls outside both ranges and returns False.
    ''' </summary>
    Private Function IsNumberKey(ByVal inKey As System.Windows.Input.Key) As Boolean

        If inKey < Input.Key.D0 OrElse inKey > Input.Key.D9 Then
            If inKey < Input.Key.NumPad0 OrElse inKey > Input.Key.NumPad9 Then
                Return False
            End If
        End If
        Return True
    End Function
    Private Sub txtNamShahr_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtNamShahr.GotFocus
        txtNamShahr.SelectAll()

    End Sub
    Private Sub btnHazfShahr_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazfShahr.Click
        ' Nothing is deleted when no item is selected or the "add" item is selected.
        If cmbShahr.SelectedIndex > -1 Then
            If Not cmbShahr.SelectedItem.tag = "new" Then
                HazfShahr(cmbShahr.SelectedItem.content)
            End If
        End If
    End Sub
    Private Sub cmbShahr_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbShahr.SelectionChanged

        ' The "new" item enables the search; for a stored city, a tag of "51.4:35.7" puts 51.4 in
        ' txtTool and 35.7 in txtArz.
        If cmbShahr.SelectedItem.tag = "new" Then
            grdJostojoo.IsEnabled = True
        Else
            grdJostojoo.IsEnabled = False
            txtNamShahr.Text = cmbShahr.SelectedItem.content
            Dim vsar = Split(cmbShahr.SelectedItem.tag, ":")
            txtTool.Text = vsar(0)
            txtArz.Text = vsar(1)
            vsar = Nothing
        End If


    End Sub
    Private Sub ModiryatShahrHa_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The list is built only once, when the window loads; after an add, edit or delete the
        ' dialog closes.
        AvardanShahrHa()
    End Sub
    Private Sub ModiryatShahrHa_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        ' F1 opens the help page at this dialog's section and is marked handled so it goes no
        ' further.
        If e.Key = Input.Key.F1 Then
            AvardanHelp("Topic_OwghatSharee.htm#ModireyatSharHa")
            e.Handled = True
        End If

    End Sub
End Class
