' Refreshes delivery statuses of sent text messages kept in a local XML store, from a dialog whose
' button starts the work. The click handler shows a busy state and calls the worker method. The
' worker loads the store, marks stale messages, and asks the ServiceSunCal web service for the
' codes of the rest in one batched call. It writes the codes back as Vazeyat attributes, saves,
' and closes the dialog, unless an error reply keeps it open or opens the Login window.
Imports System.Net
Imports System.Windows
Imports System.Xml.Linq

Class AkharinVazeyat

    Private Sub DaryaftAkharinVazeyat()
        Dim xmlDoc As XDocument = XDocument.Load(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")

        ' The query is lazy and re-runs on each Count and For Each, so Vazeyat changes made later
        ' in this method change what it yields.
        Dim bastehaysSMS As IEnumerable(Of XElement) = xmlDoc.Descendants(XName.Get("Item", "http://tempuri.org/PayamResan.xsd")).Where(Function(x) x.@Vazeyat <> TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.ResidehbeGooshy AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.NarisdehBeGooshy AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.ResidehbeGooshy AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.NarisdehBeMokhaberat AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.VazeyatNamoshakhas AndAlso x.@Vazeyat <> TavabeSMS.BargashtiTavabeSMS.ListSeiah)


        ' With nothing pending, the dialog closes with a false result and no web call is made.
        If bastehaysSMS.Count < 1 Then
            xmlDoc = Nothing
            bastehaysSMS = Nothing
            DialogResult = False
            Exit Sub
        End If

        Dim forKhoroosh As Boolean = False

        Dim WebService As ServiceSunCal.WebServiceSunCalendar = New ServiceSunCal.WebServiceSunCalendar

        ' The age test uses the absolute hour difference, so sent 13 hours ago qualifies as stale
        ' and sent 12 hours ago does not.
        Dim bastehayGhadimi As IEnumerable(Of XElement) = bastehaysSMS.Where(Function(x) Math.Abs(DateDiff(DateInterval.Hour, CDate(x.@TarikhErsal), Now)) > 12)

        If bastehayGhadimi.Count > 0 Then

            For Each xe As XElement In bastehayGhadimi
                ' Marking a message as unknown takes it out of the pending filter, so it is never
                ' sent to the web service.
                xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.VazeyatNamoshakhas
            Next

            ' Saving here keeps the stale marks even if the web call fails later.
            xmlDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")

            bastehayGhadimi.Remove()
        End If

        ' Re-running the filter after the stale marking can leave nothing pending, which again
        ' closes the dialog with false.
        If bastehaysSMS.Count < 1 Then
            xmlDoc = Nothing
            bastehaysSMS = Nothing
            DialogResult = False
            Exit Sub
        End If

        ' IDs are copied in enumeration order, which the reply loop relies on to match each
        ' returned code to its element.
        Dim bastehaySMSArray(bastehaysSMS.Count - 1) As Long
        Dim tedadBastehaySMS As Integer = 0

        For Each xe As XElement In bastehaysSMS
            bastehaySMSArray(tedadBastehaySMS) = xe.@Yekta
            tedadBastehaySMS += 1
        Next

        tedadBastehaySMS = 0

        Dim intVazeyatha() As Integer = Nothing

        Try
            txtbInfo.Text = "در حال دریافت وضعیت پیام ها ..."
            ' Pumps window messages so the status text is drawn before the synchronous web call
            ' blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            intVazeyatha = WebService.NatijehSMS(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, bastehaySMSArray)

            Dim i As Integer = 0

            For Each xe As XElement In bastehaysSMS

                ' Any code below -1 is an error reply. Throwing jumps to the catch, which shows
                ' the first code below -1 and stops the update.
                If intVazeyatha(i) >= -1 Then

                    ' A code such as 3 matches no branch, leaving Vazeyat unchanged, but i still
                    ' advances.
                    If intVazeyatha(i) = -1 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.VazeyatNamoshakhas
                    ElseIf intVazeyatha(i) = 0 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.DarSafErsal
                    ElseIf intVazeyatha(i) = 1 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.ResidehbeGooshy
                    ElseIf intVazeyatha(i) = 2 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.NarisdehBeGooshy
                    ElseIf intVazeyatha(i) = 5 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.ListSeiah
                    ElseIf intVazeyatha(i) = 8 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.ResidehBeMokhaberat
                    ElseIf intVazeyatha(i) = 16 Then
                        xe.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.NarisdehBeMokhaberat
                    End If

                    i += 1

                Else
                    Throw New Exception
                End If

            Next
            i = 0

        Catch ex As WebException
            ' A network failure returns without saving reply statuses; only the stale marks saved
            ' earlier persist.
            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            System.Windows.Forms.Application.DoEvents()
            Exit Sub

        Catch ex As Exception

            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)


            ' A fault before any reply leaves the dialog open. Code -30 opens the login window;
            ' other codes below -1 leave the dialog open without saving.
            If intVazeyatha Is Nothing Then
                txtbInfo.Text = "خطای نا مشخص"
                Exit Sub
            End If
            Dim vazeyatBargashty = From s As Integer In intVazeyatha Where s < -1

            If vazeyatBargashty.Count > 0 Then
                txtbInfo.Text = TabdilBargashtySMSBeTozih(vazeyatBargashty.ElementAt(0))

                ' Jumping to Khoroosh skips the final save and DialogResult, so statuses applied
                ' before the failing code are not written.
                If vazeyatBargashty.ElementAt(0) = TavabeSMS.BargashtiTavabeSMS.Login Then
                    forKhoroosh = True
                    GoTo Khoroosh
                Else
                    Exit Sub
                End If

            End If

            ' Reached when the failure carried no code below -1, such as a reply shorter than the
            ' ID list; partial updates are saved and execution continues to the final save and a
            ' true result.
            System.Windows.Forms.Application.DoEvents()
            xmlDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
        End Try

        bastehaySMSArray = Nothing
        intVazeyatha = Nothing

        bastehaySMSArray = Nothing
        intVazeyatha = Nothing

        xmlDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")

        xmlDoc = Nothing
        bastehaysSMS = Nothing
        ' Setting DialogResult closes the window shown with ShowDialog and returns true to its
        ' caller.
        DialogResult = True

Khoroosh:
        If forKhoroosh Then
            ' The Login window opens at this dialog's position and blocks until closed, while this
            ' dialog's DialogResult stays unset.
            Dim khoroosh As New Login
            khoroosh.Top = Me.Top
            khoroosh.Left = Me.Left
            khoroosh.Owner = Parent
            khoroosh.ShowDialog()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Shows the connecting text and Farayand state and pumps messages so they appear before the
    ''' update runs on the UI thread.
    ''' </summary>
    Private Sub btnDaryaft_Click(sender As Object, e As RoutedEventArgs) Handles btnDaryaft.Click
        txtbInfo.Text = "در حال برقراری ارتباط ..."
        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        System.Windows.Forms.Application.DoEvents()
        DaryaftAkharinVazeyat()
    End Sub
End Class
