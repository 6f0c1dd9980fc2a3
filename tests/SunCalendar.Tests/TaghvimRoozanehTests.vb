Imports Xunit

''' <summary>
''' The daily view's slot arithmetic: 312 rows a day, 13 to an hour, the end exclusive.
''' </summary>
Public Class TaghvimRoozanehTests
    Private Shared Function Radifha(shoro As String, payan As String, Optional taPayanRooz As Boolean = True) As Integer()
        Dim radif As Integer, daghigheh As Byte, toseh As Integer
        EditorKonandehYadavari.MohasebehShoroVaToseh(shoro, payan, radif, daghigheh, toseh, taPayanRooz)
        Return {radif, daghigheh, toseh}
    End Function

    <Fact>
    Public Sub ReminderGetsTheRowsOfItsTime()
        ' 10:20 lies in row 134 (620 * 13 / 60), its fifth five-minute part; 11:00 starts row 143.
        Assert.Equal({134, 4, 8}, Radifha("2013-08-31T10:20:00", "2013-08-31T11:00:00"))
    End Sub

    <Fact>
    Public Sub AnHourFillsItsThirteenRowsAndTheNextStartsAfterThem()
        Assert.Equal({130, 0, 12}, Radifha("2013-08-31T10:00:00", "2013-08-31T11:00:00"))
        Assert.Equal(143, Radifha("2013-08-31T11:00:00", "2013-08-31T11:30:00")(0))
    End Sub

    <Fact>
    Public Sub EndAtOrBeforeStartKeepsOneRow()
        Assert.Equal(0, Radifha("2013-08-31T09:00:00", "2013-08-31T08:00:00")(2))
        Assert.Equal(0, Radifha("2013-08-31T09:00:00", "2013-08-31T09:00:00")(2))
    End Sub

    <Fact>
    Public Sub EndOnALaterDayRunsToTheLastRowOnlyWhenAsked()
        Assert.Equal({286, 0, 25}, Radifha("2013-08-31T22:00:00", "2013-09-01T01:00:00", True))
        Assert.Equal(0, Radifha("2013-08-31T22:00:00", "2013-09-01T01:00:00", False)(2))
        ' The day's last minute still fits the 312 slots.
        Assert.Equal({311, 11, 0}, Radifha("2013-08-31T23:59:00", "2013-09-01T02:00:00", True))
    End Sub

    <Fact>
    Public Sub SeveralDayReminderStartsAtMidnightOnItsLaterDays()
        ' 22:00 on 31 August to 01:00 on 2 September: the middle day is filled, the last holds
        ' 00:00 to 01:00, and the first keeps its own start.
        Dim shoro As String = "2013-08-31T22:00:00", payan As String = "2013-09-02T01:00:00"
        Assert.Equal({0, 0, 311}, Radifha(ShoroDarRooz(shoro, #9/1/2013#).ToString("s"), payan))
        Assert.Equal({0, 0, 12}, Radifha(ShoroDarRooz(shoro, #9/2/2013#).ToString("s"), payan))
        Assert.Equal(286, Radifha(ShoroDarRooz(shoro, #8/31/2013#).ToString("s"), payan)(0))
    End Sub
End Class
