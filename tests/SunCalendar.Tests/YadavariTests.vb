Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Reminder rules that run without WPF: the delete helpers of SubVaFuncEshteraky on data files in a
''' temporary FileManKojast, and MohasebehTarikhYadavari's alert and occurrence dates.
''' </summary>
Public Class YadavariTests
    Implements IDisposable

    Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "YadavariTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly FileGhably As String = FileManKojast
    Private ReadOnly pc As New PersianCalendar

    Public Sub New()
        Directory.CreateDirectory(Temp)
        FileManKojast = Path.Combine(Temp, "data")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        FileManKojast = FileGhably
        Directory.Delete(Temp, True)
    End Sub

    ' The code joins paths with "\". Under Mono XDocument.Load reads that as folders while Save
    ' writes one file of that literal name (inside Temp); on Windows both are the same file. So
    ' the input goes into real folders and the result is read back from the name Save used.
    Private Sub Benevis(ByVal nesbi As String, ByVal xml As String)
        Dim masir As String = Path.Combine({FileManKojast}.Concat(nesbi.Split("\"c)).ToArray)
        Directory.CreateDirectory(Path.GetDirectoryName(masir))
        File.WriteAllText(masir, xml)
    End Sub

    Private Function Khandan(ByVal nesbi As String) As XDocument
        Return XDocument.Parse(File.ReadAllText(FileManKojast & "\" & nesbi))
    End Function

    ''' <summary>"id=Vazeyat" of every Item left in the file, in document order.</summary>
    Private Function Mande(ByVal nesbi As String, ByVal idAttr As String) As String
        Return String.Join(" ", From e In Khandan(nesbi).Root.Elements Select e.Attribute(idAttr).Value & "=" & e.@Vazeyat)
    End Function

#Region "Delete helpers"

    <Fact>
    Public Sub HazfPayamAzYadavariVaFehrestEntezar_RemoveOnlyThatReminder()
        Benevis("Yadavariha\Yadavariha.xml", "<Yadavariha xmlns=""http://tempuri.org/Yadavariha.xsd""><Item><ID>a</ID></Item><Item><ID>b</ID></Item></Yadavariha>")
        Benevis("Yadavariha\FehrestEntezar.xml", "<FehrestEntezar xmlns=""http://tempuri.org/FehrestEntezar.xsd""><ItemEntezar IDYadavari=""a"" ZamanYadavari=""2030-01-01T09:00:00""/><ItemEntezar IDYadavari=""b"" ZamanYadavari=""2030-01-01T10:00:00""/></FehrestEntezar>")

        HazfPayamAzYadavari("a")
        HazfPayamAzFehrestEntezar("a")

        Dim ns As XNamespace = "http://tempuri.org/Yadavariha.xsd"
        Assert.Equal({"b"}, From e In Khandan("Yadavariha\Yadavariha.xml").Root.Elements Select e.Element(ns + "ID").Value)
        Assert.Equal({"b"}, From e In Khandan("Yadavariha\FehrestEntezar.xml").Root.Elements Select e.@IDYadavari)
    End Sub

    ' The sync flags live in My.Settings, which needs WPF at run time, so only the branches that
    ' leave the settings alone are run here.
    <Fact>
    Public Sub HazfPayamAzSMS_DropsUnsyncedAndMarksSyncedForDeletion()
        Benevis("SMS\SMS.xml", "<SMS xmlns=""http://tempuri.org/SMS.xsd"">" &
                "<Item IDSMS=""1"" IDDasteh=""g"" Vazeyat=""127"" TarikhSMS=""2030-01-01T09:00:00""/>" &
                "<Item IDSMS=""2"" IDDasteh=""g"" Vazeyat=""32"" TarikhSMS=""2001-01-01T09:00:00""/>" &
                "<Item IDSMS=""3"" IDDasteh=""h"" Vazeyat=""127"" TarikhSMS=""2030-01-01T09:00:00""/></SMS>")

        HazfPayamAzSMS("g")

        ' 127 (never synced) goes; a synced one stays as -127 for the next sync to delete.
        Assert.Equal("2=-127 3=127", Mande("SMS\SMS.xml", "IDSMS"))
    End Sub

    <Fact>
    Public Sub HazfYadavariAzGooCal_DropsUnsyncedOfThatGroup()
        Benevis("GoogleCalendar\GooCal.xml", "<GooCal xmlns=""http://tempuri.org/GoogleCalendar.xsd"">" &
                "<Item IDGooCal=""1"" IDDasteh=""g"" Vazeyat=""127"" TarikhYadavari=""2001-01-01T09:00:00""/>" &
                "<Item IDGooCal=""2"" IDDasteh=""g"" Vazeyat=""127"" TarikhYadavari=""2001-01-02T09:00:00""/>" &
                "<Item IDGooCal=""3"" IDDasteh=""h"" Vazeyat=""0"" TarikhYadavari=""2001-01-01T09:00:00""/></GooCal>")

        HazfYadavariAzGooCal("g")

        Assert.Equal("3=0", Mande("GoogleCalendar\GooCal.xml", "IDGooCal"))
    End Sub

    <Fact>
    Public Sub GerftanMobileHa_EachNumberOnceWhateverItsDates()
        ' A reminder to two numbers on three dates stores six items; editing it loads two numbers.
        Dim items As String = ""
        For Each mobile In {"09121111111", "09352222222"}
            For Each rooz In {"01", "02", "03"}
                items &= "<Item IDDasteh=""g"" Mobile=""" & mobile & """ TarikhSMS=""2030-01-" & rooz & "T09:00:00""/>"
            Next
        Next
        Benevis("SMS\SMS.xml", "<SMS xmlns=""http://tempuri.org/SMS.xsd"">" & items & "<Item IDDasteh=""h"" Mobile=""09190000000""/></SMS>")

        Assert.Equal({"09121111111", "09352222222"}, GerftanMobileHa("g").Cast(Of String))
    End Sub

#End Region

#Region "MohasebehTarikhYadavari"

    Private Function Gam(ByVal nove As NoveTekrarPayam, ByVal d As Date) As Date
        Select Case nove
            Case NoveTekrarPayam.HarRooz : Return d.AddDays(1)
            Case NoveTekrarPayam.HarHafteh : Return d.AddDays(7)
            Case NoveTekrarPayam.HarMah : Return pc.AddMonths(d, 1)
            Case Else : Return pc.AddYears(d, 1)
        End Select
    End Function

    Private Function Mohasebeh(ByVal shoro As Date, ByVal payan As Date, ByVal zoodtar As MoteghayerhayEshteraky.Yadavari, ByVal nove As NoveTekrarPayam) As MohasebehTarikhYadavari
        Return New MohasebehTarikhYadavari(shoro, payan, zoodtar, nove)
    End Function

    <Theory>
    <InlineData(NoveTekrarPayam.HarRooz)>
    <InlineData(NoveTekrarPayam.HarHafteh)>
    <InlineData(NoveTekrarPayam.HarMah)>
    <InlineData(NoveTekrarPayam.HarSal)>
    Public Sub NextAlert_FirstOccurrenceAfterNowLessTheLeadTime(ByVal nove As NoveTekrarPayam)
        Dim shoro As New Date(1400, 1, 10, 10, 0, 0, pc)
        Dim entezar As Date = shoro.AddHours(-1)
        While entezar <= Now
            entezar = Gam(nove, entezar)
        End While

        Dim natijeh = Mohasebeh(shoro, New Date(1450, 1, 1, pc), MoteghayerhayEshteraky.Yadavari.YekSaat, nove).MohasebehNazdiktarinTarikhYadavari

        Assert.Equal(entezar, natijeh)
    End Sub

    <Fact>
    Public Sub NextAlert_NoneOncePastOrEnded()
        Dim shoro As Date = Now.Date.AddDays(10).AddHours(9)
        ' A one-off alert is the start less the lead time, and none once that is in the past.
        Assert.Equal(shoro.AddDays(-7), Mohasebeh(shoro, shoro, MoteghayerhayEshteraky.Yadavari.YekHafteh, NoveTekrarPayam.BedoonTekrar).MohasebehNazdiktarinTarikhYadavari)
        Assert.Equal(Date.MinValue, Mohasebeh(shoro.AddDays(-5), shoro, MoteghayerhayEshteraky.Yadavari.YekHafteh, NoveTekrarPayam.BedoonTekrar).MohasebehNazdiktarinTarikhYadavari)
        ' A repeat whose end has passed has no next alert.
        Assert.Equal(Date.MinValue, Mohasebeh(New Date(1400, 1, 10, 10, 0, 0, pc), New Date(1401, 1, 1, pc), MoteghayerhayEshteraky.Yadavari.Nakon, NoveTekrarPayam.HarRooz).MohasebehNazdiktarinTarikhYadavari)
    End Sub

    <Fact>
    Public Sub OccurrenceLists_LeadTimeAndPastSlots()
        Dim t As Date = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0).AddMinutes(90)
        Dim m = Mohasebeh(t.AddDays(-2), t.AddDays(1), MoteghayerhayEshteraky.Yadavari.YekSaat, NoveTekrarPayam.HarRooz)

        ' Alert times: lead time taken off, past ones left at the default Date.
        Assert.Equal({Date.MinValue, Date.MinValue, t.AddHours(-1), t.AddDays(1).AddHours(-1)}, m.MohasebehTarikhHayYadavari)
        ' The full list keeps the event times, past ones included.
        Assert.Equal({t.AddDays(-2), t.AddDays(-1), t, t.AddDays(1)}, m.MohasebehTarikhHayYadavariKamel)
    End Sub

    ''' <summary>
    ''' Day 31 skips to the next month that has one (months 7 to 12 have at most 30 days), and
    ''' Esfand 30 waits for the next leap year.
    ''' </summary>
    <Theory>
    <InlineData(NoveTekrarPayam.BedoonTekrar, "1402/1/1", "1402/3/1", "1402/1/1")>
    <InlineData(NoveTekrarPayam.HarRooz, "1402/12/28", "1403/1/1", "1402/12/28 1402/12/29 1403/1/1")>
    <InlineData(NoveTekrarPayam.HarHafteh, "1402/1/1", "1402/1/20", "1402/1/1 1402/1/8 1402/1/15")>
    <InlineData(NoveTekrarPayam.HarMah, "1402/5/31", "1403/2/31", "1402/5/31 1402/6/31 1403/1/31 1403/2/31")>
    <InlineData(NoveTekrarPayam.HarSal, "1399/12/30", "1409/1/1", "1399/12/30 1403/12/30 1408/12/30")>
    Public Sub FullOccurrenceList_EachRepeatKind(ByVal nove As NoveTekrarPayam, ByVal shoro As String, ByVal payan As String, ByVal entezar As String)
        Dim Tarikh = Function(s As String)
                         Dim p = s.Split("/"c)
                         Return New Date(CInt(p(0)), CInt(p(1)), CInt(p(2)), 10, 0, 0, pc)
                     End Function

        Dim natijeh = Mohasebeh(Tarikh(shoro), Tarikh(payan), MoteghayerhayEshteraky.Yadavari.PanzdahD, nove).MohasebehTarikhHayYadavariKamel

        Assert.Equal(entezar, String.Join(" ", From d In natijeh Select pc.GetYear(d) & "/" & pc.GetMonth(d) & "/" & pc.GetDayOfMonth(d)))
        Assert.All(natijeh, Sub(d) Assert.Equal(10, d.Hour))
    End Sub

#End Region

End Class
