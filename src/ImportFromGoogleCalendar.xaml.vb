' Lets the user fetch events in a date range from the signed-in user's primary Google calendar,
' tick some of them and import those as local reminders. btnGooCalConnect_Click turns the Shamsi
' date pickers into Gregorian dates and calls GetEventByDate, which signs in through
' initGoogleCalService and fills dt, the list shown by dtYadavariHa. btnOK_Click walks the ticked
' rows. For each one it first tags the Google event with a fresh SunCalSyncID through SetSyncID,
' and only if that succeeds does ZakhirehPayam write it to Yadavariha.xml, GooCal.xml and, when a
' next reminder time exists, FehrestEntezar.xml. Tagged events are skipped by later fetches, so
' they are not listed again.
Imports System.Collections.Generic
Imports Google.Apis.Calendar.v3
Imports Google.Apis.Calendar.v3.Data
Imports Google.Apis.Auth.OAuth2
Imports System.IO
Imports System.Threading
Imports Google.Apis.Util
Imports Google.Apis.Services
Imports Google.Apis.Util.Store
Imports System.Windows

Partial Public Class ImportFromGoogleCalendar

    ''' <summary>
    ''' Rows shown in the grid. GetEventByDate empties and refills it, and btnOK_Click removes each
    ''' row it imports.
    ''' </summary>
    Private dt As New List(Of ImportGooCalItem)
    ' Shared with the sync dialog (HamahangSaziSMS), which signs in and builds the service through them.
    Private Shared scopes As IList(Of String) = New List(Of String)
    ''' <summary>
    ''' Left Nothing after a failed sign-in, and btnGooCalConnect_Click checks for that.
    ''' </summary>
    Friend Shared service As CalendarService
    ''' <summary>
    ''' The Calendar API alias for the signed-in user's main calendar.
    ''' </summary>
    Friend Const primaryCal As String = "primary"

    ''' <summary>
    ''' Clears dt before signing in, so a failure leaves an empty list. If service is Nothing, the
    ''' service.Events call throws, and btnGooCalConnect_Click catches it.
    ''' </summary>
    Private Sub GetEventByDate(ByVal dAz As DateTime, ByVal dTa As DateTime)
        dt.Clear()
        initGoogleCalService()

        ' Define parameters of request.
        Dim request As EventsResource.ListRequest = service.Events.List(primaryCal)
        request.TimeMin = dAz
        request.TimeMax = dTa
        request.ShowDeleted = False
        ' Expands recurring events into separate instances, which the API requires before results
        ' can be ordered by start time.
        request.SingleEvents = True
        request.OrderBy = EventsResource.ListRequest.OrderByEnum.StartTime

        ' List events, page by page: Google splits a long range into pages, each naming the next.
        Dim events As Events
        Do
            events = request.Execute()
            For Each eventItem As [Event] In events.Items
                Try
                    ' An event already imported holds SunCalSyncID; the lookup throws for any other,
                    ' and that event is listed.
                    Dim syncID As String = eventItem.ExtendedProperties.[Private]("SunCalSyncID")
                Catch ex As Exception
                    ' All-day events carry only Start.Date, as a date string; timed events carry
                    ' Start.DateTime, turned into text in the current culture. btnOK_Click later
                    ' parses both strings back with CDate.
                    If eventItem.Start.Date IsNot Nothing Then
                        dt.Add(New ImportGooCalItem(eventItem.Id, False, eventItem.Summary, eventItem.Location, eventItem.Description, eventItem.Start.Date, eventItem.End.Date, True))
                    Else
                        dt.Add(New ImportGooCalItem(eventItem.Id, False, eventItem.Summary, eventItem.Location, eventItem.Description, eventItem.Start.DateTime.ToString, eventItem.End.DateTime.ToString, False))
                    End If
                End Try
            Next
            ' Each page names the next one; the loop stops on the first page whose NextPageToken
            ' is Nothing.
            request.PageToken = events.NextPageToken
        Loop While events.NextPageToken IsNot Nothing
        dtYadavariHa.DataContext = dt
        dtYadavariHa.Items.Refresh()
    End Sub

    ''' <summary>
    ''' Blocks on AuthorizeAsync. A token cached in the "SunCalendar" FileDataStore under the key
    ''' "user" is reused; otherwise a browser sign-in is needed. Failures arrive wrapped by .Result
    ''' and are caught in initGoogleCalService.
    ''' </summary>
    Private Shared Function loginGoogleCal() As UserCredential
        scopes.Add(CalendarService.Scope.Calendar)
        Dim credential As UserCredential
        Dim clientSec As New ClientSecrets() With {.ClientId = "YOUR_CLIENT_ID.apps.googleusercontent.com",
                                                   .ClientSecret = DataProtector.Decrypt("WtFEVxFJvzvwTIa58UyV56M0dtu73Oe7oNs+nwD6yKD=")}
        credential = GoogleWebAuthorizationBroker.AuthorizeAsync(clientSec, scopes, "user", CancellationToken.None, New FileDataStore("SunCalendar", False)).Result
        Return credential
    End Function

    ''' <summary>
    ''' Builds a new service on every call, so each fetch and each SetSyncID signs in again, usually
    ''' from the cached token.
    ''' </summary>
    Friend Shared Sub initGoogleCalService()
        ' The service is shared, so a failed sign-in must not leave an earlier one (say, from before a logout).
        service = Nothing
        Try
            service = New CalendarService(New BaseClientService.Initializer With {.HttpClientInitializer = loginGoogleCal(),
                                                                                  .ApplicationName = "SunCalendar"})
        Catch ex As System.IO.FileLoadException
            If MessageBox.Show("برای استفاده از این قابلیت باید بروزرسانی زیر را از سایت مایکروسافت دریافت کنید ." & vbCr & "KB2468871 نسخه دوم" & vbCr & "آیا مایل هستید شما را به صفحه مورد نظر منتقل کنیم ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.Yes Then
                Process.Start(My.Settings.KB2468871)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the event, replaces its whole ExtendedProperties with a new set holding only the
    ''' private SunCalSyncID key, and writes it back. Returns False on any failure, including a
    ''' Nothing service.
    ''' </summary>
    Private Function SetSyncID(ByVal eID As String, ByVal syncID As String) As Boolean
        Try
            initGoogleCalService()
            Dim item As [Event] = service.Events.Get(primaryCal, eID).Execute
            Dim extendedProper As New Google.Apis.Calendar.v3.Data.Event.ExtendedPropertiesData
            extendedProper.[Private] = New Dictionary(Of String, String)
            extendedProper.[Private].Add("SunCalSyncID", syncID)
            item.ExtendedProperties = extendedProper
            service.Events.Update(item, primaryCal, eID).Execute()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves one imported event as a reminder. The GooCal.xml rows are written before
    ''' Yadavariha.xml is saved, and the pending-list entry is added last.
    ''' </summary>
    Private Sub ZakhirehPayam(ByVal Onvan As String, ByVal Matn As String, ByVal Makan As String, ByVal TamamRooz As Boolean, ByVal TarikhShoro As Date, ByVal TarikhPayan As Date, ByVal Vazeyat As Byte, ByVal SunCalSyncID As String)
        Dim TarikhYadavari As New MohasebehTarikhYadavari(TarikhShoro, TarikhPayan, 0, 0)
        Dim xmlYadariha As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")

        Dim ns As System.Xml.Linq.XNamespace = xmlYadariha.Root.Name.NamespaceName
        Debug.WriteLine("XDocument.Load")
        ' Google's all-day end is the start of the day after the event. Taking off one second
        ' gives 23:59:59 of the last day.
        If TamamRooz = True Then
            TarikhPayan = TarikhPayan.AddSeconds(-1)
        Else
            ' A nonzero remainder counts as True, so start and end are floored to a multiple of
            ' five minutes, for example 10:13 to 10:10.
            While TarikhShoro.Minute Mod 5
                TarikhShoro = TarikhShoro.AddMinutes(-1)
            End While
            While TarikhPayan.Minute Mod 5
                TarikhPayan = TarikhPayan.AddMinutes(-1)
            End While
        End If
        Dim IDYadavari As Guid = Guid.NewGuid()
        Dim item As New System.Xml.Linq.XElement(ns + "Item")
        item.Add(New System.Xml.Linq.XElement(ns + "ID", IDYadavari))
        item.Add(New System.Xml.Linq.XElement(ns + "Onvan", Onvan))
        item.Add(New System.Xml.Linq.XElement(ns + "Matn", Matn))
        item.Add(New System.Xml.Linq.XElement(ns + "Koja", Makan))
        item.Add(New System.Xml.Linq.XElement(ns + "TamamRooz", TamamRooz))
        item.Add(New System.Xml.Linq.XElement(ns + "TarikhShoro", TarikhShoro))
        item.Add(New System.Xml.Linq.XElement(ns + "TarikhPayan", TarikhPayan))
        item.Add(New System.Xml.Linq.XElement(ns + "Tekrar", CByte(0)))
        item.Add(New System.Xml.Linq.XElement(ns + "Vazeyat", Vazeyat))
        ' Groups this reminder's GooCal.xml rows; the same value is stored in the item's
        ' GoogleCalendar element.
        Dim GooCalID As Guid = Guid.NewGuid()
        Dim tarYadavariha() As Date = TarikhYadavari.MohasebehTarikhHayYadavariKamel
        ' Minutes between the start and end clock times, with the dates ignored. For example,
        ' 10:10 to 11:25 gives 75, and an all-day 00:00 to 23:59 gives 1439.
        Dim Bazeh As Long = Math.Abs(DateDiff(DateInterval.Minute, New Date(Now.Year, Now.Month, Now.Day, TarikhShoro.Hour, TarikhShoro.Minute, 0), New Date(Now.Year, Now.Month, Now.Day, TarikhPayan.Hour, TarikhPayan.Minute, 0), FirstDayOfWeek.Saturday, FirstWeekOfYear.Jan1))
        ZakhirehDarGooCal(GooCalID, Onvan, Matn, Makan, tarYadavariha, Bazeh, SunCalSyncID, TamamRooz)
        item.Add(New System.Xml.Linq.XElement(ns + "GoogleCalendar", GooCalID.ToString))
        GooCalID = Nothing
        Bazeh = 0
        tarYadavariha = Nothing

        item.Add(New System.Xml.Linq.XElement(ns + "ZamanYadavari", CByte(0)))
        Dim itemRoot As System.Xml.Linq.XElement = xmlYadariha.Root
        itemRoot.Add(item)
        xmlYadariha.Save(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Debug.WriteLine("xmlYadariha.Save")
        ns = Nothing
        itemRoot = Nothing
        xmlYadariha = Nothing
        ' A Nothing result, the default Date, means no upcoming time, so nothing is queued.
        Dim ZamanYadavari As Date = TarikhYadavari.MohasebehNazdiktarinTarikhYadavari()
        If ZamanYadavari <> Nothing Then
            ZakhirehDarFehrestEntezar(IDYadavari.ToString, ZamanYadavari)
        End If
        TarikhYadavari = Nothing
        ZamanYadavari = Nothing
    End Sub

    ''' <summary>
    ''' Loads FehrestEntezar.xml, appends one ItemEntezar that carries the reminder ID and time as
    ''' attributes, and saves the whole file.
    ''' </summary>
    Private Sub ZakhirehDarFehrestEntezar(ByVal IDYadavari As String, ByVal ZamanYadavari As Date)
        Dim xFehrestEntezar As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        Dim ns As System.Xml.Linq.XNamespace = xFehrestEntezar.Root.Name.NamespaceName
        Dim item As New System.Xml.Linq.XElement(ns + "ItemEntezar")
        item.Add(New System.Xml.Linq.XAttribute("IDYadavari", IDYadavari))
        item.Add(New System.Xml.Linq.XAttribute("ZamanYadavari", ZamanYadavari))
        Dim itemRoot As System.Xml.Linq.XElement = xFehrestEntezar.Root
        itemRoot.Add(item)
        xFehrestEntezar.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        ns = Nothing
        itemRoot = Nothing
        xFehrestEntezar = Nothing
    End Sub

    ''' <summary>
    ''' Appends one Item per non-default date in TarikhYadavari, each carrying the Google sync ID,
    ''' the group ID and an end time BazehZamany minutes after its start.
    ''' </summary>
    Private Sub ZakhirehDarGooCal(IDGorooh As Guid, Onvan As String, Matn As String, Koja As String, TarikhYadavari() As Date, BazehZamany As Long, mySyncID As String, TamamRooz As Boolean)
        Dim xDoc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Dim itemRoot As System.Xml.Linq.XElement = xDoc.Root
        Dim ns As System.Xml.Linq.XNamespace = xDoc.Root.Name.NamespaceName
        Debug.WriteLine("xDoc ")
        ' XAttribute throws on a Nothing value, so missing texts become empty strings.
        If String.IsNullOrEmpty(Onvan) = True Then
            Onvan = ""
        End If
        If String.IsNullOrEmpty(Matn) = True Then
            Matn = ""
        End If
        If String.IsNullOrEmpty(Koja) = True Then
            Koja = ""
        End If

        For Each TYadavari As Date In TarikhYadavari
            If TYadavari <> Nothing Then
                Dim item As New System.Xml.Linq.XElement(ns + "Item")
                item.Add(New System.Xml.Linq.XAttribute("IDGooCal", mySyncID))
                item.Add(New System.Xml.Linq.XAttribute("Onvan", Onvan))
                item.Add(New System.Xml.Linq.XAttribute("Matn", Matn))
                item.Add(New System.Xml.Linq.XAttribute("Koja", Koja))
                item.Add(New System.Xml.Linq.XAttribute("IDDasteh", IDGorooh.ToString))
                ' The "s" format writes yyyy-MM-ddTHH:mm:ss, independent of culture.
                item.Add(New System.Xml.Linq.XAttribute("TarikhYadavari", TYadavari.ToString("s")))
                item.Add(New System.Xml.Linq.XAttribute("TamamRooz", TamamRooz))
                ' For example, a 10:10 start with BazehZamany 75 ends at 11:25.
                Dim tarPayan As Date = TYadavari.AddMinutes(BazehZamany)
                item.Add(New System.Xml.Linq.XAttribute("TarikhYadavariPayan", tarPayan.ToString("s")))
                ' Every new row starts in the ErsalShodeh state, stored as a signed byte.
                item.Add(New System.Xml.Linq.XAttribute("Vazeyat", CSByte(TavabeGooCal.VazeyatYadaravriGoogle.ErsalShodeh)))
                itemRoot.Add(item)
                tarPayan = Nothing
            End If
        Next
        xDoc.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        ns = Nothing
        itemRoot = Nothing
        xDoc = Nothing
    End Sub

    Private Sub btnGooCalConnect_Click(sender As Object, e As RoutedEventArgs) Handles btnGooCalConnect.Click
        ' The end date is set to 23:59:59 so that events on the last chosen day are included.
        Dim Dtamrooz As Date = ShamsiToMiladi(dtpTa.SalEntekhaby, dtpTa.MahEntekhaby, dtpTa.RoozEntekhaby)
        Try
            GetEventByDate(ShamsiToMiladi(dtpAz.SalEntekhaby, dtpAz.MahEntekhaby, dtpAz.RoozEntekhaby), New Date(Dtamrooz.Year, Dtamrooz.Month, Dtamrooz.Day, 23, 59, 59))
        Catch ex As Exception
            Debug.WriteLine("Khata Dar Etesal Be Google Calendar" & vbCr & ex.Message)
            ' The list was cleared, so it is redrawn empty; a failed sign-in was shown by initGoogleCalService.
            dtYadavariHa.Items.Refresh()
            ' A Nothing service means sign-in failed and initGoogleCalService has already reported
            ' it.
            If service IsNot Nothing Then MsgBox(ex.Message)
        End Try
        Dtamrooz = Nothing
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        Dim SunCalSyncID As String
        Try
            Dim dtCount As Integer = dt.Count
            ' Walks backwards so removing dt(i - 1) does not shift rows not yet visited.
            For i As Integer = dtCount To 1 Step -1
                If dt(i - 1).check = True Then
                    SunCalSyncID = Guid.NewGuid.ToString
                    ' The local reminder is written only after the Google tag is saved. A failed
                    ' tag leaves the row in the list, still ticked.
                    If SetSyncID(dt(i - 1).eID, SunCalSyncID) Then
                        ' Vazeyat starts at 0. The stored date strings are parsed with CDate and
                        ' converted to Shamsi before saving.
                        ZakhirehPayam(dt(i - 1).onvan, dt(i - 1).matn, dt(i - 1).makan, dt(i - 1).tamamRooz, MiladiToShamsi(CDate(dt(i - 1).zamanShoro)), MiladiToShamsi(CDate(dt(i - 1).zamanPayan)), 0, SunCalSyncID)
                        dt.Remove(dt(i - 1))
                    End If

                End If
            Next
        Catch ex As Exception
            ' An exception stops the loop; rows imported before it have already been removed from
            ' dt.
            Debug.WriteLine("Kata Dar Sabt Yadavriha Daryafti Az Google Calendar")
            MsgBox(ex.Message)
        End Try
        ' Redraws the grid so imported rows disappear.
        dtYadavariHa.Items.Refresh()
    End Sub
End Class

''' <summary>
''' One row of the import grid. btnOK_Click reads check to pick the rows to import.
''' </summary>
Public Class ImportGooCalItem
    Private _ch As Boolean

    Property check As Boolean
        Get
            Return _ch
        End Get
        Set(value As Boolean)
            _ch = value
        End Set
    End Property
    Property eID As String
    Property onvan As String
    Property makan As String
    Property matn As String
    Property zamanShoro As String
    Property zamanPayan As String
    Property suncalSyncID As String
    Property tamamRooz As Boolean


    ''' <summary>
    ''' Arguments come in the order ID, check, title (o), location (m), description (t), start, end,
    ''' all-day. GetEventByDate passes Summary, Location and Description in that order.
    ''' </summary>
    Public Sub New(e As String, ch As Boolean, o As String, m As String, t As String,
               zs As String, zp As String, tr As Boolean)
        check = ch
        onvan = o
        makan = m
        matn = t
        zamanShoro = zs
        zamanPayan = zp
        eID = e
        tamamRooz = tr
    End Sub

End Class
