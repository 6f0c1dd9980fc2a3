Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading.Tasks
Imports System.Xml.Linq
Imports Google.Apis.Calendar.v3
Imports Google.Apis.Services
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' The sync dialog's Google pass (TavabeGooCal.HamahangSaziGooCal) on a GooCal.xml in a temporary
''' FileManKojast, through the Calendar v3 stand-in to a small calendar served in-process on
''' 127.0.0.1: POST adds an event under a new id, GET lists the events (only those matching
''' privateExtendedProperty, as Google does), DELETE removes one.
''' </summary>
Public Class GoogleCalendarTests
    Implements IDisposable

    Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "GoogleCalendarTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly FileGhably As String = FileManKojast
    Private ReadOnly Shenavandeh As New HttpListener
    Private ReadOnly service As CalendarService
    ' The calendar's events by id, and how many more requests it answers before refusing them (400).
    Private ReadOnly Rokhdadha As New Dictionary(Of String, JObject)
    Private Baghi As Integer = Integer.MaxValue

    Public Sub New()
        FileManKojast = Path.Combine(Temp, "data")
        Directory.CreateDirectory(Path.Combine(FileManKojast, "GoogleCalendar"))
        Dim azad As New TcpListener(IPAddress.Loopback, 0)
        azad.Start()
        Dim port As Integer = CType(azad.LocalEndpoint, IPEndPoint).Port
        azad.Stop()
        Shenavandeh.Prefixes.Add("http://127.0.0.1:" & port & "/")
        Shenavandeh.Start()
        Task.Run(AddressOf Pasokh)
        service = New CalendarService(New BaseClientService.Initializer With {.BaseUri = "http://127.0.0.1:" & port & "/calendar/v3/"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shenavandeh.Close()
        service.Dispose()
        FileManKojast = FileGhably
        Directory.Delete(Temp, True)
    End Sub

    ' Dates are kept as the text sent, so the offset can be checked.
    Private Shared Function Json(ByVal matn As String) As JObject
        Return JObject.Load(New JsonTextReader(New StringReader(matn)) With {.DateParseHandling = DateParseHandling.None})
    End Function

    Private Shared Function SyncID(ByVal e As JObject) As String
        Return CStr(e.SelectToken("extendedProperties.private.SunCalSyncID"))
    End Function

    Private Sub Pasokh()
        While True
            Dim k As HttpListenerContext
            Try
                k = Shenavandeh.GetContext()
            Catch ex As Exception
                Exit Sub
            End Try
            Dim matn As String = ""
            SyncLock Rokhdadha
                Baghi -= 1
                If Baghi < 0 Then
                    k.Response.StatusCode = 400
                    matn = "{""error"":{""code"":400,""message"":""refused""}}"
                ElseIf k.Request.HttpMethod = "POST" Then
                    ' The client sends its bodies gzipped, as Google accepts them.
                    Dim e As JObject = Json(New StreamReader(New GZipStream(k.Request.InputStream, CompressionMode.Decompress)).ReadToEnd)
                    e("id") = Guid.NewGuid.ToString("N")
                    Rokhdadha.Add(CStr(e("id")), e)
                    matn = e.ToString
                ElseIf k.Request.HttpMethod = "GET" Then
                    Dim sharayet() As String = If(k.Request.QueryString.GetValues("privateExtendedProperty"), {})
                    matn = New JObject(New JProperty("items", New JArray(From e In Rokhdadha.Values
                                                                         Where sharayet.All(Function(s) s = "SunCalSyncID=" & SyncID(e))))).ToString
                Else
                    k.Response.StatusCode = If(Rokhdadha.Remove(k.Request.Url.Segments.Last), 204, 404)
                End If
            End SyncLock
            Dim b() As Byte = Encoding.UTF8.GetBytes(matn)
            k.Response.ContentType = "application/json"
            k.Response.OutputStream.Write(b, 0, b.Length)
            k.Response.Close()
        End While
    End Sub

    ' Under Mono XDocument.Load reads the "\" path as folders while Save writes one file of that
    ' literal name (see YadavariTests), so the input goes into folders and the result is read back
    ' from the name Save used.
    Private Sub Benevis(ByVal items As String)
        File.WriteAllText(Path.Combine(FileManKojast, "GoogleCalendar", "GooCal.xml"), "<GooCal xmlns=""http://tempuri.org/GoogleCalendar.xsd"">" & items & "</GooCal>")
    End Sub

    Private Function Mande() As String
        Return String.Join(" ", From e In XDocument.Parse(File.ReadAllText(FileManKojast & "\GoogleCalendar\GooCal.xml")).Root.Elements Select e.@IDGooCal & "=" & e.@Vazeyat)
    End Function

    <Fact>
    Public Sub GooglePass_InsertsUnsynced_DeletesMarked()
        Rokhdadha.Add("c1", Json("{""id"":""c1"",""extendedProperties"":{""private"":{""SunCalSyncID"":""c""}}}"))
        Rokhdadha.Add("d1", Json("{""id"":""d1"",""extendedProperties"":{""private"":{""SunCalSyncID"":""d""}}}"))
        Benevis("<Item IDGooCal=""a"" Onvan=""جلسه"" Matn=""متن"" Koja=""دفتر"" DaghighehZoodtar=""30"" TarikhYadavari=""2030-01-05T09:00:00"" TarikhYadavariPayan=""2030-01-05T10:30:00"" TamamRooz=""false"" Vazeyat=""127""/>" &
                "<Item IDGooCal=""b"" Onvan=""تولد"" Matn="""" Koja="""" DaghighehZoodtar=""0"" TarikhYadavari=""2030-01-06T00:00:00"" TarikhYadavariPayan=""2030-01-06T00:00:00"" TamamRooz=""true"" Vazeyat=""127""/>" &
                "<Item IDGooCal=""c"" Vazeyat=""-127""/><Item IDGooCal=""d"" Vazeyat=""32""/>")

        TavabeGooCal.HamahangSaziGooCal(service)

        Assert.Equal("a=32 b=32 d=32", Mande())
        ' Only the marked item's event is gone: the list asked for its SunCalSyncID alone.
        Assert.Equal({"a", "b", "d"}, From e In Rokhdadha.Values Order By SyncID(e) Select SyncID(e))

        Dim a As JObject = Rokhdadha.Values.Single(Function(e) SyncID(e) = "a")
        Assert.Equal({"جلسه", "متن", "دفتر"}, {CStr(a("summary")), CStr(a("description")), CStr(a("location"))})
        ' Google needs an offset on a dateTime sent without a time zone.
        Dim Zaman = Function(s As String) DateTimeOffset.ParseExact(s, "yyyy-MM-dd'T'HH:mm:ss.FFFzzz", CultureInfo.InvariantCulture)
        Assert.Equal(New DateTimeOffset(#1/5/2030 9:00:00 AM#), Zaman(CStr(a("start")("dateTime"))))
        Assert.Equal(New DateTimeOffset(#1/5/2030 10:30:00 AM#), Zaman(CStr(a("end")("dateTime"))))
        Assert.Equal("{""useDefault"":false,""overrides"":[{""method"":""popup"",""minutes"":30}]}", a("reminders").ToString(Formatting.None))

        ' All day: dates, the end exclusive; no reminder override when DaghighehZoodtar is 0.
        Dim b As JObject = Rokhdadha.Values.Single(Function(e) SyncID(e) = "b")
        Assert.Equal({"2030-01-06", "2030-01-07"}, {CStr(b("start")("date")), CStr(b("end")("date"))})
        Assert.Null(b("reminders"))
    End Sub

    <Fact>
    Public Sub GooglePass_RefusedRequest_ThrowsAndKeepsWhatWentThrough()
        Baghi = 1
        Benevis("<Item IDGooCal=""a"" TarikhYadavari=""2030-01-05T09:00:00"" TarikhYadavariPayan=""2030-01-05T10:00:00"" TamamRooz=""false"" Vazeyat=""127""/>" &
                "<Item IDGooCal=""b"" TarikhYadavari=""2030-01-06T09:00:00"" TarikhYadavariPayan=""2030-01-06T10:00:00"" TamamRooz=""false"" Vazeyat=""127""/>" &
                "<Item IDGooCal=""c"" Vazeyat=""-127""/>")

        ' The dialog shows the failure and keeps NiazBeHamgamSaziGoogleCalendar set.
        Assert.Throws(Of Google.GoogleApiException)(Sub() TavabeGooCal.HamahangSaziGooCal(service))

        Assert.Equal("a=32 b=127 c=-127", Mande())
    End Sub

End Class
