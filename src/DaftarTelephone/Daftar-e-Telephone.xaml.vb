' Shows phone entries from an XML file that the "xmlDP" XmlDataProvider binds to the list. Add and
' edit open a dialog and then refresh the provider. Delete and group-membership changes load the
' file with LINQ to XML, change it and save it at once. Search builds a filtered document in
' memory and loads it into the provider's own XmlDocument, so the list shows that subset until the
' next Refresh re-reads the file. The code shares the file path FileManKojast &
' "\DaftarTelephone\DaftarTelephone.xml", the provider, and the first selected list item, which is
' treated as the current person.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports System.IO
Imports System.Text
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Public Class Daftar_e_Telephone
    ''' <summary>
    ''' Passes Guid.Empty as the dialog's ID, where VirayeshShomareh passes an existing item's ID.
    ''' Only a True dialog result clears the search and refreshes.
    ''' </summary>
    Private Sub AfzoodanShomareh()
        Dim Teleph As New SabtVaVirayeshTelephone With {.ID = Guid.Empty}
        If Teleph.ShowDialog Then
            txtSearch.Text = Nothing
            txtSearch.Focus()
            ' Refresh reloads from Source, which also drops any filtered content that
            ' JostojooShomareh loaded into the provider's document.
            Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
            xdp.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Only SelectedItems(0) is edited even when several rows are selected. Its ID attribute must
    ''' parse as a Guid or the Guid constructor throws.
    ''' </summary>
    Private Sub VirayeshShomareh()
        If lvDaftar.SelectedIndex > -1 Then
            Dim xmlELem As XmlElement = CType(lvDaftar.SelectedItems(0), XmlElement)
            Dim Teleph As New SabtVaVirayeshTelephone With {.ID = New Guid(xmlELem.GetAttribute("ID"))}
            If Teleph.ShowDialog Then
                txtSearch.Text = Nothing
                txtSearch.Focus()
                Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
                xdp.Refresh()
            End If
        End If
    End Sub
    Private Sub HazfShomareh()
        If lvDaftar.SelectedIndex > -1 Then
            ' Deletion stops unless the user confirms. The dialog defaults to No and uses
            ' right-to-left layout.
            If MessageBox.Show("آیا مایل به حذف شماره های انتخابی هستید؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.No Then Exit Sub
            Dim xdocu As XDocument
            xdocu = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
            ' The file is loaded once, every selected entry is removed from that one copy, and it
            ' is saved once after the loop.
            For Each xmlElm As XmlElement In lvDaftar.SelectedItems
                xdocu.Descendants("Item").Where(Function(item) item.Attribute("ID").Value = xmlElm.GetAttribute("ID")).FirstOrDefault.Remove()
                ' Also removes every ItemAza membership row that points at the deleted ID, so no
                ' group keeps a reference to a person who no longer exists.
                xdocu.Descendants("ItemAza").Where(Function(elm) elm.Attribute("IDOzv").Value = xmlElm.GetAttribute("ID")).Remove()
            Next
            xdocu.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")

            txtSearch.Text = Nothing
            txtSearch.Focus()

            Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
            xdp.Refresh()
            xdocu = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Matches with String.Contains, which is ordinal and case-sensitive, against each listed
    ''' attribute. The last clause also tests "Nam Famil" joined by a space, so a query spanning
    ''' both parts matches, e.g. Nam "Ali" and Famil "Karimi" match "Ali Kar". An empty search
    ''' matches every item because Contains("") is True, so the whole list comes back sorted by
    ''' Famil.
    ''' </summary>
    Private Sub JostojooShomareh(search As String)
        Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
        Dim xdocu As XDocument = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim itm = From elm In xdocu.Descendants("Item")
                  Where elm.Attribute("AddressKar").Value.Contains(search) = True _
                      Or elm.Attribute("AddressKhaneh").Value.Contains(search) = True _
                      Or elm.Attribute("CodePostiKar").Value.Contains(search) = True _
                      Or elm.Attribute("CodePostiKhaneh").Value.Contains(search) = True _
                      Or elm.Attribute("Email").Value.Contains(search) = True _
                      Or elm.Attribute("Famil").Value.Contains(search) = True _
                      Or elm.Attribute("FaxKar").Value.Contains(search) = True _
                      Or elm.Attribute("MahalKar").Value.Contains(search) = True _
                      Or elm.Attribute("Mobile").Value.Contains(search) = True _
                      Or elm.Attribute("Nam").Value.Contains(search) = True _
                      Or elm.Attribute("NamMostaar").Value.Contains(search) = True _
                      Or elm.Attribute("Shoghl").Value.Contains(search) = True _
                      Or elm.Attribute("ShomarehSabetKar").Value.Contains(search) = True _
                      Or elm.Attribute("ShomarehSabetKhaneh").Value.Contains(search) = True _
                      Or elm.Attribute("Website").Value.Contains(search) = True _
                      Or (elm.Attribute("Nam").Value & " " & elm.Attribute("Famil").Value).Contains(search) = True
                  Order By elm.Attribute("Famil").Value Select elm
        ' The matches are placed under DaftarTelephone/Ashkhas. Because they already have a parent
        ' in xdocu, LINQ to XML adds copies, and the loaded file stays untouched.
        Dim xdo As New XDocument(
           New XDeclaration("1.0", "utf-8", Nothing),
           New XElement("DaftarTelephone", New List(Of XAttribute)(),
           New XElement("Ashkhas", itm)))
        ' Writes the document without its declaration and fills the provider's existing
        ' XmlDocument with LoadXml. Source is not reassigned, so the bound list shows only the
        ' matches and nothing is written to disk.
        Dim stringWriter As New StringBuilder()
        Dim xmlWriterSettings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True}
        Using writer As XmlWriter = XmlWriter.Create(stringWriter, xmlWriterSettings)
            xdo.WriteTo(writer)
        End Using
        xdp.Document.LoadXml(stringWriter.ToString)
        itm = Nothing
        xdo = Nothing
        stringWriter = Nothing
        xmlWriterSettings = Nothing
        xdocu = Nothing
    End Sub
    ''' <summary>
    ''' Each matching ItemAza sits two levels below the element that carries IDGorooh (ItemAza -&gt;
    ''' Aza -&gt; group). The collection gets one entry per matching row, so duplicate rows give
    ''' duplicate IDs.
    ''' </summary>
    Private Function OzvyatDarGorooh(xml As XDocument, IDShakhs As String) As StringCollection
        Dim Col As StringCollection = New StringCollection
        Dim IDGorooh = From elm In xml.Descendants("ItemAza")
                       Where elm.Attribute("IDOzv").Value = IDShakhs
        For Each elm In IDGorooh
            Col.Add(elm.Parent.Parent.Attribute("IDGorooh").Value.ToString)
        Next
        IDGorooh = Nothing
        Return Col
    End Function
    ''' <summary>
    ''' Appends the new membership row under the first Aza whose parent has this IDGorooh, then
    ''' saves the whole document to the file at once.
    ''' </summary>
    Private Sub AfzoodanBeGorooh(xml As XDocument, IDGorooh As String, IDShakhs As String)
        Dim elm As XElement = New XElement("ItemAza")
        elm.Add(New XAttribute("IDOzv", IDShakhs))
        Dim qAza = From ez In xml.Descendants("Aza")
                  Where ez.Parent.Attribute("IDGorooh").Value = IDGorooh
        Dim elmAza As XElement = qAza.FirstOrDefault()
        elmAza.Add(elm)
        xml.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        qAza = Nothing
        xml = Nothing
    End Sub
    Private Sub HazfAzGorooh(xml As XDocument, IDGorooh As String, IDShakhs As String)

        ' Removes every row that matches both the group and the person, so duplicate memberships
        ' are all cleared in one call.
        Dim qAza = From ez In xml.Descendants("ItemAza")
                  Where ez.Parent.Parent.Attribute("IDGorooh").Value = IDGorooh And
                                                                       ez.Attribute("IDOzv").Value = IDShakhs
        qAza.Remove()
        xml.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        qAza = Nothing
        xml = Nothing
    End Sub
    Private Sub Daftar_e_Telephone_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' The list source is set only when the EffectPage storyboard completes, so data loads
        ' after the entrance animation finishes.
        Dim story As Storyboard = CType(FindResource("EffectPage"), Storyboard)
        If story IsNot Nothing Then
            AddHandler story.Completed, Sub()
                                            Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
                                            ' When FileManKojast is ".", the Uri is built from the
                                            ' path alone, without the "." prefix.
                                            If FileManKojast = "." Then
                                                xdp.Source = New Uri("\DaftarTelephone\DaftarTelephone.xml", UriKind.RelativeOrAbsolute)
                                            Else
                                                xdp.Source = New Uri(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml", UriKind.RelativeOrAbsolute)
                                            End If
                                        End Sub
            story = Nothing
        End If
        Dim txtSearchGrid As Grid
        ' The grid comes from txtSearch's control template. Clicking it runs a search, and any
        ' exception from the search is discarded.
        txtSearchGrid = CType(txtSearch.Template.FindName("grdSearch", txtSearch), Grid)
        AddHandler txtSearchGrid.MouseDown, Sub(j, z)
                                                Try
                                                    JostojooShomareh(txtSearch.Text)
                                                Catch ex As Exception
                                                End Try
                                            End Sub
    End Sub
    Private Sub MenuRastClick_Opened(sender As Object, e As RoutedEventArgs) Handles MenuRastClick.Opened
        ' Edit and delete need at least one selected row. Grouping needs exactly one, because the
        ' submenu and its clicks read only SelectedItems(0).
        If lvDaftar.SelectedIndex > -1 Then
            mnuHazf.IsEnabled = True
            mnuVirayesh.IsEnabled = True
        Else
            mnuHazf.IsEnabled = False
            mnuVirayesh.IsEnabled = False
        End If
        If lvDaftar.SelectedItems.Count = 1 Then
            If lvDaftar.SelectedIndex > -1 Then
                mnuGoroohBandy.IsEnabled = True
            Else
                mnuGoroohBandy.IsEnabled = False
            End If
        Else
            mnuGoroohBandy.IsEnabled = False
        End If
    End Sub
    Private Sub mnuAfzoodan_Click(sender As Object, e As RoutedEventArgs) Handles mnuAfzoodan.Click
        AfzoodanShomareh()
    End Sub

    Private Sub mnuVirayesh_Click(sender As Object, e As RoutedEventArgs) Handles mnuVirayesh.Click
        VirayeshShomareh()
    End Sub

    Private Sub mnuHazf_Click(sender As Object, e As RoutedEventArgs) Handles mnuHazf.Click
        HazfShomareh()
    End Sub

    Private Sub lvDaftar_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lvDaftar.MouseDoubleClick
        VirayeshShomareh()
    End Sub

    Private Sub lvDaftar_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles lvDaftar.PreviewKeyDown
        If lvDaftar.SelectedIndex > -1 Then
            Select Case e.Key
                Case Key.Enter
                    VirayeshShomareh()
                Case Key.Delete
                    HazfShomareh()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each focus empties the box, including the Focus calls made after add, edit and delete.
    ''' </summary>
    Private Sub txtSearch_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtSearch.GotFocus
        txtSearch.Clear()
    End Sub

    Private Sub txtSearch_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtSearch.PreviewKeyDown
        Select Case e.Key
            Case Key.Down
                lvDaftar.Focus()
            Case Key.Enter
                JostojooShomareh(txtSearch.Text)
            ' Only a held-down, auto-repeating Backspace clears the box, and the search it runs
            ' with empty text lists every entry.
            Case Key.Back
                If e.IsRepeat Then
                    txtSearch.Text = Nothing
                    JostojooShomareh(txtSearch.Text)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The submenu is rebuilt from the file each time it opens, so groups added elsewhere appear.
    ''' Check marks come from the first selected person's memberships.
    ''' </summary>
    Private Sub mnuGoroohBandy_SubmenuOpened(sender As Object, e As RoutedEventArgs) Handles mnuGoroohBandy.SubmenuOpened
        Dim xml As XDocument = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim itms = From elm In xml.Descendants("ItemGorooh") Select elm
        Dim mnuGoroohItem As MenuItem
        mnuGoroohBandy.Items.Clear()
        Dim xmlElem As XmlElement
        xmlElem = CType(lvDaftar.SelectedItems(0), XmlElement)
        Dim Col As StringCollection = OzvyatDarGorooh(xml, xmlElem.GetAttribute("ID").ToString)
        mnuGoroohBandy.Header = "گروه بندی"
        For Each elm In itms
            mnuGoroohItem = New MenuItem
            With mnuGoroohItem
                .Header = elm.Attribute("NamGorooh").Value.ToString
                .IsCheckable = True
                .Tag = elm.Attribute("IDGorooh").Value.ToString
                .IsChecked = Col.Contains(elm.Attribute("IDGorooh"))
                ' StaysOpenOnClick lets several groups be toggled without reopening the menu.
                .StaysOpenOnClick = True
            End With
            AddHandler mnuGoroohItem.Click, AddressOf mnuGoroohItem_Click
            mnuGoroohBandy.Items.Add(mnuGoroohItem)
        Next
        Col.Clear()
        Col = Nothing
        xml = Nothing
    End Sub

    ''' <summary>
    ''' Since the item is checkable, IsChecked has already been flipped when Click runs, so checked
    ''' means join the group and unchecked means leave it. The file is reloaded on each click, so
    ''' every change is saved against the current file.
    ''' </summary>
    Private Sub mnuGoroohItem_Click(sender As Object, e As RoutedEventArgs)
        Dim xml As XDocument = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim mnu As MenuItem = CType(sender, MenuItem)
        Dim xmlElem As XmlElement
        xmlElem = CType(lvDaftar.SelectedItems(0), XmlElement)
        If mnu.IsChecked = True Then
            AfzoodanBeGorooh(xml:=xml, IDGorooh:=CStr(mnu.Tag), IDShakhs:=xmlElem.GetAttribute("ID").ToString)
        Else
            HazfAzGorooh(xml:=xml, IDGorooh:=CStr(mnu.Tag), IDShakhs:=xmlElem.GetAttribute("ID").ToString)
        End If
        xmlElem = Nothing
    End Sub

    ''' <summary>
    ''' After the group dialog closes, the submenu is rebuilt with no check marks. SubmenuOpened
    ''' rebuilds it again with membership states the next time it opens.
    ''' </summary>
    Private Sub ModireyatGoroohHa_Click(sender As Object, e As RoutedEventArgs) Handles ModireyatGoroohHa.Click
        Dim Wnd As New ModireyatGoroohHa
        Wnd.ShowDialog()
        Dim xml As XDocument = XDocument.Load(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim itms = From elm In xml.Descendants("ItemGorooh") Select elm
        Dim mnuGoroohItem As MenuItem
        mnuGoroohBandy.Items.Clear()
        mnuGoroohBandy.Header = "گروه بندی"
        For Each elm In itms
            mnuGoroohItem = New MenuItem
            With mnuGoroohItem
                .Header = elm.Attribute("NamGorooh").Value.ToString
                .IsCheckable = True
                .Tag = elm.Attribute("IDGorooh").Value.ToString
                .StaysOpenOnClick = True
            End With
            AddHandler mnuGoroohItem.Click, AddressOf mnuGoroohItem_Click
            mnuGoroohBandy.Items.Add(mnuGoroohItem)
        Next
        xml = Nothing
    End Sub

    Private Sub mnuImportShomareh_Click(sender As Object, e As RoutedEventArgs) Handles mnuImportShomareh.Click
        ' The page sits in the main window's Frame, so its window is found through GetWindow.
        ' The list reloads only when the dialog returns True.
        Dim Wnd As New ImportShomareh With {.Owner = Window.GetWindow(Me)}
        If Wnd.ShowDialog Then
            Dim xdp As XmlDataProvider = CType(FindResource("xmlDP"), XmlDataProvider)
            xdp.Refresh()
            xdp = Nothing
        End If
    End Sub

    Private Sub mnuExportShomareh_Click(sender As Object, e As RoutedEventArgs) Handles mnuExportShomareh.Click
        Dim Wnd As New ExportShomareh With {.Owner = Window.GetWindow(Me)}
        Wnd.ShowDialog()
    End Sub

    Private Sub btnBishtar_Click(sender As Object, e As RoutedEventArgs) Handles btnBishtar.Click
        ' Opens the button's context menu from a normal click, rather than only from a
        ' right-click.
        btnBishtar.ContextMenu.IsOpen = True
    End Sub

End Class
