Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports Xunit

''' <summary>
''' The holiday rules the year view, the mini calendar and the holiday dialog rest on:
''' SubVaFuncEshteraky.AyaTatylHast reads the weekly day off and the three "day/month" lists from
''' the settings. Each test sets the settings it needs and restores them; the working folder is an
''' empty temporary one, so Ghamary finds no correspondence table and uses HijriCalendar.
''' </summary>
Public Class TatyliTests
    Implements IDisposable

    Private ReadOnly Tanzimat As Global.SunCalendar.My.MySettings = Global.SunCalendar.My.MySettings.Default
    Private ReadOnly RoozHafteh As Byte
    Private ReadOnly Miladi, Shamsi, Hijri As StringCollection
    Private ReadOnly PusheGhably As String
    Private ReadOnly PusheMovaghat As String

    Public Sub New()
        RoozHafteh = Tanzimat.RoozTatylDarHafteh
        Miladi = Tanzimat.TarikhTatyliMiladi
        Shamsi = Tanzimat.TarikhTatyliShamsi
        Hijri = Tanzimat.TarikhTatyliHijri
        ' Friday (7 counting from Saturday) is the day off and no dated holiday is set.
        Tanzimat.RoozTatylDarHafteh = 7
        Tanzimat.TarikhTatyliMiladi = New StringCollection
        Tanzimat.TarikhTatyliShamsi = New StringCollection
        Tanzimat.TarikhTatyliHijri = New StringCollection
        PusheGhably = Environment.CurrentDirectory
        PusheMovaghat = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(PusheMovaghat)
        Environment.CurrentDirectory = PusheMovaghat
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = PusheGhably
        Directory.Delete(PusheMovaghat, True)
        Tanzimat.RoozTatylDarHafteh = RoozHafteh
        Tanzimat.TarikhTatyliMiladi = Miladi
        Tanzimat.TarikhTatyliShamsi = Shamsi
        Tanzimat.TarikhTatyliHijri = Hijri
    End Sub

    <Fact>
    Public Sub RoozTatylHaftehIsHolidayOtherWeekdaysAreNot()
        ' 2024-03-22 is a Friday, the Saturday after it a working day.
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 22)))
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 23)))
        ' Another day off in the settings moves the holiday with it (1 is Saturday).
        Tanzimat.RoozTatylDarHafteh = 1
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 22)))
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 23)))
    End Sub

    <Fact>
    Public Sub TarikhTatyliMiladiIsDayThenMonth()
        Tanzimat.TarikhTatyliMiladi.Add("25/12")
        ' 2024-12-25 is a Wednesday: a holiday only by the Gregorian list.
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 12, 25)))
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 12, 24)))
        ' The key is day first: "12/25" names no date.
        Tanzimat.TarikhTatyliMiladi.Clear()
        Tanzimat.TarikhTatyliMiladi.Add("12/25")
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 12, 25)))
    End Sub

    <Fact>
    Public Sub TarikhTatyliShamsiMatchesTheSolarDayEveryYear()
        Tanzimat.TarikhTatyliShamsi.Add("1/1")
        Tanzimat.TarikhTatyliShamsi.Add("13/1")
        ' Farvardin 1 of 1403 is 2024-03-20 (Wednesday) and of 1404 is 2025-03-21 (Friday
        ' anyway, so the next year is checked on Farvardin 13, 2025-04-02, a Wednesday).
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 20)))
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2025, 4, 2)))
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 21)))
    End Sub

    <Fact>
    Public Sub TarikhTatyliHijriUsesTheLunarDateWithTheAdjustment()
        Dim Ghamari As New HijriCalendar
        Ghamari.HijriAdjustment = Tanzimat.AdjustHijriDate
        ' A Wednesday, so only the lunar list can make it a holiday.
        Dim Rooz As New Date(2024, 7, 17)
        Tanzimat.TarikhTatyliHijri.Add(Ghamari.GetDayOfMonth(Rooz) & "/" & Ghamari.GetMonth(Rooz))
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(Rooz))
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(Rooz.AddDays(-1)))
    End Sub

    <Fact>
    Public Sub MissingListsAreNoHolidays()
        ' The Gregorian list has no default, so it may be Nothing; the other lists are then still read.
        Tanzimat.TarikhTatyliMiladi = Nothing
        Tanzimat.TarikhTatyliHijri = Nothing
        Tanzimat.TarikhTatyliShamsi.Add("1/1")
        Assert.False(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 12, 25)))
        Assert.True(SubVaFuncEshteraky.AyaTatylHast(New Date(2024, 3, 20)))
    End Sub
End Class
