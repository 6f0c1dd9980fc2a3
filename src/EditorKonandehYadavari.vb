Imports System.Collections.ObjectModel
Imports System.Windows.Controls

''' <summary>
''' Slot arithmetic of the daily view. A day is drawn in 312 rows, 13 to an hour, so hour h covers
''' rows h * 13 to h * 13 + 12 and one row stands for 60 / 13 minutes (about 4.6). The hour labels
''' of TaghvimRoozaneh span the same 13 rows.
''' </summary>
Module EditorKonandehYadavari
    Public Const RadifHarSaat As Integer = 13
    Public Const TedadRadifHayRooz As Integer = 24 * RadifHarSaat

    ''' <summary>
    ''' Finds the rows of a reminder from its start and end. row is the row holding the start,
    ''' minute the start's five-minute part of its hour (0 to 11), and span the rows the reminder
    ''' covers after row, so it is drawn on rows row to row + span. The end is exclusive: a reminder
    ''' ending at 10:30 leaves the row holding 10:30 to one that starts then. Example: 10:00 to
    ''' 11:00 gives row 130, minute 0 and span 12. An end at or before the start gives span 0.
    ''' When TaPayanRooz is True, an end on a later day than the start runs to the last row (311);
    ''' otherwise only the end's time of day is read.
    ''' </summary>
    Public Sub MohasebehShoroVaToseh(ByVal shoro As String, ByVal payan As String, ByRef radif As Integer, ByRef daghigheh As Byte, ByRef toseh As Integer, ByVal TaPayanRooz As Boolean)
        Dim tShoro As Date = CDate(shoro)
        Dim tPayan As Date = CDate(payan)
        ' Minutes of the day times 13 / 60, rounded down: 0:00 is row 0 and 23:59 row 311.
        radif = (tShoro.Hour * 60 + tShoro.Minute) * RadifHarSaat \ 60
        daghigheh = tShoro.Minute \ 5
        Dim radifPayan As Integer = (tPayan.Hour * 60 + tPayan.Minute) * RadifHarSaat \ 60
        If TaPayanRooz AndAlso tPayan.Date > tShoro.Date Then radifPayan = TedadRadifHayRooz
        toseh = Math.Max(radifPayan - 1 - radif, 0)
    End Sub

    ''' <summary>
    ''' The start a reminder is drawn from on the shown day rooz: a start on an earlier day gives
    ''' rooz at 00:00. Example: 22:00 on the day before gives 00:00 of rooz.
    ''' </summary>
    Public Function ShoroDarRooz(ByVal shoro As String, ByVal rooz As Date) As Date
        Return If(CDate(shoro).Date < rooz.Date, rooz.Date, CDate(shoro))
    End Function

    ''' <summary>
    ''' Gives a container grid made by AmadehSaziRoozHarSaat12Qesmat one row for each slot it spans
    ''' and as many columns as the most reminders sharing one of those slots. Its Tag "start|span"
    ''' becomes "rows|columns|slot|slot|...", the form the placing loop reads. Example: "10|3" with
    ''' two reminders in slot 11 becomes "3|2|10|11|12".
    ''' </summary>
    Public Sub SakhtSottonVaRadifHayGrid(ByVal grd As Grid, ByVal radifha As Collection(Of InfoRadifhaDarTaghvimRoozaneh))
        Dim ms() As String = Split(grd.Tag, "|")
        Dim shoro As Integer = CInt(ms(0))
        Dim toseh As Integer = CInt(ms(1))
        Dim sotoonha As Integer = 1
        Dim tag As New List(Of String) From {toseh, sotoonha}

        grd.RowDefinitions.Clear()
        grd.ColumnDefinitions.Clear()
        For i As Integer = shoro To shoro + toseh - 1
            grd.RowDefinitions.Add(New RowDefinition)
            sotoonha = Math.Max(sotoonha, radifha.Item(i).TedadYadavari)
            tag.Add(i)
        Next
        For i As Integer = 1 To sotoonha
            grd.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        tag(1) = sotoonha
        grd.Tag = Join(tag.ToArray, "|")
    End Sub
End Module
