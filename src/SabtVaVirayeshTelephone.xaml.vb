' Lets the user add a new person to the phone book XML file under FileManKojast, or edit an
' existing one, and writes the result back to that file. ID must be set before the window loads:
' Guid.Empty means a new entry, any other value makes Loaded fill the boxes from the matching Item
' element. Extra numbers are kept in lstShomarehHa, with the number as Content and the type index
' as Tag; Afzoodan, Virayesh and Hazf share txtSayerShomarehHa.Tag and SatrVirayesh to tell
' appending apart from replacing a row. The picture is kept as a Base64 string in
' imgVoroodAks.Tag. btnOK gathers every field into an ItemAshkhas and passes it to SabtItemJadid
' or VirayeshItem, each of which loads, changes and saves the whole file.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Public Class SabtVaVirayeshTelephone
    ''' <summary>
    ''' Guid.Empty selects the new-entry path in Loaded and btnOK; any other value must equal the ID
    ''' attribute of an Item already in the file.
    ''' </summary>
    Public ID As Guid = Guid.Empty
    ''' <summary>
    ''' The row of lstShomarehHa that Virayesh opened for editing.
    ''' </summary>
    Private SatrVirayesh As Integer
    Private Sub SabtVaVirayeshTelephone_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ' A new entry has nothing to summarise, so the summary tab is hidden and the tab at index
        ' 1 is selected.
        If ID = Guid.Empty Then
            TabItemKholaseh.Visibility = Visibility.Collapsed
            TabControl1.SelectedIndex = 1
            TabItemMoshakhasat.Focus()
        Else
            Dim XDoc As XDocument
            XDoc = XDocument.Load(FileManKojast + "\DaftarTelephone\DaftarTelephone.xml")
            ' The match compares strings, so it relies on IDs being stored in Guid.ToString form,
            ' which is how btnOK writes new IDs.
            Dim ItemXDoc As XElement = (From item In XDoc.Descendants("Item") Where item.@ID.ToString.Equals(ID.ToString)).FirstOrDefault
            txtNam.Text = ItemXDoc.@Nam
            txtFamil.Text = ItemXDoc.@Famil
            txtNamMostaar.Text = ItemXDoc.@NamMostaar
            txtMobile.Text = ItemXDoc.@Mobile
            txtEmail.Text = ItemXDoc.@Email
            txtWebSite.Text = ItemXDoc.@Website
            txtSabetKhaneh.Text = ItemXDoc.@ShomarehSabetKhaneh
            txtAddressKhaneh.Text = ItemXDoc.@AddressKhaneh
            txtCodePostiKhaneh.Text = ItemXDoc.@CodePostiKhaneh
            txtMahlKar.Text = ItemXDoc.@MahalKar
            txtShoghl.Text = ItemXDoc.@Shoghl
            txtSabetKar.Text = ItemXDoc.@ShomarehSabetKar
            txtFax.Text = ItemXDoc.@FaxKar
            txtAddressKar.Text = ItemXDoc.@AddressKar
            txtCodePostiKar.Text = ItemXDoc.@CodePostiKar
            ' Nothing as a Date is Date.MinValue, so a birthday stored as MinValue, which btnOK
            ' writes when the box is unchecked, loads as no birthday.
            If CDate(ItemXDoc.@Tavalod) = Nothing Then
                chTavalod.IsChecked = False
            Else
                NegahDarandehTarikh1.TarikhMaghsad = CDate(ItemXDoc.@Tavalod)
                chTavalod.IsChecked = True
            End If

            ' Any failure decoding or reading the picture is swallowed, so a bad Aks value only
            ' leaves the image empty.
            Try
                If ItemXDoc.@Aks IsNot Nothing Then
                    ' The string is put in Tag before decoding, so btnOK writes the stored value
                    ' back unchanged even when it cannot be shown.
                    imgVoroodAks.Tag = ItemXDoc.@Aks
                    Dim binaryData As Byte() = Convert.FromBase64String(ItemXDoc.@Aks)
                    Dim bmp As New BitmapImage
                    bmp.BeginInit()
                    bmp.StreamSource = New IO.MemoryStream(binaryData)
                    bmp.EndInit()
                    imgAks.Source = bmp
                    imgVoroodAks.Source = bmp
                End If

            Catch ex As Exception

            End Try

            ' Reads the children of every ShomarehHa element, so the single wrapper written by
            ' SabtItemJadid and the one-wrapper-per-number layout written by VirayeshItem load as
            ' the same list.
            For Each i In ItemXDoc.<ShomarehHa>.Elements()
                Dim lstbItem As New ListBoxItem With {.Content = i.@Shomareh, .Tag = i.@Kar}
                lstShomarehHa.Items.Add(lstbItem)
            Next
        End If
        ' The details tab may never load, so the picker gets its date (the stored birthday or
        ' today) here; btnOK builds the birthday from it.
        NegahDarandehTarikh1.BoroeBeTarikh(Shamsi.GetYear(NegahDarandehTarikh1.TarikhMaghsad), CByte(Shamsi.GetMonth(NegahDarandehTarikh1.TarikhMaghsad)), CByte(Shamsi.GetDayOfMonth(NegahDarandehTarikh1.TarikhMaghsad)))
        TaghirZaban(True)
    End Sub
    ''' <summary>
    ''' Builds a new Item element with one attribute per field and appends it to the file.
    ''' </summary>
    Private Sub SabtItemJadid(iAshkhas As ItemAshkhas)
        Dim XDoc As XDocument = XDocument.Load(FileManKojast + "\DaftarTelephone\DaftarTelephone.xml")
        Dim NewElm = New XElement("Item")
        NewElm.Add(New XAttribute("ID", iAshkhas.ID))
        NewElm.Add(New XAttribute("Nam", iAshkhas.Nam))
        NewElm.Add(New XAttribute("Famil", iAshkhas.Famil))
        NewElm.Add(New XAttribute("NamMostaar", iAshkhas.NamMostaar))
        NewElm.Add(New XAttribute("Mobile", iAshkhas.Mobile))
        NewElm.Add(New XAttribute("Tavalod", iAshkhas.Tavalod))
        NewElm.Add(New XAttribute("Email", iAshkhas.Email))
        NewElm.Add(New XAttribute("Website", iAshkhas.Website))
        NewElm.Add(New XAttribute("Aks", iAshkhas.Aks))
        NewElm.Add(New XAttribute("ShomarehSabetKhaneh", iAshkhas.ShomarehSabetKhaneh))
        NewElm.Add(New XAttribute("AddressKhaneh", iAshkhas.AddressKhaneh))
        NewElm.Add(New XAttribute("CodePostiKhaneh", iAshkhas.CodePostiKhaneh))
        NewElm.Add(New XAttribute("MahalKar", iAshkhas.MahalKar))
        NewElm.Add(New XAttribute("Shoghl", iAshkhas.Shoghl))
        NewElm.Add(New XAttribute("ShomarehSabetKar", iAshkhas.ShomarehSabetKar))
        NewElm.Add(New XAttribute("FaxKar", iAshkhas.FaxKar))
        NewElm.Add(New XAttribute("AddressKar", iAshkhas.AddressKar))
        NewElm.Add(New XAttribute("CodePostiKar", iAshkhas.CodePostiKar))

        ' All numbers go into one ShomarehHa wrapper, one ShomarehHaItem each, with Kar holding
        ' the type index and Shomareh the number.
        Dim ShomarehHaItems As New XElement("ShomarehHa")
        NewElm.Add(ShomarehHaItems)
        For Each i In iAshkhas.ShomarehHa
            Dim ShomarehHaItem As New XElement("ShomarehHaItem")
            ShomarehHaItem.Add(New XAttribute("Kar", i.Tag))
            ShomarehHaItem.Add(New XAttribute("Shomareh", i.Content))
            ShomarehHaItems.Add(ShomarehHaItem)

        Next
        ' The item goes at the end of the first Ashkhas element anywhere in the file, so the file
        ' must already contain one.
        Dim ashkasElm = XDoc...<Ashkhas>.FirstOrDefault
        ashkasElm.Add(NewElm)
        XDoc.Save(FileManKojast + "\DaftarTelephone\DaftarTelephone.xml")
        XDoc = Nothing
    End Sub
    ''' <summary>
    ''' Overwrites every attribute of the Item whose ID matches, then rebuilds its numbers from the
    ''' list.
    ''' </summary>
    Private Sub VirayeshItem(iAshkhas As ItemAshkhas)
        Dim XDoc As XDocument = XDocument.Load(FileManKojast + "\DaftarTelephone\DaftarTelephone.xml")
        Dim ItemXDoc As XElement = (From item In XDoc.Descendants("Item") Where item.@ID.ToString.Equals(iAshkhas.ID.ToString)).FirstOrDefault

        ItemXDoc.@Nam = iAshkhas.Nam
        ItemXDoc.@Famil = iAshkhas.Famil
        ItemXDoc.@NamMostaar = iAshkhas.NamMostaar
        ItemXDoc.@Mobile = iAshkhas.Mobile
        ItemXDoc.@Tavalod = CStr(iAshkhas.Tavalod)
        ItemXDoc.@Email = iAshkhas.Email
        ItemXDoc.@Website = iAshkhas.Website
        ItemXDoc.@Aks = iAshkhas.Aks
        ItemXDoc.@ShomarehSabetKhaneh = iAshkhas.ShomarehSabetKhaneh
        ItemXDoc.@AddressKhaneh = iAshkhas.AddressKhaneh
        ItemXDoc.@CodePostiKhaneh = iAshkhas.CodePostiKhaneh
        ItemXDoc.@MahalKar = iAshkhas.MahalKar
        ItemXDoc.@Shoghl = iAshkhas.Shoghl
        ItemXDoc.@ShomarehSabetKar = iAshkhas.ShomarehSabetKar
        ItemXDoc.@FaxKar = iAshkhas.FaxKar
        ItemXDoc.@AddressKar = iAshkhas.AddressKar
        ItemXDoc.@CodePostiKar = iAshkhas.CodePostiKar

        ' Every old ShomarehHa element is dropped first, so rows deleted in the list do not
        ' survive the save.
        ItemXDoc.<ShomarehHa>.Remove()

        ' Each number gets its own ShomarehHa wrapper: two numbers give two wrappers with one item
        ' each, and no numbers leave no wrapper at all.
        For Each i In iAshkhas.ShomarehHa
            Dim ShomarehHaItem As New XElement("ShomarehHaItem")
            ShomarehHaItem.Add(New XAttribute("Kar", i.Tag))
            ShomarehHaItem.Add(New XAttribute("Shomareh", i.Content))

            Dim ShomarehHaItems As New XElement("ShomarehHa")
            ShomarehHaItems.Add(ShomarehHaItem)
            ItemXDoc.Add(ShomarehHaItems)
        Next

        XDoc.Save(FileManKojast + "\DaftarTelephone\DaftarTelephone.xml")
        XDoc = Nothing
    End Sub

    ''' <summary>
    ''' Builds new ListBoxItems with the same Content and Tag rather than handing over the items
    ''' that lstShomarehHa itself holds.
    ''' </summary>
    Private Function SayerShomarehHa() As List(Of ListBoxItem)
        Dim rt As New List(Of ListBoxItem)
        For Each i As ListBoxItem In lstShomarehHa.Items
            Dim eli As New ListBoxItem With {.Content = i.Content, .Tag = i.Tag}
            rt.Add(eli)
        Next
        Return rt

    End Function

    Private Sub Afzoodan()
        ' Nothing is added unless there is both a number and a chosen number type.
        If txtSayerShomarehHa.Text = "" Or cmbNoveShomareh.SelectedIndex = -1 Then Exit Sub

        ' "edit" is set by Virayesh and means the row it opened, SatrVirayesh, is replaced, even
        ' when another row was selected since.
        Select Case txtSayerShomarehHa.Tag
            Case "edit"
                ' Tag keeps the combo box index, for example 2 for the third type; Loaded restores
                ' it from the Kar attribute.
                Dim lstbItem As New ListBoxItem With {.Content = txtSayerShomarehHa.Text, .Tag = cmbNoveShomareh.SelectedIndex}
                lstShomarehHa.Items(SatrVirayesh) = lstbItem
                lstShomarehHa.ScrollIntoView(lstbItem)
            Case Else
                Dim lstbItem As New ListBoxItem With {.Content = txtSayerShomarehHa.Text, .Tag = cmbNoveShomareh.SelectedIndex}
                lstShomarehHa.Items.Add(lstbItem)
                lstShomarehHa.ScrollIntoView(lstbItem)
        End Select

        ' Clearing Tag ends edit mode, so the next Afzoodan appends a row.
        txtSayerShomarehHa.Tag = Nothing
        txtSayerShomarehHa.Text = ""
        txtSayerShomarehHa.Focus()
    End Sub

    ''' <summary>
    ''' Copies the selected row into the entry boxes and records its index, so the next Afzoodan
    ''' replaces that row.
    ''' </summary>
    Private Sub Virayesh()
        If lstShomarehHa.SelectedIndex = -1 Then Exit Sub
        Dim lstbItemVirayesht As ListBoxItem = lstShomarehHa.SelectedItem
        cmbNoveShomareh.SelectedIndex = lstbItemVirayesht.Tag
        txtSayerShomarehHa.Text = lstbItemVirayesht.Content
        txtSayerShomarehHa.Tag = "edit"
        SatrVirayesh = lstShomarehHa.SelectedIndex
        txtSayerShomarehHa.Focus()
    End Sub

    Private Sub Hazf()
        If lstShomarehHa.SelectedIndex = -1 Then Exit Sub
        Dim Message = String.Format("{0} {1} {2}", "آیا مایل به حذف شماره", lstShomarehHa.SelectedItem.content, "هستید ؟")
        ' No is the default answer, and the right-aligned, right-to-left options suit the Persian
        ' text.
        If MessageBox.Show(Message, "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = Windows.MessageBoxResult.Yes Then
            lstShomarehHa.Items.RemoveAt(lstShomarehHa.SelectedIndex)
            ' Any pending edit is also cancelled, because after the removal SatrVirayesh could
            ' point at a different row or past the end of the list.
            txtSayerShomarehHa.Tag = Nothing
            txtSayerShomarehHa.Text = ""
            txtSayerShomarehHa.Focus()
        End If
    End Sub

#Region " Control Rooydad Ha "
#Region " Okayd "
    ''' <summary>
    ''' Requires a family name, builds the ItemAshkhas from the boxes, saves it, and closes the
    ''' dialog.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        If txtFamil.Text = "" Then
            MessageBox.Show("شما باید فامیل را وارد کنید.", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
            Exit Sub
        End If
        Dim itemAshkhas As New ItemAshkhas
        With itemAshkhas
            .AddressKar = txtAddressKar.Text.Trim
            .AddressKhaneh = txtAddressKhaneh.Text.Trim
            ' With no picture chosen, Aks is saved as an empty string.
            .Aks = IIf(imgVoroodAks.Tag = Nothing, "", imgVoroodAks.Tag)
            .CodePostiKar = txtCodePostiKar.Text.Trim
            .CodePostiKhaneh = txtCodePostiKhaneh.Text.Trim
            .Email = txtEmail.Text.Trim
            .Famil = txtFamil.Text.Trim
            .FaxKar = txtFax.Text.Trim
            .MahalKar = txtMahlKar.Text.Trim
            .Mobile = MobileMotabar(txtMobile.Text.Trim)
            .Nam = txtNam.Text.Trim
            .NamMostaar = txtNamMostaar.Text.Trim
            .Shoghl = txtShoghl.Text.Trim
            .ShomarehHa = SayerShomarehHa()
            .ShomarehSabetKar = txtSabetKar.Text.Trim
            .ShomarehSabetKhaneh = txtSabetKhaneh.Text.Trim
            ' IIf evaluates both arguments, so the Persian date is built even when the box is
            ' unchecked; the form's Loaded gives the picker a valid date. Nothing becomes
            ' Date.MinValue, which the load step reads back as no birthday.
            .Tavalod = CDate(IIf(chTavalod.IsChecked.Value, New Date(NegahDarandehTarikh1.SalEntekhaby, NegahDarandehTarikh1.MahEntekhaby, NegahDarandehTarikh1.RoozEntekhaby, New Globalization.PersianCalendar), Nothing))
            .Website = txtWebSite.Text.Trim
        End With

        ' The new ID is a fresh Guid in the same string form that Loaded later compares against.
        If ID = Guid.Empty Then
            itemAshkhas.ID = Guid.NewGuid.ToString
            SabtItemJadid(itemAshkhas)
        Else
            itemAshkhas.ID = ID.ToString
            VirayeshItem(itemAshkhas)
        End If

        ' Setting DialogResult closes the window and gives True to the code that opened it with
        ' ShowDialog.
        DialogResult = True
    End Sub
#End Region

#Region " Tabdil zaban "
    ''' <summary>
    ''' The email and website boxes call TaghirZaban with False while they have focus and with True
    ''' once they lose it; Loaded also ends with True.
    ''' </summary>
    Private Sub txtEmail_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtEmail.GotFocus
        TaghirZaban(False)

    End Sub

    Private Sub txtEmail_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtEmail.LostFocus
        TaghirZaban(True)
    End Sub

    Private Sub txtWebSite_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtWebSite.GotFocus
        TaghirZaban(False)
    End Sub

    Private Sub txtWebSite_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles txtWebSite.LostFocus
        TaghirZaban(True)
    End Sub
#End Region

#Region " Aks "
    ''' <summary>
    ''' Lets the user pick an image file, shows it in both image controls, and keeps its Base64 form
    ''' for saving.
    ''' </summary>
    Private Sub imgVoroodAks_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles imgVoroodAks.MouseLeftButtonDown
        Dim aFD As New Microsoft.Win32.OpenFileDialog With {.CheckFileExists = True, .CheckPathExists = True, .DefaultExt = "", .DereferenceLinks = True, .FileName = "", .Filter = "All Image Formats (*.bmp;*.jpg;*.jpeg;*.gif;*.png)|*.bmp;*.jpg;*.jpeg;*.gif;*.png|JPEG files (*.jpg;*.jpeg)|*.jpg|PNG files (*.png)|*.png|Bitmap files (*.bmp)|*.bmp", .Title = "ورود عکس", .ValidateNames = True}

        ' ShowDialog returns a nullable Boolean, and a cancelled dialog leaves the picture
        ' unchanged.
        If aFD.ShowDialog Then
            Dim bmp As New BitmapImage
            bmp.BeginInit()
            bmp.StreamSource = IO.File.OpenRead(aFD.FileName)
            ' OnLoad makes EndInit read the whole file, so it must be set before EndInit, and the
            ' file can be closed after it.
            bmp.CacheOption = BitmapCacheOption.OnLoad
            bmp.EndInit()
            bmp.StreamSource.Dispose()
            ' The Base64 string in Tag is what btnOK writes as the Aks attribute.
            imgVoroodAks.Tag = BitmapToBase64(bmp)
            imgVoroodAks.Source = bmp
            imgAks.Source = bmp
        End If
    End Sub
#End Region

#End Region

#Region " control Shomarehjat "

    Private Sub btnAfzoodan_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnAfzoodan.Click
        Afzoodan()
    End Sub

    Private Sub btnVirayesh_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnVirayesh.Click
        Virayesh()
    End Sub

    Private Sub btnHazf_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnHazf.Click
        Hazf()
    End Sub
    ''' <summary>
    ''' Selects the whole text on focus, so typing replaces the old value; it has no Handles clause
    ''' and serves whichever boxes attach it.
    ''' </summary>
    Private Sub txt_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs)
        CType(sender, TextBox).SelectAll()
    End Sub
    Private Sub lstShomarehHa_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lstShomarehHa.MouseDoubleClick
        Virayesh()
    End Sub

    ''' <summary>
    ''' Enter is marked handled so only Virayesh acts on it; Delete still goes through Hazf's
    ''' confirmation.
    ''' </summary>
    Private Sub lstShomarehHa_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles lstShomarehHa.PreviewKeyDown
        Select Case e.Key
            Case Key.Enter
                e.Handled = True
                Virayesh()
            Case Key.Delete
                Hazf()
        End Select
    End Sub

    ''' <summary>
    ''' Enter adds or replaces the number straight from the entry box, and marking it handled keeps
    ''' the key from going any further.
    ''' </summary>
    Private Sub txtSayerShomarehHa_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtSayerShomarehHa.PreviewKeyDown
        If e.Key = Key.Enter Then
            e.Handled = True
            Afzoodan()
        End If

    End Sub
#End Region


End Class
