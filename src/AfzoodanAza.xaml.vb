' Lets the user pick people from a list and add them as members of one group in an XML phone book
' document, then saves that document to disk. The caller must set `xml` and `IDGorooh` before the
' window loads. The Loaded handler fills the list from the document. The OK handler then gets the
' group's current member IDs, appends only new ones, and saves.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class AfzoodanAza
    Public xml As XDocument
    Public IDGorooh As String

    Private Function GerftanAzayGorooh(ByVal xml As XDocument, ByVal IDGorooh As String) As System.Collections.Specialized.StringCollection
        ' Matches `ItemAza` elements whose grandparent's `IDGorooh` attribute equals the given
        ' group, and returns their `IDOzv` values.
        Dim Aza = From elm In xml...<ItemAza> Where elm.Parent.Parent.@IDGorooh = IDGorooh
        Dim IDOzvha As New System.Collections.Specialized.StringCollection

        For Each elm As XElement In Aza
            IDOzvha.Add(elm.@IDOzv)
        Next

        Return IDOzvha
    End Function

    Private Sub AfzoodanAza_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Dim sortelm = xml...<Item>
        Dim sortELM2 = From elm In sortelm Order By elm.@Famil

        For Each elm As XElement In sortELM2
            Dim lstITM As New ListBoxItem
            lstITM.Content = elm.@Nam & " " & elm.@Famil
            lstITM.Tag = elm.@ID
            lstAza.Items.Add(lstITM)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If lstAza.SelectedItems.Count = 0 Then Exit Sub


        Dim Aza As System.Collections.Specialized.StringCollection = GerftanAzayGorooh(xml, IDGorooh)

        For Each item In lstAza.SelectedItems
            ' Tags already in the group are skipped, so pressing OK twice adds no duplicates.
            If Aza.Contains(item.tag) = False Then
                Dim newAza As New XElement("ItemAza")
                newAza.Add(New XAttribute("IDOzv", item.tag))
                ' The new member goes into the first `Aza` element whose parent has this group's
                ' `IDGorooh`.
                Dim NewItem2 = From elm In xml...<Aza> Where elm.Parent.@IDGorooh = IDGorooh
                Dim NewItem = NewItem2.FirstOrDefault
                NewItem.Add(newAza)
            End If
        Next

        Aza.Clear()
        Aza = Nothing

        xml.Save(FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        ' Setting DialogResult to True closes the dialog and reports success to the caller.
        Me.DialogResult = True

    End Sub
End Class
