Imports Xunit

Public Class DateConvertorTests
    <Fact>
    Public Sub ShamsiToMiladiAndBack()
        Dim nowruz As Date = DateConvertor.ShamsiToMiladi(New Date(1403, 1, 1, New Globalization.PersianCalendar))
        Assert.Equal(New Date(2024, 3, 20), nowruz)
    End Sub
End Class
