''' <summary>
''' Persian (Shamsi) calendar helpers: a shared PersianCalendar, today's year, month and day,
''' Persian weekday and month names, and routines that name a date's weekday or pull an
''' unconstructible Shamsi date back into range.
''' </summary>
Module TaghvimShamsi
    Public Const KaranPaeinSalShamsi As Integer = 1300
    Public Const KaranBalaSalShamsi As Integer = 1499
    Public Shamsi As New System.Globalization.PersianCalendar
    ''' <summary>
    ''' These three values are read once when the module initializes and are not refreshed
    ''' afterwards.
    ''' </summary>
    Public SalJary As Integer = Shamsi.GetYear(Now)
    Public MahJary As Integer = Shamsi.GetMonth(Now)
    Public RoozJary As Integer = Shamsi.GetDayOfMonth(Now)
    Public NamRoozhayHafteh = New String() {"شنبه", "یک شنبه", "دو شنبه", "سه شنبه", "چهار شنبه", "پنج شنبه", "جمعه"}
    Public NamMahHayShamsi = New String() {"فروردین", "اردیبهشت", "خرداد", "تیر", "مرداد", "شهریور", "مهر", "آبان", "آذر", "دی", "بهمن", "اسفند"}
    Public SaatDavazdah = New String() {"AM", "PM"}

    Public Function GerftanNamRoozHafteh(ByVal s As Integer, ByVal m As Integer, ByVal r As Integer) As String
        ' Weekday counted from Saturday returns 1 to 7, so subtracting 1 indexes the names array,
        ' which starts at Saturday; a Friday gives 7, so index 6.
        Return NamRoozhayHafteh(Weekday(New Date(s, m, r, New Globalization.PersianCalendar), FirstDayOfWeek.Saturday) - 1)
    End Function
    Public Function GerftanNamRoozHafteh(ByVal d As Date) As String
        Return NamRoozhayHafteh(Weekday(d, FirstDayOfWeek.Saturday) - 1)
    End Function

    Public Sub BarresySehatTarikh(ByRef s As Integer, ByRef m As Integer, ByRef r As Integer)
        Try
            ' Building the date only tests validity; on failure the year is clamped to 1300–1499
            ' and the day to the month's length, so day 32 of month 1 becomes 31.
            Dim d As Date = New Date(s, m, r, New Globalization.PersianCalendar)
        Catch ex As Exception
            If s > KaranBalaSalShamsi Then
                s = KaranBalaSalShamsi
            ElseIf s < KaranPaeinSalShamsi Then
                s = KaranPaeinSalShamsi
            End If
            If r > Shamsi.GetDaysInMonth(s, m) Then
                r = Shamsi.GetDaysInMonth(s, m)
            End If
        End Try
    End Sub
End Module
