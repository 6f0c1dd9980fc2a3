Imports Xunit

''' <summary>
''' The prayer-time calculator that the prayer-time table and the tray alert rest on. The expected
''' times (Iran standard time, no summer time) were worked out separately from a full solar
''' ephemeris (VSOP87) for the same angles: Fajr 17.7, sunrise and sunset 0.833, Maghrib 4.5
''' degrees below the horizon, Dhuhr at the meridian transit.
''' </summary>
Public Class OwghatShareeTests

    Private Shared Sub BarresyZaman(ByVal Entezar As String, ByVal Hasel As String, ByVal Nam As String)
        Dim Ekhtelaf As Double = Math.Abs((CDate(Hasel) - CDate(Entezar)).TotalMinutes)
        Assert.True(Ekhtelaf <= 2, String.Format("{0}: expected {1}, got {2}", Nam, Entezar, Hasel))
    End Sub

    <Theory>
    <InlineData("Tehran 1 Farvardin 1403", 0, 0, 51.41, 35.7, "04:43:57", "06:07:42", "12:11:42", "18:16:16", "18:34:21")>
    <InlineData("Tehran 1 Tir 1403", 3, 0, 51.41, 35.7, "03:02:06", "04:48:52", "12:06:15", "19:23:37", "19:44:50")>
    <InlineData("Tehran 1 Dey 1403", 9, 0, 51.41, 35.7, "05:40:18", "07:10:24", "12:02:34", "16:54:45", "17:15:04")>
    <InlineData("Mashhad 15 Mordad 1402", 4, 14, 59.58, 36.31, "03:05:27", "04:41:56", "11:37:38", "18:32:49", "18:52:34")>
    <InlineData("Shiraz 24 Aban 1402", 7, 23, 52.52, 29.62, "05:02:59", "06:23:52", "11:44:25", "17:04:41", "17:22:37")>
    <InlineData("Tabriz 22 Bahman 1403", 10, 21, 46.28, 38.08, "05:53:12", "07:20:39", "12:39:04", "17:57:57", "18:17:20")>
    Public Sub ProcessAllGivesTheFiveTimesOfTheDay(ByVal Jay As String, ByVal Mah As Integer, ByVal Rooz As Integer,
                                                   ByVal Tool As Double, ByVal Arz As Double,
                                                   ByVal Sobh As String, ByVal Toloo As String, ByVal Zohr As String,
                                                   ByVal Ghoroob As String, ByVal Maghreb As String)
        Dim h1 As String = Nothing, h2 As String = Nothing, h3 As String = Nothing, h4 As String = Nothing, h5 As String = Nothing
        Call New clsOvghatSharee().ProcessALL(Mah, Rooz, Tool, Arz, h1, h2, h3, h4, h5)

        BarresyZaman(Sobh, h1, Jay & " Fajr")
        BarresyZaman(Toloo, h2, Jay & " sunrise")
        BarresyZaman(Zohr, h3, Jay & " Dhuhr")
        BarresyZaman(Ghoroob, h4, Jay & " sunset")
        BarresyZaman(Maghreb, h5, Jay & " Maghrib")
    End Sub
End Class
