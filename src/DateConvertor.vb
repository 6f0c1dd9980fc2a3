' Converts dates between the Persian, Hebrew and Hijri calendars and the Gregorian one using the
' .NET calendar classes, and also holds month-name tables and a small per-day record. Each
' function reads a date's parts through one calendar and builds a new DateTime from them, so no
' state is shared between calls.
Imports System.Globalization

Module DateConvertor
    Public NamMahHayMiladi = {"ژانویه", "فوریه", "مارس", "آوریل", "می", "ژوئن", "جولای", "آگوست", "سپتامبر", "اکتبر", "نوامبر", "دسامبر"}
    Public NamMahHayHijri = {"محرم", "صفر", "ربیع الاول", "ربیع الثانی", "جمادی الاول", "جمادی الثانی", "رجب", "شعبان", "رمضان", "شوال", "ذیقعده", "ذیحجه"}

    ''' <summary>
    ''' The result is the same moment as tShamsi with seconds and fractions dropped, because a
    ''' DateTime stores one instant whatever calendar reads it.
    ''' </summary>
    Function ShamsiToMiladi(ByVal tShamsi As Date) As DateTime
        Dim my_miladiDate As GregorianCalendar = New GregorianCalendar()
        Dim miladidate As DateTime = New System.DateTime(my_miladiDate.GetYear(tShamsi), my_miladiDate.GetMonth(tShamsi), my_miladiDate.GetDayOfMonth(tShamsi), tShamsi.Hour, tShamsi.Minute, 0, 0, New GregorianCalendar)
        Return miladidate
    End Function

    Function ShamsiToMiladi(ByVal s As Integer, ByVal m As Integer, ByVal r As Integer) As DateTime

        ' Throws ArgumentOutOfRangeException for a day the Persian calendar lacks; for example
        ' 1400/1/1 becomes 21 March 2021 at midnight.
        Dim myshamsilDate As New DateTime(s, m, r, New PersianCalendar)
        Dim my_miladiDate As GregorianCalendar = New GregorianCalendar()
        Dim mDate As DateTime = New System.DateTime(my_miladiDate.GetYear(myshamsilDate), my_miladiDate.GetMonth(myshamsilDate), my_miladiDate.GetDayOfMonth(myshamsilDate))
        Return mDate
    End Function

    Function MiladiToShamsi(ByVal tMiladi As Date) As DateTime
        Dim my_ShamsiDate As PersianCalendar = New PersianCalendar
        Dim Shamsidate As DateTime = New System.DateTime(my_ShamsiDate.GetYear(tMiladi), my_ShamsiDate.GetMonth(tMiladi), my_ShamsiDate.GetDayOfMonth(tMiladi), tMiladi.Hour, tMiladi.Minute, 0, 0, New PersianCalendar)
        Return Shamsidate
    End Function

    Function EbriToMiladi(ByVal s As Integer, ByVal m As Integer, ByVal r As Integer) As DateTime
        Dim my_MiladiDate As GregorianCalendar = New GregorianCalendar
        ' Month numbers follow HebrewCalendar, where a leap year has 13 months, so the same month
        ' number can name a different month in different years.
        Dim my_EbriDate As New DateTime(s, m, r, New HebrewCalendar)
        Dim miladidate As DateTime = New System.DateTime(my_MiladiDate.GetYear(my_EbriDate), my_MiladiDate.GetMonth(my_EbriDate), my_MiladiDate.GetDayOfMonth(my_EbriDate))
        Return miladidate
    End Function

    Function HijriToMiladi(ByVal s As Integer, ByVal m As Integer, ByVal r As Integer) As DateTime
        Dim my_MiladiDate As GregorianCalendar = New GregorianCalendar
        Dim my_HijriDate As New DateTime(s, m, r, New HijriCalendar)
        Dim miladidate As DateTime = New System.DateTime(my_MiladiDate.GetYear(my_HijriDate), my_MiladiDate.GetMonth(my_HijriDate), my_MiladiDate.GetDayOfMonth(my_HijriDate))
        Return miladidate
    End Function

End Module

''' <summary>
''' Holds one day: Rooz is a Byte day number, TarikhRooz is its date, and the constructor copies in
''' three flags; the fields stay public and writable afterwards.
''' </summary>
Public Class InfoMinCalRoozha
    Public Rooz As Byte
    Public Tatyl As Boolean
    Public Payam As Boolean
    Public GheyrJary As Boolean
    Public TarikhRooz As Date
    Sub New(ByVal roozShmasi As Byte, ByVal tRooz As Date, ByVal AyaTatyl As Boolean, AyaPayam As Boolean, AyaGheyrJary As Boolean)
        Rooz = roozShmasi
        TarikhRooz = tRooz
        Tatyl = AyaTatyl
        Payam = AyaPayam
        GheyrJary = AyaGheyrJary
    End Sub
End Class
