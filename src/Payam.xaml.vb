' Shows due reminders in a small window at the bottom-right of the work area and lets the user
' page through, snooze or delete them. Callers first queue reminder IDs with AfzoodanPayam, then
' call GerftanEtelaatPayamHa, which reads each new ID's details from Yadavariha.xml into
' FehrestPaymHa; Loaded then shows the first item. ShomarehKonoony is the shared cursor into
' FehrestPaymHa, and BoroBaady and BoroGhably move it with wraparound. Viewing an item recomputes
' its next reminder time once and writes it to FehrestEntezar.xml; snoozing and deleting also edit
' that file, drop the item and move the cursor.
Imports System.Linq
Imports System.Xml.Linq
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Threading
Partial Public Class Payam
    ''' <summary>
    ''' IDs queued for display, kept free of duplicates by AfzoodanPayam; the nav buttons are
    ''' enabled from its count.
    ''' </summary>
    Private FehrestIDPayamHa As New StringCollection
    ''' <summary>
    ''' Loaded reminder items, in the order their IDs were first read; the cursor indexes into this
    ''' list.
    ''' </summary>
    Private FehrestPaymHa As New PayamHa
    ''' <summary>
    ''' Starts at -1 so the first BoroBaady call, made from Loaded, lands on index 0.
    ''' </summary>
    Private ShomarehKonoony As SByte = -1

    Public Sub New()
        InitializeComponent()
        Me.Topmost = My.Settings.PanjrehPayamOnTop
    End Sub

    ''' <summary>
    ''' A repeated ID returns before the sound or the button state are touched, so a reminder that
    ''' is already queued does not ring twice.
    ''' </summary>
    Public Sub AfzoodanPayam(ByVal IDYadavari As String)
        If FehrestIDPayamHa.Contains(IDYadavari) Then Return
        FehrestIDPayamHa.Add(IDYadavari)
        ' The setting holds a sound file name under ./Payam/Seda, and "0" means play nothing.
        If My.Settings.ZangHoshdarPanjrehPayam <> "0" Then
            myMedia.Source = New Uri("./Payam/Seda/" & My.Settings.ZangHoshdarPanjrehPayam, UriKind.RelativeOrAbsolute)
            myMedia.Play()
        End If
        ' Paging only makes sense with two or more reminders; with one, both buttons stay
        ' disabled.
        If FehrestIDPayamHa.Count > 1 Then
            btnBaady.IsEnabled = True
            btnGhably.IsEnabled = True
        Else
            btnBaady.IsEnabled = False
            btnGhably.IsEnabled = False
        End If
    End Sub

    Public Sub GerftanEtelaatPayamHa()
        Dim Yadavariha As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Dim GirandeYek As XElement
        Dim PayamHa As PayamHaItem
        Dim Id As String = Nothing

        ' Only IDs not yet in FehrestPaymHa are read, so calling this again after more
        ' AfzoodanPayam calls loads just the new ones and keeps the existing items and their Sync
        ' flags.
        For Each Id In FehrestIDPayamHa
            If Not FehrestPaymHa.AyaHast(Id.ToString) Then
                GirandeYek = (From elm In Yadavariha.Descendants("{http://tempuri.org/Yadavariha.xsd}Item")
                              Where elm.Descendants("{http://tempuri.org/Yadavariha.xsd}ID").Value = Id).FirstOrDefault
                ' Sync starts False so the next reminder time is worked out the first time the
                ' item is shown.
                PayamHa = New PayamHaItem(GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}ID").Value, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}Koja").Value, _
                                          GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}TarikhShoro").Value, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}TarikhPayan").Value, _
                                          GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}Tekrar").Value, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}ZamanYadavari").Value, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}Onvan").Value, _
                                          GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}Matn").Value, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}SMS").Value, False, GirandeYek.Elements("{http://tempuri.org/Yadavariha.xsd}GoogleCalendar").Value)
                FehrestPaymHa.Add(PayamHa)
                GirandeYek = Nothing
                PayamHa = Nothing
                ' The "Khabar" state flags that new reminders arrived; a mouse click on the window
                ' returns it to "None".
                VisualStateManager.GoToElementState(LayoutRoot, "Khabar", True)
            End If
        Next
        ' Refreshes the "current / total" counter because the total may have grown while the
        ' cursor stayed put.
        txtbKodam.Text = String.Format("{0} / {1}", ShomarehKonoony + 1, FehrestPaymHa.Count)
        Id = Nothing
        Yadavariha = Nothing
    End Sub

    Private Sub BoroBaady()
        ' Wraps forward: with 3 items at index 2, the cursor is set to -1 and then becomes 0.
        If ShomarehKonoony = FehrestPaymHa.Count - 1 Then ShomarehKonoony = -1
        ShomarehKonoony += 1
        Dim Item = FehrestPaymHa.Item(ShomarehKonoony)
        txtbOnvan.Text = Item.Onvan
        txtbMatn.Text = Item.Matn
        txtbKodam.Text = String.Format("{0} / {1}", ShomarehKonoony + 1, FehrestPaymHa.Count)
        txtbKojaVaSaat.Text = String.Format("{0} - {1}", Item.Koja, BargardandanTarikh(Item.TarikhShoro, True))
        ' Sync runs at most once per item, because it sets the flag that this check reads.
        If Item.Sync = False Then Call Sync(Item)
    End Sub

    Private Sub BoroGhably()
        ' Wraps backward: at index 0 with 3 items the cursor becomes 3, then 2, the last item.
        If ShomarehKonoony = 0 Then ShomarehKonoony = FehrestPaymHa.Count
        ShomarehKonoony -= 1
        Dim Item = FehrestPaymHa.Item(ShomarehKonoony)
        txtbOnvan.Text = Item.Onvan
        txtbMatn.Text = Item.Matn
        txtbKodam.Text = String.Format("{0} / {1}", ShomarehKonoony + 1, FehrestPaymHa.Count)
        txtbKojaVaSaat.Text = String.Format("{0} - {1}", Item.Koja, BargardandanTarikh(Item.TarikhShoro, True))
        If Item.Sync = False Then Call Sync(Item)
    End Sub

    Private Sub Sync(ByRef item As PayamHaItem)
        ' The day parts come from TaghvimShamsi.Shamsi and are read back through PersianCalendar;
        ' seconds are dropped so times compare at minute precision.
        Dim TarikhShoro As New Date(TaghvimShamsi.Shamsi.GetYear(item.TarikhShoro), TaghvimShamsi.Shamsi.GetMonth(item.TarikhShoro), TaghvimShamsi.Shamsi.GetDayOfMonth(item.TarikhShoro), item.TarikhShoro.Hour, item.TarikhShoro.Minute, 0, 0, New Globalization.PersianCalendar)
        Dim TarikhPayan As New Date(TaghvimShamsi.Shamsi.GetYear(item.TarikhPayan), TaghvimShamsi.Shamsi.GetMonth(item.TarikhPayan), TaghvimShamsi.Shamsi.GetDayOfMonth(item.TarikhPayan), item.TarikhPayan.Hour, item.TarikhPayan.Minute, 0, 0, New Globalization.PersianCalendar)
        Dim MohasebehTarikhYadavari As New MohasebehTarikhYadavari(TarikhShoro, TarikhPayan, item.Zoodtar, item.Tekrar)
        Dim ZamanYadavari = MohasebehTarikhYadavari.MohasebehNazdiktarinTarikhYadavari
        ' A result equal to the default Date means no further occurrence, so the reminder leaves
        ' the waiting list instead of being rescheduled.
        If ZamanYadavari <> Nothing Then
            BeRoozResanyFehrestEntezar(item.IDYadavari, ZamanYadavari)
        Else
            HazfPayamAzFehrestEntezar(item.IDYadavari)
        End If
        TarikhShoro = Nothing
        TarikhPayan = Nothing
        item.Sync = True
        MohasebehTarikhYadavari = Nothing
        ZamanYadavari = Nothing
    End Sub

    Private Sub BeRoozResanyFehrestEntezar(ByVal IDYadavari As String, ByVal ZamanYadavari As Date)
        Dim Doc As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        ' The query is deferred; Count and FirstOrDefault each run it against the loaded document.
        Dim Query = From elm In Doc.Descendants("{http://tempuri.org/FehrestEntezar.xsd}ItemEntezar")
                    Where elm.@IDYadavari = IDYadavari
        If Query.Count = 0 Then
            'Add new element here
            Dim NewItemEntezar As XNamespace = Doc.Root.Name.NamespaceName
            ' The new element takes the root's namespace so it matches the ItemEntezar lookup
            ' above.
            Dim Tag As New XElement(NewItemEntezar + "ItemEntezar")
            Tag.Add(New XAttribute("IDYadavari", IDYadavari))
            Tag.Add(New XAttribute("ZamanYadavari", ZamanYadavari))
            Doc.Root.Add(Tag)
        Else
            ' Existing entries are rewritten with the sortable "s" pattern, which keeps seconds
            ' but no fraction or offset.
            Query.FirstOrDefault.@ZamanYadavari = Format(ZamanYadavari, "s")
        End If
        Doc.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        Query = Nothing
        Doc = Nothing
    End Sub

    Private Sub MoallaghKon()
        Dim Item = FehrestPaymHa.Item(ShomarehKonoony)
        ' Rounds now down to the whole minute before adding the snooze length: at 10:17:45 with 5
        ' minutes, the reminder is set for 10:22:00.
        Dim ZamanYadavari As New Date(DateAndTime.Now.Year, DateAndTime.Now.Month, DateAndTime.Now.Day, DateAndTime.Now.Hour, DateAndTime.Now.Minute, 0)
        ZamanYadavari = ZamanYadavari.AddMinutes(My.Settings.DaghighehMoallagh)
        BeRoozResanyFehrestEntezar(Item.IDYadavari, ZamanYadavari)
        FehrestPaymHa.Remove(Item)
        ' The ID leaves the queue too, so the snoozed reminder can be queued again when it is due.
        FehrestIDPayamHa.Remove(Item.IDYadavari)
        ' Stepping back one and calling BoroBaady shows whichever item moved into the freed slot.
        ' If the last item was removed, it wraps to index 0: with 3 items at index 2, the count
        ' drops to 2, the cursor to 1, and BoroBaady wraps.
        If FehrestPaymHa.Count > 0 Then
            ShomarehKonoony -= 1
            BoroBaady()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub HazfPayam()
        Dim Item = FehrestPaymHa.Item(ShomarehKonoony)
        ' The reminder is removed from the waiting list, the reminder store and, when present, its
        ' SMS and calendar entries, so it cannot fire again.
        HazfPayamAzFehrestEntezar(Item.IDYadavari)
        HazfPayamAzYadavari(Item.IDYadavari)
        If IsNothing(Item.SMS) = False Then HazfPayamAzSMS(Item.SMS)
        If IsNothing(Item.GooCal) = False Then HazfYadavariAzGooCal(Item.GooCal)
        FehrestPaymHa.Remove(Item)
        ' The deleted reminder is no longer in Yadavariha.xml, so its ID must not be looked up again.
        FehrestIDPayamHa.Remove(Item.IDYadavari)
        If My.Settings.PinMinCal Then
            Dim minCal As wMinCal = Nothing
            ' The mini calendar is found by the type name in each open window's ToString, and only
            ' the first match is refreshed.
            For Each ctrl As Window In Application.Current.Windows
                If ctrl.ToString.Contains("wMinCal") Then
                    minCal = CType(ctrl, wMinCal)
                    minCal.RefreshMinCal()
                    Exit For
                End If
            Next
        End If
        If FehrestPaymHa.Count > 0 Then
            ShomarehKonoony -= 1
            BoroBaady()
        Else
            Me.Close()
        End If
    End Sub

#Region "Zirsakht Hay"

    Private Sub btnGhably_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnGhably.Click
        BoroGhably()
    End Sub

    Private Sub btnBaady_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBaady.Click
        BoroBaady()
    End Sub

    ''' <summary>
    ''' Docks the window to the bottom-right corner of the work area, leaving the taskbar clear, and
    ''' shows the first item. FehrestPaymHa must already hold at least one item at this point.
    ''' </summary>
    Private Sub Payam_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim ResolusyanKar As Rect = SystemParameters.WorkArea
        Me.Left = ResolusyanKar.Right - Me.Width
        Me.Top = ResolusyanKar.Bottom - Me.Height
        Me.Tag = "Hast"
        BoroBaady()
    End Sub

    Private Sub Payam_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        ' Any click clears the "Khabar" highlight set when new reminders were loaded.
        VisualStateManager.GoToElementState(LayoutRoot, "None", True)
    End Sub

    Private Sub Payam_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyDown
        Select Case e.Key
            ' PageUp and Left raise btnBaady's Click, and PageDown and Right raise btnGhably's, so
            ' keys go through the same handlers as the buttons.
            Case Input.Key.Prior, Input.Key.Left
                btnBaady.RaiseEvent(New RoutedEventArgs(System.Windows.Controls.Primitives.ButtonBase.ClickEvent))
                e.Handled = True
            Case Input.Key.Next, Input.Key.Right
                btnGhably.RaiseEvent(New RoutedEventArgs(System.Windows.Controls.Primitives.ButtonBase.ClickEvent))
                e.Handled = True
            Case Input.Key.F1
                AvardanHelp("Topic_PanjrehPayam.htm")
                e.Handled = True
            Case Input.Key.End
            Case Input.Key.Home
            Case Input.Key.Up
        End Select
    End Sub

    Private Sub Payam_SizeChanged(ByVal sender As System.Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        Dim ResolusyanKar As Rect = SystemParameters.WorkArea
        Me.Left = ResolusyanKar.Right - Me.Width
        ' ActualHeight holds the height after layout, so the bottom edge stays on the work area
        ' when the content changes size.
        Me.Top = ResolusyanKar.Bottom - Me.ActualHeight
    End Sub

    Private Sub btnMoallagh_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnMoallagh.Click
        MoallaghKon()
    End Sub

    Private Sub btnHazf_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnHazf.Click
        HazfPayam()
    End Sub

    Private Sub btnBastan_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnBastan.Click
        Me.Close()
    End Sub

#End Region
End Class
