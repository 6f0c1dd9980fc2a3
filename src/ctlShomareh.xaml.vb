' Lets the user build a list of mobile numbers, shown as removable buttons in wp and kept in
' ShomarehHayMobile, from typed input or from people and groups read out of DaftarTelephone.xml.
' tbtnJostejoo.Tag holds the mode chosen in lstJostejoo: 0 searches people, 1 searches groups, and
' the search methods fill lstNatijeh from a fresh load of the XML file. Afzoodan moves the typed
' number or the selected list entries into the collection and adds one button each. Clicking a
' button removes it from both the panel and the collection, so the two stay in step.
Imports System.Xml.Linq
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Imports System.Linq
Imports System.Linq.Expressions

Public Class ctlShomareh

    ''' <summary>
    ''' Each entry should have exactly one matching button in wp whose Tag holds the same number;
    ''' Afzoodan checks Contains before adding, so entries stay unique.
    ''' </summary>
    Public ShomarehHayMobile As New System.Collections.Specialized.StringCollection
    ''' <summary>
    ''' Rebuilds the panel from ShomarehHayMobile, such as when the collection was filled from
    ''' outside. Old number buttons are cleared first so nothing is shown twice. Any exception,
    ''' including a missing XML file, is caught and ignored.
    ''' </summary>
    Sub AmadehSaziBarayEdit()
        Try
            Dim xdoc As XDocument
            xdoc = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")

            Call PakKardanShomarehHaAzPanel()
            Dim st As Style = DirectCast(FindResource("ButtonStyleCodePlexBedoonNavar"), Style)
            Dim btnUC As Button
            For Each shm In ShomarehHayMobile
                ' Finds the phone book Item whose Mobile attribute equals this number, so the
                ' button can show a name instead of digits.
                Dim xel = From el In xdoc.Descendants(XName.Get("Item", "")) Where el.@Mobile = shm

                btnUC = New Button
                ' With no match the raw number is the caption; otherwise it is the first match's
                ' Nam and Famil joined by a space.
                If xel.Count = 0 Then
                    btnUC.Content = shm
                Else
                    btnUC.Content = String.Format("{0} {1}", xel.FirstOrDefault.@Nam, xel.FirstOrDefault.@Famil)
                End If

                btnUC.Margin = New Thickness(3)
                btnUC.Tag = shm
                btnUC.Style = st
                AddHandler btnUC.Click, AddressOf btnShomareh_Click
                wp.Children.Add(btnUC)
                btnUC = Nothing
            Next
            xdoc = Nothing
            btnUC = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Walks backwards so RemoveAt does not shift the indexes still to be visited. Only buttons
    ''' whose Tag text has length 11 are removed, which is the length used for number buttons
    ''' elsewhere.
    ''' </summary>
    Sub PakKardanShomarehHaAzPanel()
        Dim c As Object
        Dim i As Integer
        For i = wp.Children.Count - 1 To 0 Step -1
            c = wp.Children(i)
            If TypeOf c Is Button Then
                If c.Tag.ToString.Length = 11 Then
                    wp.Children.RemoveAt(i)
                End If
            End If
        Next
        c = Nothing
    End Sub
    ''' <summary>
    ''' Fills lstNatijeh with every Item ordered by Famil, showing "Nam Famil" and tagging each
    ''' entry with its Mobile value, without any length check.
    ''' </summary>
    Private Sub GerftanShomarehHa()
        Dim xDoc As XDocument
        xDoc = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim Elms = From elm In xDoc.Descendants(XName.Get("Item", "")) _
            Select elm Order By elm.@Famil
        lstNatijeh.Items.Clear()
        Dim lstI As ListBoxItem
        For Each el In Elms
            lstI = New ListBoxItem
            lstI.Content = String.Format("{0} {1}", el.@Nam, el.@Famil)
            lstI.Tag = el.@Mobile
            lstNatijeh.Items.Add(lstI)
        Next
        xDoc = Nothing
        Elms = Nothing
    End Sub
    ''' <summary>
    ''' An empty Matn matches every Item, because String.Contains("") is true. Typing "Ali R" also
    ''' matches "Ali Rezaei" through the combined "Nam Famil" text, even though neither attribute
    ''' contains it alone.
    ''' </summary>
    Private Sub JostejooDarShomareh(Optional ByVal Matn As String = "")
        Dim xDoc As XDocument
        xDoc = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim Elms = From elm In xDoc.Descendants(XName.Get("Item", "")).Where(Function(element) element.@Nam.Contains(Matn) Or element.@Famil.Contains(Matn) Or (element.@Nam & " " & element.@Famil).Contains(Matn))
                        Order By elm.@Famil

        lstNatijeh.Items.Clear()

        For Each el In Elms

            ' Only entries whose Mobile has length 11 are listed, so every result can become a
            ' number button.
            If el.@Mobile.ToString.Length = 11 Then
                Dim lstI As ListBoxItem
                lstI = New ListBoxItem
                lstI.Content = String.Format("{0} {1}", el.@Nam, el.@Famil)
                lstI.Tag = el.@Mobile
                lstNatijeh.Items.Add(lstI)
            End If
        Next

        xDoc = Nothing
        Elms = Nothing
    End Sub
    ''' <summary>
    ''' Lists ItemGorooh elements whose NamGorooh contains Matn, tagged with IDGorooh so Afzoodan
    ''' can later look up the members.
    ''' </summary>
    Private Sub JostejooDarGorooh(Optional ByVal Matn As String = "")
        Dim xDoc As XDocument
        xDoc = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
        Dim Elms = From elm In xDoc.Descendants(XName.Get("ItemGorooh", "")).Where(Function(element) element.@NamGorooh.Contains(Matn)) Order By elm.@NamGorooh
        lstNatijeh.Items.Clear()
        Dim lstI As ListBoxItem
        For Each el In Elms
            lstI = New ListBoxItem
            lstI.Content = String.Format("{0}", el.@NamGorooh)
            lstI.Tag = el.@IDGorooh
            lstNatijeh.Items.Add(lstI)
        Next
        xDoc = Nothing
        Elms = Nothing
    End Sub
    ''' <summary>
    ''' Appends to lst without clearing it, so calling this once per selected group collects the
    ''' members of all of them; duplicates are filtered out later in Afzoodan.
    ''' </summary>
    Private Sub GerftanAzayGorooh(ByVal xDoc As XDocument, ByVal IDGorooh As String, ByRef lst As ListBox)
        Dim Elms = From elmAza In xDoc.Descendants(XName.Get("ItemAza", "")) _
            Where elmAza.Parent.Parent.@IDGorooh.ToString.Equals(IDGorooh)
        Dim lstI As ListBoxItem
        For Each elm In Elms
            ' Looks up the Item whose ID equals the member's IDOzv. On a sequence, the attribute
            ' axis returns the first element's value, or Nothing when none matches.
            Dim Elm2 = xDoc.Descendants(XName.Get("Item", "")).Where(Function(elmItem) elmItem.@ID = elm.@IDOzv)
            lstI = New ListBoxItem
            lstI.Content = Elm2.@Nam & " " & Elm2.@Famil
            lstI.Tag = Elm2.@Mobile
            lst.Items.Add(lstI)
            Elm2 = Nothing
        Next
        Elms = Nothing
    End Sub
    ''' <summary>
    ''' The placeholder text in txtShomareh decides the path: any other text is treated as a typed
    ''' number, and the placeholder means the lstNatijeh selection is used.
    ''' </summary>
    Private Sub Afzoodan()
        Dim btn As Button
        Dim Style As Style = DirectCast(FindResource("ButtonStyleCodePlexBedoonNavar"), Style)
        If txtShomareh.Text <> "شماره مورد نظر را وارد کنید ." Then
            ' A typed number is accepted only if it is exactly MaxLength characters long, numeric,
            ' starts with "0" and is not already present; otherwise nothing is added, but the
            ' popup still closes.
            If txtShomareh.Text.Length = txtShomareh.MaxLength Then
                If IsNumeric(txtShomareh.Text) AndAlso Left(txtShomareh.Text, 1) = "0" Then
                    If Not ShomarehHayMobile.Contains(txtShomareh.Text) Then
                        ShomarehHayMobile.Add(txtShomareh.Text)
                        btn = New Button
                        btn.Style = Style
                        btn.Margin = New Thickness(3)
                        btn.Content = txtShomareh.Text
                        btn.Tag = txtShomareh.Text
                        AddHandler btn.Click, AddressOf btnShomareh_Click
                        wp.Children.Add(btn)
                    End If
                End If
            End If
        Else
            ' Mode 0 adds selected people directly. Mode 1 expands the selected groups into their
            ' members first.
            Select Case tbtnJostejoo.Tag
                Case 0
                    For Each liteminLstNatijeh As ListBoxItem In lstNatijeh.SelectedItems
                        If Not ShomarehHayMobile.Contains(liteminLstNatijeh.Tag.ToString) Then
                            ShomarehHayMobile.Add(liteminLstNatijeh.Tag.ToString)
                            btn = New Button
                            btn.Style = Style
                            btn.Margin = New Thickness(3)
                            btn.Content = liteminLstNatijeh.Content
                            btn.Tag = liteminLstNatijeh.Tag
                            AddHandler btn.Click, AddressOf btnShomareh_Click
                            wp.Children.Add(btn)
                        End If
                    Next
                Case 1
                    ' One document load is shared by every selected group instead of reloading the
                    ' file for each.
                    Dim xDoc = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml")
                    Dim lstAza As New ListBox
                    For Each liteminLstNatijeh As ListBoxItem In lstNatijeh.SelectedItems
                        GerftanAzayGorooh(xDoc, liteminLstNatijeh.Tag, lstAza)
                    Next
                    For Each liteminLstNatijeh As ListBoxItem In lstAza.Items
                        ' Group members without an 11-character mobile are skipped, which matches
                        ' the rule used by JostejooDarShomareh and PakKardanShomarehHaAzPanel.
                        If liteminLstNatijeh.Tag.ToString.Length = 11 Then
                            If Not ShomarehHayMobile.Contains(liteminLstNatijeh.Tag.ToString) Then
                                ShomarehHayMobile.Add(liteminLstNatijeh.Tag.ToString)
                                btn = New Button
                                btn.Style = Style
                                btn.Margin = New Thickness(3)
                                btn.Content = liteminLstNatijeh.Content
                                btn.Tag = liteminLstNatijeh.Tag
                                AddHandler btn.Click, AddressOf btnShomareh_Click
                                wp.Children.Add(btn)
                            End If
                        End If
                    Next
                    lstAza = Nothing
                    xDoc = Nothing
            End Select
        End If
        btn = Nothing
        ' Closing happens on every path, whether or not anything was added.
        popupShomareh.IsOpen = False
    End Sub

    Private Sub txtbAfzoodan_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles txtbAfzoodan.MouseDown
        With popupShomareh
            .PlacementTarget = txtbAfzoodan
            .Placement = Primitives.PlacementMode.Relative
            .IsOpen = True
            .StaysOpen = False
            .VerticalOffset = 1
            .Focus()
        End With

    End Sub

    ''' <summary>
    ''' Removes the collection entry at the index of the button's Tag. The button is then taken out
    ''' of wp.
    ''' </summary>
    Private Sub btnShomareh_Click(sender As Object, e As RoutedEventArgs)
        Dim btnShomareh As Button
        btnShomareh = CType(sender, Button)
        ShomarehHayMobile.RemoveAt(ShomarehHayMobile.IndexOf(btnShomareh.Tag))
        wp.Children.Remove(btnShomareh)
    End Sub

    ''' <summary>
    ''' A cleared selection sets Tag to Nothing. Any selection stores its index as the mode and
    ''' shows the same list for the new mode.
    ''' </summary>
    Private Sub lstJostejoo_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles lstJostejoo.SelectionChanged
        If lstJostejoo.SelectedIndex = -1 Then
            tbtnJostejoo.Content = ""
            tbtnJostejoo.Tag = Nothing
        Else
            tbtnJostejoo.Tag = lstJostejoo.SelectedIndex
            tbtnJostejoo.Content = lstJostejoo.SelectedItem
            tbtnJostejoo.IsChecked = False
        End If

        ' In number mode the text box shows the placeholder and all people with 11-character
        ' mobiles are listed. In group mode the box is hidden and all groups are listed.
        If tbtnJostejoo.Tag = 0 Then
            JostejooDarShomareh()
            txtShomareh.Visibility = Windows.Visibility.Visible
            txtShomareh.Text = "شماره مورد نظر را وارد کنید ."
        Else
            txtShomareh.Visibility = Windows.Visibility.Hidden
            ' The hidden box gets the placeholder back too, so Afzoodan adds the selected groups
            ' even when the box was cleared in number mode.
            txtShomareh.Text = "شماره مورد نظر را وارد کنید ."
            JostejooDarGorooh()
        End If
    End Sub

    ''' <summary>
    ''' Selecting index 0 here raises SelectionChanged, which sets number mode and fills the results
    ''' list before first use.
    ''' </summary>
    Private Sub ctlShomareh_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        lstJostejoo.Items.Add("شماره ها")
        lstJostejoo.Items.Add("گروه ها")
        lstJostejoo.SelectedIndex = 0
        lstJostejoo.IsTextSearchEnabled = True

    End Sub

    Private Sub popupJostejoo_Opened(sender As Object, e As EventArgs) Handles popupJostejoo.Opened
        lstJostejoo.Focus()
    End Sub

    Private Sub txtSearch_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtSearch.GotFocus
        txtSearch.Clear()
    End Sub

    ''' <summary>
    ''' Focusing the box removes the placeholder, which switches Afzoodan to the typed-number path
    ''' until the list resets it.
    ''' </summary>
    Private Sub txtShomareh_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtShomareh.GotFocus
        txtShomareh.Clear()
    End Sub

    ''' <summary>
    ''' Escape closes the add popup. F1 opens the help topic and marks the key handled so it goes no
    ''' further.
    ''' </summary>
    Private Sub ctlShomareh_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Key.Escape Then
            popupShomareh.IsOpen = False
        ElseIf e.Key = Key.F1 Then
            SubVaFuncEshteraky.AvardanHelp("Topic_AfzoodanShomareh.htm")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the results for the current mode with an empty filter, which lists everything.
    ''' </summary>
    Private Sub popupShomareh_Loaded(sender As Object, e As RoutedEventArgs) Handles popupShomareh.Loaded

        If tbtnJostejoo.Tag = 0 Then
            JostejooDarShomareh()
        Else
            JostejooDarGorooh()
        End If
        txtSearch.ToolTip = String.Format("{0} {1} {2}", "برای جستجو کلید", "Enter", "را بفشارید.")
    End Sub

    ''' <summary>
    ''' The search grid that already has the click handler, so reopening the popup does not add it
    ''' again.
    ''' </summary>
    Private grdSearchBaJostejoo As Grid

    ''' <summary>
    ''' grdSearch lives in txtSearch's template, so it can only be found once the template is
    ''' applied. The popup's Opened event is used for that lookup.
    ''' </summary>
    Private Sub popupShomareh_Opened(sender As Object, e As EventArgs) Handles popupShomareh.Opened
        Dim grdSearch As Grid = CType(txtSearch.Template.FindName("grdSearch", txtSearch), Grid)
        If grdSearch Is grdSearchBaJostejoo Then Exit Sub
        grdSearchBaJostejoo = grdSearch
        ' Clicking the grid runs the search for the current mode with the current text; errors
        ' from the search are swallowed.
        AddHandler grdSearch.MouseDown, Sub(s, z)
                                            Try
                                                If tbtnJostejoo.Tag = 0 Then
                                                    JostejooDarShomareh(txtSearch.Text)
                                                Else
                                                    JostejooDarGorooh(txtSearch.Text)
                                                End If

                                            Catch ex As Exception

                                            End Try
                                        End Sub
    End Sub

    Private Sub txtSearch_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.PreviewKeyDown
        If e.Key = Key.Enter Then
            If tbtnJostejoo.Tag = 0 Then
                JostejooDarShomareh(txtSearch.Text)
            Else
                JostejooDarGorooh(txtSearch.Text)
            End If
        ElseIf e.Key = Key.Back And e.IsRepeat = True Then
            txtSearch.Clear()
        End If
    End Sub

    ''' <summary>
    ''' When the search text becomes empty, the search reruns with no filter so the full list comes
    ''' back.
    ''' </summary>
    Private Sub txtSearch_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles txtSearch.PreviewKeyUp
        If txtSearch.Text = Nothing Then
            If tbtnJostejoo.Tag = 0 Then
                JostejooDarShomareh(txtSearch.Text)
            Else
                JostejooDarGorooh(txtSearch.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double click with a selection raises btnEzafehkon's Click, which runs Afzoodan the same
    ''' way as pressing the button.
    ''' </summary>
    Private Sub lstNatijeh_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles lstNatijeh.MouseDoubleClick
        If lstNatijeh.SelectedItems.Count > 0 Then
            btnEzafehkon.RaiseEvent(New RoutedEventArgs(Button.ClickEvent))
        End If
    End Sub

    ''' <summary>
    ''' In number mode, touching the list restores the placeholder so Afzoodan uses the selected
    ''' entries, not any partly typed number.
    ''' </summary>
    Private Sub lstNatijeh_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles lstNatijeh.MouseDown
        If tbtnJostejoo.Tag = 0 Then
            txtShomareh.Text = "شماره مورد نظر را وارد کنید ."
        End If
    End Sub

    Private Sub lstNatijeh_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles lstNatijeh.SelectionChanged
        If tbtnJostejoo.Tag = 0 Then
            txtShomareh.Text = "شماره مورد نظر را وارد کنید ."
        End If
    End Sub

    Private Sub btnEzafehkon_Click(sender As Object, e As RoutedEventArgs) Handles btnEzafehkon.Click
        Afzoodan()
    End Sub
End Class
