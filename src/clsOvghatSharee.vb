Imports System.Globalization

''' <summary>
''' Computes the five daily prayer and sun times of a place from the sun's position on a Shamsi day,
''' in Iran standard time (UTC+3:30); callers add summer time themselves. It follows the Tehran
''' Geophysics Institute convention: Fajr at the sun 17.7 degrees below the horizon, Maghrib at 4.5,
''' sunrise and sunset at 0.833 (refraction and the sun's half disc), Dhuhr at solar noon.
''' </summary>
Public Class clsOvghatSharee

    ''' <summary>Iran standard time, in hours east of UTC.</summary>
    Private Const ManteghehZamani As Double = 3.5
    Private Const ZavieSobh As Double = -17.7
    Private Const ZavieTolooGhoroob As Double = -0.833
    Private Const ZavieMaghreb As Double = -4.5

    ''' <summary>
    ''' Gives the five times of one day as "HH:mm" strings (rounded to the minute, read by CDate).
    ''' </summary>
    ''' <param name="Mah">ماه شمسی از صفر (فروردین = 0)</param>
    ''' <param name="Rooz">روز ماه از صفر</param>
    ''' <param name="Tool">طول جغرافیایی به درجه ، شرق مثبت</param>
    ''' <param name="Arz">عرض جغرافیایی به درجه ، شمال مثبت</param>
    Public Sub ProcessALL(ByVal Mah As Integer, ByVal Rooz As Integer, ByVal Tool As Double, ByVal Arz As Double,
                          ByRef AzanSobh As String, ByRef Toloo As String, ByRef Zohr As String,
                          ByRef Ghoroob As String, ByRef AzanMaghreb As String)

        ' Day of the Shamsi year from 1. Farvardin 1 is the day whose Tehran noon first follows the
        ' March equinox, so its noon is on average half a day after it.
        Dim RoozSal As Integer = IIf(Mah < 6, Mah * 31, 186 + (Mah - 6) * 30) + Rooz + 1

        ' Each time is first found with the sun of noon, then again with the sun of that time.
        Dim dZohr As Double = MohasebehZohr(RoozSal, 12.0, Tool)
        dZohr = MohasebehZohr(RoozSal, dZohr, Tool)

        AzanSobh = SaatBeMatn(MohasebehZaman(RoozSal, Tool, Arz, ZavieSobh, -1))
        Toloo = SaatBeMatn(MohasebehZaman(RoozSal, Tool, Arz, ZavieTolooGhoroob, -1))
        Zohr = SaatBeMatn(dZohr)
        Ghoroob = SaatBeMatn(MohasebehZaman(RoozSal, Tool, Arz, ZavieTolooGhoroob, 1))
        AzanMaghreb = SaatBeMatn(MohasebehZaman(RoozSal, Tool, Arz, ZavieMaghreb, 1))
    End Sub

    ''' <summary>
    ''' The sun's declination (radians) and the equation of time (minutes) at local standard hour
    ''' Saat of Shamsi day RoozSal, from the low-precision solar formulas of the Astronomical
    ''' Almanac (about 0.01 degree). n counts days from J2000.0 (1 January 2000, 12:00 UTC); the
    ''' March equinox of 2000 fell at n = 78.816, and the orbit changes too slowly for the year to
    ''' matter.
    ''' </summary>
    Private Sub MogheiyatKhorshid(ByVal RoozSal As Integer, ByVal Saat As Double, ByRef Meyl As Double, ByRef TadilZaman As Double)
        Dim n As Double = 78.816 + (RoozSal - 1) + 0.5 + (Saat - 12.0) / 24.0

        ' Mean longitude and mean anomaly, then the ecliptic longitude and the obliquity (degrees).
        Dim L As Double = 280.46 + 0.9856474 * n
        Dim g As Double = (357.528 + 0.9856003 * n) * Math.PI / 180.0
        Dim Landa As Double = (L + 1.915 * Math.Sin(g) + 0.02 * Math.Sin(2 * g)) * Math.PI / 180.0
        Dim Epsilon As Double = (23.439 - 0.0000004 * n) * Math.PI / 180.0

        Meyl = Math.Asin(Math.Sin(Epsilon) * Math.Sin(Landa))

        ' Right ascension against the mean longitude, brought within -180 to 180 degrees.
        Dim Alfa As Double = Math.Atan2(Math.Cos(Epsilon) * Math.Sin(Landa), Math.Cos(Landa)) * 180.0 / Math.PI
        Dim Ekhtelaf As Double = L - Alfa
        Ekhtelaf = Ekhtelaf - 360.0 * Math.Floor((Ekhtelaf + 180.0) / 360.0)
        TadilZaman = 4.0 * Ekhtelaf
    End Sub

    ''' <summary>
    ''' Solar noon in local standard hours: the sun crosses the meridian 4 minutes later for each
    ''' degree west of the zone's meridian (52.5 degrees for UTC+3:30), less the equation of time.
    ''' </summary>
    Private Function MohasebehZohr(ByVal RoozSal As Integer, ByVal Saat As Double, ByVal Tool As Double) As Double
        Dim Meyl As Double
        Dim TadilZaman As Double
        MogheiyatKhorshid(RoozSal, Saat, Meyl, TadilZaman)
        Return (720.0 - 4.0 * Tool - TadilZaman + ManteghehZamani * 60.0) / 60.0
    End Function

    ''' <summary>
    ''' The hour at which the sun's centre stands at altitude Zavieh (degrees) before noon
    ''' (Samt = -1) or after it (Samt = 1).
    ''' </summary>
    Private Function MohasebehZaman(ByVal RoozSal As Integer, ByVal Tool As Double, ByVal Arz As Double,
                                    ByVal Zavieh As Double, ByVal Samt As Integer) As Double
        Dim Saat As Double = 12.0
        For i As Integer = 1 To 2
            Dim Meyl As Double
            Dim TadilZaman As Double
            MogheiyatKhorshid(RoozSal, Saat, Meyl, TadilZaman)

            Dim phi As Double = Arz * Math.PI / 180.0
            Dim CosH As Double = (Math.Sin(Zavieh * Math.PI / 180.0) - Math.Sin(phi) * Math.Sin(Meyl)) / (Math.Cos(phi) * Math.Cos(Meyl))
            ' Far north the sun may never reach the angle; the time then falls at midnight or noon.
            CosH = Math.Max(-1.0, Math.Min(1.0, CosH))
            Dim ZavieSaati As Double = Math.Acos(CosH) * 180.0 / Math.PI

            Dim Nimrooz As Double = (720.0 - 4.0 * Tool - TadilZaman + ManteghehZamani * 60.0) / 60.0
            Saat = Nimrooz + Samt * ZavieSaati / 15.0
        Next
        Return Saat
    End Function

    ''' <summary>
    ''' Hours to "HH:mm", rounded to the nearest minute and kept within one day.
    ''' </summary>
    Private Function SaatBeMatn(ByVal Saat As Double) As String
        Dim Daghigheh As Integer = CInt(Math.Round(Saat * 60.0))
        Daghigheh = ((Daghigheh Mod 1440) + 1440) Mod 1440
        Return String.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}", Daghigheh \ 60, Daghigheh Mod 60)
    End Function
End Class
