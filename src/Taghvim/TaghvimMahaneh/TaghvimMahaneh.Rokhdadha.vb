' Places event buttons, at most two per day cell, on the 42-cell month grid, using the XML event
' packs chosen in settings, and wires those buttons to a popup that shows the clicked event.
' MohasebehRokhdadhayMah reads each cell's date from iTaghvim and turns it into a Shamsi, a Hijri
' and a Gregorian month and day. It matches the pack items against each of these, updates the
' per-cell count and slot flags in iTaghvim, and adds the buttons to grdRoozha. A click passes the
' button's Tag to NamayeshWiki, and the other handlers close the popup, open the further-reading
' link, and underline the two text links while the mouse is over them.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Xml
Imports System.Windows.Media.Animation
Imports System.Timers


Partial Public Class TaghvimMahaneh
    Inherits UserControl

#Region "Declarations"
#End Region

#Region "mohasebeh va namayeshe rokhdadha Takvime Mahaneh"

    ''' <summary>
    ''' Buttons are added on top of the current cell state in iTaghvim, and that state is not reset
    ''' here. Counters and slot flags must be cleared before a repeat call. Each pack item recurs
    ''' every year on its Mah and Rooz in the calendar its NoveTaghvim names (0 Shamsi, 1 Hijri,
    ''' 2 Gregorian), so s and m are not needed to match it.
    ''' </summary>
    Private Sub MohasebehRokhdadhayMah(ByVal s As Integer, ByVal m As Integer)
        ' After each BargardandanCelYadavari call, rdf and col hold the grid row and column that
        ' place the button; both are set back to 0 before every call.
        Dim rdf, col As Byte
        Dim rd As XDocument
        ' One Ghamary converter serves every cell of every pack and is disposed after all packs
        ' are done.
        Dim ghamary As New Ghamary
        ' The style is looked up once for all buttons; FindResource throws if no resource has this
        ' key.
        Dim styleC As Style = CType(Me.FindResource("btnRokhdadYadavariMahaneh"), System.Windows.Style)


        ' Packs are read in the order the setting lists them, so when one day has more than two
        ' matches, items from earlier packs take the two visible slots.
        For Each filename As String In My.Settings.RokhdadhyEntekhaby

            ' The relative path resolves against the process's current directory, and a file that
            ' is missing or not XML throws out of the method, so later packs get no buttons.
            rd = XDocument.Load(".\Rokhdadha\" & filename & ".xml")

            '////MohasebeRokhdadMah/////

            For i As Integer = 0 To 41
                ' The 42 cells cover six rows of seven days.
                Dim tarikhsh As Date = CType(Me.iTaghvim(i).TarikhRooz, DateTime)
                Dim sh As Byte = CByte(TaghvimShamsi.Shamsi.GetMonth(tarikhsh))
                Dim sr As Byte = CByte(TaghvimShamsi.Shamsi.GetDayOfMonth(tarikhsh))
                ' The Hijri month and day come from Ghamary, while the Shamsi values come from the
                ' shared TaghvimShamsi calendar.
                Dim mh As Byte = CByte(ghamary.GetMonth(tarikhsh))
                Dim mr As Byte = CByte(ghamary.GetDayOfMonth(tarikhsh))
                Dim roozP, roozD, roozM As IEnumerable(Of XElement)


                ' Attribute strings are compared with the byte values, so an item matches when its
                ' Mah, Rooz and NoveTaghvim all agree. The query is deferred, so it runs once for
                ' Count and again in the loop.
                roozP = From code In rd.Descendants("{http://tempuri.org/Rokhdadha.xsd}Item") _
                   Where code.@Mah = sh And code.@Rooz = sr And code.@NoveTaghvim = 0


                roozD = From code In rd.Descendants("{http://tempuri.org/Rokhdadha.xsd}Item") _
                    Where code.@Mah = mh And code.@Rooz = mr And code.@NoveTaghvim = 1


                ' Gregorian items need no converter because the cell's DateTime already carries
                ' the Gregorian month and day.
                roozM = From code In rd.Descendants("{http://tempuri.org/Rokhdadha.xsd}Item") _
                   Where code.@Mah = tarikhsh.Month And code.@Rooz = tarikhsh.Day And code.@NoveTaghvim = 2


                ' Shamsi matches are handled before Hijri and Gregorian ones, so on a crowded day
                ' they are the first to claim the slots.
                If roozP.Count > 0 Then
                    For Each R As XElement In roozP

                        ' TedadBishtar counts every match, shown or not. For example, three
                        ' matches on a fresh cell give slot 1, then slot 2, then no button, and
                        ' leave TedadBishtar at 3.
                        If Me.iTaghvim(i).TedadBishtar < 2 Then
                            rdf = 0 : col = 0
                            ' Slot choice: with both slots free the first is used; if the first is
                            ' taken the second is used; if only the second is taken the first is
                            ' used.
                            If Me.iTaghvim(i).RadifAvalPor = False AndAlso Me.iTaghvim(i).RadifDovomPor = False Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            ElseIf Me.iTaghvim(i).RadifAvalPor = True Then
                                BargardandanCelYadavari(i, 2, rdf, col)
                                Me.iTaghvim(i).RadifDovomPor = True
                            ElseIf Me.iTaghvim(i).RadifDovomPor = True Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            End If
                            Dim btn As New Button
                            AddHandler btn.Click, AddressOf Me.btnRokhdad_Click

                            'Style 
                            btn.Style = styleC


                            btn.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadShamsi)
                            btn.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadShamsi)
                            ' The "pack:ID" Tag is what btnRokhdad_Click later hands to
                            ' NamayeshWiki to find this item again.
                            btn.Tag = CStr(filename) & ":" & R.@ID
                            btn.Content = R.@Onvan
                            ' Buttons whose column is 0, 7, 14, 21, 28 or 35 get a 1.5-unit
                            ' negative left margin, so they are pulled slightly to the left.
                            If col = 0 Or col = 7 Or col = 14 Or col = 21 Or col = 28 Or col = 35 Then
                                btn.Margin = New Thickness(-1.5, 0, 0, 0)
                            End If
                            Grid.SetColumn(btn, col)
                            Grid.SetRow(btn, rdf)
                            Grid.SetColumnSpan(btn, 1)

                            ' Buttons are only ever added to grdRoozha here, never removed.
                            Me.grdRoozha.Children.Add(btn)

                        End If
                        ' The count rises outside the gate, so it also counts items that had no
                        ' room for a button.
                        Me.iTaghvim(i).TedadBishtar += 1
                    Next
                End If

                ' Same slot and button steps as the Shamsi block, but for Hijri matches.
                If roozD.Count > 0 Then
                    For Each R As XElement In roozD

                        If Me.iTaghvim(i).TedadBishtar < 2 Then
                            rdf = 0 : col = 0
                            If Me.iTaghvim(i).RadifAvalPor = False AndAlso Me.iTaghvim(i).RadifDovomPor = False Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            ElseIf Me.iTaghvim(i).RadifAvalPor = True Then
                                BargardandanCelYadavari(i, 2, rdf, col)
                                Me.iTaghvim(i).RadifDovomPor = True
                            ElseIf Me.iTaghvim(i).RadifDovomPor = True Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            End If
                            Dim btn As New Button

                            'Style 
                            AddHandler btn.Click, AddressOf Me.btnRokhdad_Click
                            btn.Style = styleC


                            ' The Hijri colors from settings tell these buttons apart from Shamsi
                            ' and Gregorian ones.
                            btn.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadGhamary)
                            btn.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadGhamary)
                            btn.Tag = CStr(filename) & ":" & R.@ID
                            btn.Content = R.@Onvan
                            If col = 0 Or col = 7 Or col = 14 Or col = 21 Or col = 28 Or col = 35 Then
                                btn.Margin = New Thickness(-1.5, 0, 0, 0)
                            End If
                            Grid.SetColumn(btn, col)
                            Grid.SetRow(btn, rdf)
                            Grid.SetColumnSpan(btn, 1)


                            Me.grdRoozha.Children.Add(btn)

                        End If
                        Me.iTaghvim(i).TedadBishtar += 1
                    Next
                End If

                ' Same slot and button steps again, this time for Gregorian matches.
                If roozM.Count > 0 Then
                    For Each R As XElement In roozM

                        If Me.iTaghvim(i).TedadBishtar < 2 Then
                            rdf = 0 : col = 0
                            If Me.iTaghvim(i).RadifAvalPor = False AndAlso Me.iTaghvim(i).RadifDovomPor = False Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            ElseIf Me.iTaghvim(i).RadifAvalPor = True Then
                                BargardandanCelYadavari(i, 2, rdf, col)
                                Me.iTaghvim(i).RadifDovomPor = True
                            ElseIf Me.iTaghvim(i).RadifDovomPor = True Then
                                BargardandanCelYadavari(i, 1, rdf, col)
                                Me.iTaghvim(i).RadifAvalPor = True
                            End If
                            Dim btn As New Button
                            'Style 
                            AddHandler btn.Click, AddressOf Me.btnRokhdad_Click
                            btn.Style = styleC


                            ' The Gregorian colors from settings mark the third calendar's
                            ' buttons.
                            btn.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadMiladi)
                            btn.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadMiladi)
                            btn.Tag = CStr(filename) & ":" & R.@ID
                            btn.Content = R.@Onvan
                            If col = 0 Or col = 7 Or col = 14 Or col = 21 Or col = 28 Or col = 35 Then
                                btn.Margin = New Thickness(-1.5, 0, 0, 0)
                            End If
                            Grid.SetColumn(btn, col)
                            Grid.SetRow(btn, rdf)
                            Grid.SetColumnSpan(btn, 1)


                            Me.grdRoozha.Children.Add(btn)

                        End If
                        Me.iTaghvim(i).TedadBishtar += 1
                    Next
                End If

                roozP = Nothing : roozD = Nothing : roozM = Nothing
                tarikhsh = Nothing : sh = Nothing : sr = Nothing
                mh = Nothing : mr = Nothing
            Next

            rd = Nothing

        Next

        rd = Nothing
        ' The converter is released only after the loops over all packs and cells are done.
        ghamary.Dispose()
        rdf = Nothing : col = Nothing
        GC.Collect()

    End Sub

#End Region

#Region "Wiki"

    ''' <summary>
    ''' Every event button shares this handler; its Tag ("pack:ID") names the pack item whose
    ''' picture and text NamayeshWiki shows in the popup.
    ''' </summary>
    Private Sub btnRokhdad_Click(sender As Object, e As RoutedEventArgs)
        ' Tag is read late-bound from sender. The popup and its picture, document and link
        ' controls are passed in so NamayeshWiki can fill them.
        NamayeshWiki(CStr(sender.Tag), Wiki, imgWiki, fdrWiki, txtbBishtar)
    End Sub

    Private Sub txtbBastan_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles txtbBastan.MouseDown
        ' Clicking the close text just hides the popup; its content stays until the next
        ' NamayeshWiki call replaces it.
        Wiki.IsOpen = False
    End Sub

    ''' <summary>
    ''' NamayeshWiki puts the item's further-reading link in Tag (and hides this text when there
    ''' is none).
    ''' </summary>
    Private Sub txtbBishtar_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles txtbBishtar.MouseDown
        ' Process.Start passes the link string to the operating system shell, which opens it in
        ' the default handler for that kind of address.
        Process.Start(CStr(txtbBishtar.Tag))
    End Sub

    Private Sub txtbBastan_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtbBastan.MouseEnter
        ' The underline appears only while the pointer is over the close text, and MouseLeave
        ' removes it.
        txtbBastan.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBastan_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtbBastan.MouseLeave
        txtbBastan.TextDecorations = Nothing
    End Sub

    Private Sub txtbBishtar_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtbBishtar.MouseEnter
        ' The further-reading link gets the same hover underline, removed again on MouseLeave.
        txtbBishtar.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBishtar_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles txtbBishtar.MouseLeave
        txtbBishtar.TextDecorations = Nothing
    End Sub

#End Region

End Class
