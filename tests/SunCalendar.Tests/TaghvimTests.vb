Imports System.Globalization
Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The date logic that the day, month and year views and the reminders rest on.
''' </summary>
Public Class TaghvimTests
    <Fact>
    Public Sub ConvertsBetweenTheCalendars()
        ' 1 Farvardin 1403 was 20 March 2024; 1 Tishrei 5784 was 16 September 2023.
        Assert.Equal(New Date(2024, 3, 20), DateConvertor.ShamsiToMiladi(1403, 1, 1))
        Assert.Equal(New Date(2023, 9, 16), DateConvertor.EbriToMiladi(5784, 1, 1))
        Dim ramadan As Date = DateConvertor.HijriToMiladi(1445, 9, 1)
        Dim hc As New HijriCalendar
        Assert.Equal({1445, 9, 1}, {hc.GetYear(ramadan), hc.GetMonth(ramadan), hc.GetDayOfMonth(ramadan)})
        Dim shamsi As Date = DateConvertor.MiladiToShamsi(New Date(2025, 3, 20, 14, 30, 45))
        Dim pc As New PersianCalendar
        Assert.Equal({1403, 12, 30, 14, 30, 0}, {pc.GetYear(shamsi), pc.GetMonth(shamsi), pc.GetDayOfMonth(shamsi), shamsi.Hour, shamsi.Minute, shamsi.Second})
    End Sub

    <Fact>
    Public Sub NamesWeekdaysAndClampsInvalidDates()
        Assert.Equal("چهار شنبه", TaghvimShamsi.GerftanNamRoozHafteh(1403, 1, 1))
        Assert.Equal("جمعه", TaghvimShamsi.GerftanNamRoozHafteh(New Date(2024, 3, 22)))

        ' 1402 is a common year, so Esfand 30 becomes 29; a leap year keeps it.
        Dim s As Integer = 1402, m As Integer = 12, r As Integer = 30
        TaghvimShamsi.BarresySehatTarikh(s, m, r)
        Assert.Equal({1402, 12, 29}, {s, m, r})
        s = 1403 : r = 30
        TaghvimShamsi.BarresySehatTarikh(s, m, r)
        Assert.Equal(30, r)
        ' An invalid day far out of range clamps the year as well.
        s = 1600 : m = 1 : r = 32
        TaghvimShamsi.BarresySehatTarikh(s, m, r)
        Assert.Equal({1499, 1, 31}, {s, m, r})
    End Sub

    <Fact>
    Public Sub LaysOutTheMonthGrid()
        ' 1 Farvardin 1403 is a Wednesday: cell 4, after 26..29 Esfand 1402.
        Dim first As Date
        Assert.Equal(4, MohasebehSelolRoozShoroMah(1403, 1))
        Assert.Equal(26, MohasebhRoozShoroMahGhably(1403, 1, 4, first))
        Assert.Equal(New Date(2024, 3, 16), first)
        Assert.Equal(35, MohasebehSelolRoozShoroMahBad(1403, 1, 4))
        ' 1 Dey 1403 is a Saturday: a whole row of Azar (24..30) stays above it.
        Assert.Equal(7, MohasebehSelolRoozShoroMah(1403, 10))
        Assert.Equal(24, MohasebhRoozShoroMahGhably(1403, 10, 7, first))
        Assert.Equal(New Date(2024, 12, 14), first)
    End Sub

    <Fact>
    Public Sub HijriDateFollowsTheAdjustmentSetting()
        Dim settings = Global.SunCalendar.My.MySettings.Default
        Dim old As Integer = settings.AdjustHijriDate
        Dim d As New Date(2024, 3, 11)
        Dim hc As New HijriCalendar
        Try
            For Each adjust As Integer In {0, 1}
                settings.AdjustHijriDate = adjust
                hc.HijriAdjustment = adjust
                Dim g As New Ghamary
                Assert.Equal({hc.GetYear(d), hc.GetMonth(d), hc.GetDayOfMonth(d)}, {g.GetYear(d), g.GetMonth(d), g.GetDayOfMonth(d)})
            Next
        Finally
            settings.AdjustHijriDate = old
        End Try
    End Sub

    <Fact>
    Public Sub HijriDateComesFromTheYearsTableWhenOneShips()
        Dim old As String = Environment.CurrentDirectory
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "TaghvimTatbighy"))
        Dim ns As XNamespace = "http://tempuri.org/TaghvimTatbighy.xsd"
        Call New XDocument(New XElement(ns + "TaghvimTatbighy",
            New XElement(ns + "Item", New XAttribute("Mah", 1), New XAttribute("KaranZirShamsi", 10), New XAttribute("KaranBalaShamsi", 20),
                         New XAttribute("SalGhamary", 1445), New XAttribute("MahGhamary", 9), New XAttribute("RoozShoroGhamary", 25)))).Save(Path.Combine(folder, "TaghvimTatbighy", "TaghvimTatbighy1403.xml"))
        Try
            Environment.CurrentDirectory = folder
            ' 13 Farvardin 1403 lies three days after the row's first day, Ramadan 25.
            Dim d As Date = DateConvertor.ShamsiToMiladi(1403, 1, 13)
            Dim g As New Ghamary
            Assert.Equal({1445, 9, 28}, {g.GetYear(d), g.GetMonth(d), g.GetDayOfMonth(d)})
            ' A day outside every row falls back to HijriCalendar.
            Dim other As Date = DateConvertor.ShamsiToMiladi(1403, 1, 25)
            Assert.Equal(New HijriCalendar With {.HijriAdjustment = Global.SunCalendar.My.MySettings.Default.AdjustHijriDate}.GetDayOfMonth(other), g.GetDayOfMonth(other))
            ' A year with no table falls back too, though 1403's table is still loaded.
            Dim hc As New HijriCalendar With {.HijriAdjustment = Global.SunCalendar.My.MySettings.Default.AdjustHijriDate}
            Dim later As Date = DateConvertor.ShamsiToMiladi(1404, 1, 13)
            Assert.Equal({hc.GetYear(later), hc.GetMonth(later), hc.GetDayOfMonth(later)}, {g.GetYear(later), g.GetMonth(later), g.GetDayOfMonth(later)})
        Finally
            Environment.CurrentDirectory = old
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
