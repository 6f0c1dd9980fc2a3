' A WPF dialog for managing the groups of a phone book kept in an XML file. The XDocument is
' loaded when the window opens, and every change edits it in memory and then rewrites the whole
' file. Groups are ItemGorooh elements, and each one holds an Aza child whose ItemAza entries
' point to contact Item elements through IDOzv. Groups are listed twice: in lstGorooh for adding,
' renaming and deleting, and in cmbGorooh for choosing whose members lstAza shows.
' btnAfzoodanGorooh.Tag holding "edit" switches the add button into rename mode for the selected
' list item.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class ModireyatGoroohHa
    ''' <summary>
    ''' Shared by every method and by the AfzoodanAza dialog. It is set on Loaded and released on
    ''' Unloaded, so it is only valid while the window is shown.
    ''' </summary>
    Dim xmlDaftarTelephone As XDocument

    ''' <summary>
    ''' Rebuilds both group controls from the document, so callers use it to resync after renames
    ''' and deletes.
    ''' </summary>
    Private Sub GerftanGoroohHa()
        Dim qGoroohHa = From elm In xmlDaftarTelephone.Descendants("ItemGorooh")

        ' Clearing cmbGorooh drops its selection, which fires cmbGorooh_SelectionChanged with
        ' index -1 and empties lstAza.
        lstGorooh.Items.Clear()
        cmbGorooh.Items.Clear()

        For Each item In qGoroohHa
            Dim itm As New ListBoxItem
            itm.Content = item.@NamGorooh
            ' The group ID is kept in Tag so later lookups match on ID, not on the display name.
            itm.Tag = item.@IDGorooh
            lstGorooh.Items.Add(itm)

            'Afzoodan be cmbGorooh ham
            Dim itmCmb As New ComboBoxItem
            itmCmb.Content = item.@NamGorooh
            itmCmb.Tag = item.@IDGorooh
            cmbGorooh.Items.Add(itmCmb)
        Next

    End Sub

    ''' <summary>
    ''' Walks ItemAza upward, from ItemAza to Aza to ItemGorooh, to find the owning group, then
    ''' resolves each IDOzv to its contact Item.
    ''' </summary>
    Private Sub GerftanAzayGorooh(ByVal IDGorooh As String)

        Dim qAza = From elm In xmlDaftarTelephone.Descendants("ItemAza") _
            Where elm.Parent.Parent.@IDGorooh.ToString.Equals(IDGorooh)

        lstAza.Items.Clear()

        For Each item In qAza

            Dim qItem = From elm In xmlDaftarTelephone.Descendants("Item") _
            Where elm.@ID = item.@IDOzv

            Dim itm As New ListBoxItem
            ' The attribute axis on a query yields the value from its first match. A member with
            ' Nam "Ali" and Famil "Rezaei" shows as "Ali Rezaei".
            itm.Content = qItem.@Nam & " " & qItem.@Famil
            itm.Tag = qItem.@ID

            lstAza.Items.Add(itm)

        Next
    End Sub

    Private Sub AfzoodanGorooh(ByVal nam As String, ByVal gID As Guid)
        Dim eleGorooh As New XElement("ItemGorooh")
        eleGorooh.Add(New XAttribute("IDGorooh", gID.ToString))
        eleGorooh.Add(New XAttribute("NamGorooh", nam))

        ' Every new group gets an empty Aza container, because member lookups expect ItemAza to
        ' sit two levels below ItemGorooh.
        eleGorooh.Add(New XElement("Aza"))

        ' New groups go under the first Gorooh element in the document.
        Dim qGoroohHa = xmlDaftarTelephone.Descendants("Gorooh").FirstOrDefault
        qGoroohHa.Add(eleGorooh)

        xmlDaftarTelephone.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")

        'Nemayesh dar List
        Dim itm As New ListBoxItem
        itm.Content = nam
        itm.Tag = gID.ToString
        lstGorooh.Items.Add(itm)

        'Nemayesh dar cmbGorooh ha
        Dim itmCmb As New ComboBoxItem
        itmCmb.Content = nam
        itmCmb.Tag = gID.ToString
        cmbGorooh.Items.Add(itmCmb)
    End Sub

    ''' <summary>
    ''' Only the XML is renamed. The caller rebuilds the lists afterwards with GerftanGoroohHa.
    ''' </summary>
    Private Sub VirayeshGorooh(ByVal namJadid As String, ByVal ID As String)

        If lstGorooh.SelectedIndex = -1 Then Exit Sub

        Dim qGroohHa = (From item In xmlDaftarTelephone.Descendants("ItemGorooh") _
            Where item.@IDGorooh.ToString.Equals(ID)).FirstOrDefault

        qGroohHa.@NamGorooh = namJadid
        xmlDaftarTelephone.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
    End Sub

    Private Sub HazfGorooh(ByVal ID As String)

        If lstGorooh.SelectedIndex = -1 Then Exit Sub

        ' The prompt shows the display name of the selected group, while the deletion itself
        ' matches on the ID passed in.
        Dim msg As String = String.Format("{0} {1} {2}", "آیا مایل به حذف گروه", lstGorooh.SelectedItem.content, "هستید ؟")
        Dim msgres As MessageBoxResult = MessageBox.Show(msg, "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        If msgres = MessageBoxResult.Yes Then
            ' Leaves edit mode, so a pending rename cannot target the group being deleted.
            btnAfzoodanGorooh.Tag = Nothing
            txtNamGorooh.Text = ""
            txtNamGorooh.Focus()

            Dim qGorooh = (From item In xmlDaftarTelephone.Descendants("ItemGorooh") _
            Where item.@IDGorooh.ToString.Equals(ID)).FirstOrDefault
            ' Removing the ItemGorooh element also drops its Aza subtree, so the group's
            ' memberships disappear with it.
            qGorooh.Remove()
            xmlDaftarTelephone.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Else
            Exit Sub
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        DialogResult = True
    End Sub

    Private Sub ModireyatGoroohHa_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        xmlDaftarTelephone = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        GerftanGoroohHa()
    End Sub
    Private Sub ModireyatGoroohHa_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Input.Key.F1 Then
            AvardanHelp("Topic_DaftarTelephone.htm#modireyatgoroohha")
            e.Handled = True
            Exit Sub
        End If
    End Sub
    Private Sub ModireyatGoroohHa_Unloaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        xmlDaftarTelephone = Nothing
    End Sub

    Private Sub cmbGorooh_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbGorooh.SelectionChanged
        If cmbGorooh.SelectedIndex = -1 Then
            lstAza.Items.Clear()
        Else
            Dim itm As ComboBoxItem = cmbGorooh.SelectedItem
            ' The combo item's Tag holds the group ID set in GerftanGoroohHa or AfzoodanGorooh.
            GerftanAzayGorooh(itm.Tag.ToString)
        End If
    End Sub

    Private Sub txtNamGorooh_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtNamGorooh.GotFocus
        TaghirZaban(True)
    End Sub

    Private Sub btnAfzoodanGorooh_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAfzoodanGorooh.Click

        ' In Visual Basic an empty string compares equal to Nothing, so an empty name does
        ' nothing.
        If txtNamGorooh.Text = Nothing Then Exit Sub

        ' The "edit" flag is set by the rename entry points: the edit button, a double-click, or
        ' Enter in lstGorooh. Otherwise a new group with a fresh Guid is added.
        If btnAfzoodanGorooh.Tag = "edit" Then
            Dim itm As ListBoxItem = lstGorooh.SelectedItem
            VirayeshGorooh(txtNamGorooh.Text, itm.Tag)
            btnAfzoodanGorooh.Tag = Nothing
            GerftanGoroohHa()
        Else
            AfzoodanGorooh(txtNamGorooh.Text, Guid.NewGuid)
        End If
        txtNamGorooh.Text = Nothing

    End Sub

    ''' <summary>
    ''' Loads the selected name into the text box and arms edit mode. The next add click then
    ''' renames instead of adding.
    ''' </summary>
    Private Sub btnVirayeshGoroh_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnVirayeshGoroh.Click
        If lstGorooh.SelectedItems.Count = 0 Then Exit Sub

        Dim itm As ListBoxItem = lstGorooh.SelectedItem

        txtNamGorooh.Text = itm.Content
        txtNamGorooh.SelectAll()
        txtNamGorooh.Focus()
        btnAfzoodanGorooh.Tag = "edit"
    End Sub

    Private Sub btnHazfGorooh_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazfGorooh.Click
        If lstGorooh.SelectedItems.Count = 0 Then Exit Sub

        Dim itm As ListBoxItem = lstGorooh.SelectedItem

        HazfGorooh(itm.Tag)
        GerftanGoroohHa()
    End Sub

    Private Sub lstGorooh_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles lstGorooh.MouseDoubleClick
        If lstGorooh.SelectedItems.Count = 0 Then Exit Sub

        Dim itm As ListBoxItem = lstGorooh.SelectedItem

        txtNamGorooh.Text = itm.Content
        txtNamGorooh.SelectAll()
        txtNamGorooh.Focus()
        btnAfzoodanGorooh.Tag = "edit"
    End Sub

    Private Sub lstGorooh_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles lstGorooh.PreviewKeyDown

        If lstGorooh.SelectedItems.Count = 0 Then Exit Sub

        Dim itm As ListBoxItem = lstGorooh.SelectedItem

        ' Delete removes the selected group after confirmation. Enter starts a rename and is
        ' marked handled so it goes no further.
        Select Case e.Key
            Case Input.Key.Delete

                HazfGorooh(itm.Tag)
                GerftanGoroohHa()

            Case Input.Key.Enter

                txtNamGorooh.Text = itm.Content
                txtNamGorooh.SelectAll()
                txtNamGorooh.Focus()
                btnAfzoodanGorooh.Tag = "edit"
                e.Handled = True
        End Select

    End Sub

    Private Sub txtNamGorooh_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtNamGorooh.PreviewKeyDown
        If e.Key = Input.Key.Enter Then
            ' Enter runs the same logic as clicking the add button, so add and rename share one
            ' path.
            btnAfzoodanGorooh.RaiseEvent(New RoutedEventArgs(Button.ClickEvent))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the memberships selected in lstAza from the group chosen in cmbGorooh. The contact
    ''' Item elements themselves are left in place.
    ''' </summary>
    Private Sub HazfAza()

        If cmbGorooh.SelectedIndex = -1 Then Exit Sub
        If lstAza.SelectedItems.Count = 0 Then Exit Sub

        Dim msg As String = String.Format("{0} {1} {2}", "آیا مایل به حذف اعضای", "انتخابی", "هستید ؟")
        Dim msgres As MessageBoxResult = MessageBox.Show(msg, "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        If msgres = MessageBoxResult.Yes Then

            Dim qAzayGorooh = From item In xmlDaftarTelephone.Descendants("ItemAza") _
            Where item.Parent.Parent.@IDGorooh.ToString.Equals(cmbGorooh.SelectedItem.tag)

            For Each itm As ListBoxItem In lstAza.SelectedItems
                Dim qItm = From elm In qAzayGorooh _
                Where elm.@IDOzv = itm.Tag
                ' Each selected member's matching ItemAza elements are removed. The file is saved
                ' once, after the loop.
                qItm.Remove()
            Next
            xmlDaftarTelephone.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
            'Update kardan list
            GerftanAzayGorooh(cmbGorooh.SelectedItem.tag)
        Else
            Exit Sub
        End If

    End Sub

    Private Sub btnHazfAza_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazfAza.Click
        HazfAza()
    End Sub

    Private Sub lstAza_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles lstAza.PreviewKeyDown
        If lstAza.SelectedItems.Count = 0 Then Exit Sub

        If e.Key = Input.Key.Delete Then
            HazfAza()
        End If

    End Sub

    Private Sub btnAfzoodanAza_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAfzoodanAza.Click
        If cmbGorooh.SelectedIndex < 0 Then Exit Sub

        ' The dialog gets the same XDocument instance plus the chosen group ID. The member list is
        ' reloaded only when the dialog returns True.
        Dim wnd As New AfzoodanAza
        wnd.xml = xmlDaftarTelephone
        wnd.IDGorooh = cmbGorooh.SelectedItem.tag
        If wnd.ShowDialog = True Then

            GerftanAzayGorooh(cmbGorooh.SelectedItem.tag)
        End If
    End Sub

End Class
