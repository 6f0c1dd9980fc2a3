Imports Xunit

Public Class TaghvimMahanehTests
    ''' <summary>
    ''' Cell 9 is the third day of the second week: slot 1 lies under its number strip (row 4) and
    ''' slot 2 below that (row 5), both in column 2.
    ''' </summary>
    <Fact>
    Public Sub BargardandanCelYadavari_GivesRowAndColumnOfSlot()
        Dim satr, sotoon As Byte
        BargardandanCelYadavari(9, 1, satr, sotoon)
        Assert.Equal(CByte(4), satr)
        Assert.Equal(CByte(2), sotoon)
        BargardandanCelYadavari(9, 2, satr, sotoon)
        Assert.Equal(CByte(5), satr)
        Assert.Equal(CByte(2), sotoon)
    End Sub

    ''' <summary>
    ''' Every slot of every cell falls inside its own week's three rows (never on a number strip,
    ''' row 3 × week), within the 18 rows and 7 columns of grdRoozha, and no two slots share a place.
    ''' </summary>
    <Fact>
    Public Sub BargardandanCelYadavari_SlotsStayInTheirCellAndNeverCollide()
        Dim jaha As New HashSet(Of String)
        Dim satr, sotoon As Byte
        For idCell As Integer = 0 To 41
            For radif As Integer = 1 To 2
                BargardandanCelYadavari(idCell, radif, satr, sotoon)
                Assert.Equal(idCell \ 7, satr \ 3)
                Assert.NotEqual(0, satr Mod 3)
                Assert.InRange(satr, CByte(1), CByte(17))
                Assert.Equal(idCell Mod 7, CInt(sotoon))
                Assert.True(jaha.Add(satr & ":" & sotoon))
            Next
        Next
    End Sub
End Class
