' Converts a Gregorian date to a lunar Hijri month, day, month name and year. It first tries a
' per-Shamsi-year XML table and otherwise uses HijriCalendar with a configured adjustment. The
' table file is loaded by the date constructor or by each date-taking overload. Those overloads
' also store the date in `_mDate`, so later parameterless calls reuse that date and table. The
' parameterless constructor loads no table, so its parameterless methods go straight to
' HijriCalendar. Because of the default-namespace import, the XML axis lookups such as `<Item>`
' only match elements in that namespace.
Imports System.Globalization
Imports TaghvimShamsi
Imports <xmlns="http://tempuri.org/TaghvimTatbighy.xsd">

Public Class Ghamary
    Implements IDisposable
    ''' <summary>
    ''' Twelve lunar month names; month number N maps to index N-1, so month 1 gives the first
    ''' entry.
    ''' </summary>
    Private NamMahGhamary = {"محرم", "صفر", "ربیع الاول", "ربیع الثانی", "جمادی الاول", "جمادی الثانی", "رجب", "شعبان", "رمضان", "شوال",
                               "ذیقعده", "ذیحجه"}
    ''' <summary>
    ''' Stays Nothing when the year's file is missing or fails to load; every method then falls back
    ''' to HijriCalendar.
    ''' </summary>
    Private xmlTT As XDocument = Nothing
    Property mDate As Date

    Public Sub New()


    End Sub
    Public Sub New(ByVal mDate As Date)
        _mDate = mDate
        Try
            ' The file name is the prefix plus the Shamsi year of the date, read relative to the
            ' current directory. Any load error is swallowed and leaves no table.
            xmlTT = XDocument.Load(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml")
        Catch ex As Exception
            xmlTT = Nothing
        End Try


    End Sub

    Public Function GetMonth() As Integer
        If Not xmlTT Is Nothing Then
            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)

            ' A table row matches when its `Mah` equals the Shamsi month and the Shamsi day lies
            ' between `KaranZirShamsi` and `KaranBalaShamsi` inclusive. With Option Strict off,
            ' the attribute strings are compared as numbers.
            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz

            ' `Nothing` here converts to 0, so this returns the first matching row's `MahGhamary`
            ' whenever at least one row matches.
            If GhamaryTT.Count <> Nothing Then Return CInt(GhamaryTT.FirstOrDefault.@MahGhamary)
        End If

        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        ' HijriAdjustment shifts the computed day. HijriCalendar only accepts values from -2 to 2,
        ' so the setting must stay in that range.
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetMonth(_mDate)
    End Function

    Public Function GetMonth(ByVal mDate As Date) As Integer

        _mDate = mDate
        ' The existence check avoids the exception path when no table exists for that Shamsi year.
        If My.Computer.FileSystem.FileExists(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml") Then
            Try
                xmlTT = XDocument.Load(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml")
            Catch ex As Exception
                xmlTT = Nothing
            End Try
        Else
            xmlTT = Nothing
        End If
        _mDate = mDate
        If Not xmlTT Is Nothing Then

            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)
            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz
            If GhamaryTT.Count <> Nothing Then Return CInt(GhamaryTT.FirstOrDefault.@MahGhamary)

        End If

        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetMonth(mDate)
    End Function

    Public Function GetMonthName() As String
        ' Relies on GetMonth returning 1 to 12; any other value falls outside the name array.
        Return NamMahGhamary(GetMonth() - 1)

    End Function
    Public Function GetMonthName(ByVal mDate As Date) As String
        Return NamMahGhamary(GetMonth(mDate) - 1)
    End Function

    Public Function GetDayOfMonth() As Integer
        If Not xmlTT Is Nothing Then
            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)
            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz
            ' The day is counted forward from the row's start. For example, if `KaranZirShamsi` is
            ' 10, `RoozShoroGhamary` is 5 and the Shamsi day is 13, the loop runs three times and
            ' returns 8.
            If GhamaryTT.Count <> Nothing Then
                Dim RoozGhamary As Integer = CInt(GhamaryTT.FirstOrDefault.@RoozShoroGhamary)
                ' The counter is a Byte. It only reaches `Roz` because the query already
                ' guaranteed `KaranZirShamsi` <= `Roz`.
                Dim iKaranZir As Byte = CByte(GhamaryTT.FirstOrDefault.@KaranZirShamsi)

                Do Until iKaranZir = Roz
                    RoozGhamary = RoozGhamary + 1
                    iKaranZir = iKaranZir + 1
                Loop

                Return RoozGhamary
            End If
        End If
        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetDayOfMonth(_mDate)
    End Function


    Public Function GetDayOfMonth(ByVal mDate As Date) As Integer
        _mDate = mDate
        If My.Computer.FileSystem.FileExists(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml") Then
            Try
                xmlTT = XDocument.Load(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml")
            Catch ex As Exception
                xmlTT = Nothing
            End Try
        Else
            xmlTT = Nothing
        End If


        If Not xmlTT Is Nothing Then
            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)
            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz
            If GhamaryTT.Count <> Nothing Then
                Dim RoozGhamary As Integer = CInt(GhamaryTT.FirstOrDefault.@RoozShoroGhamary)
                Dim iKaranZir As Byte = CByte(GhamaryTT.FirstOrDefault.@KaranZirShamsi)

                ' Same forward count as the parameterless overload, using the table just loaded
                ' for this date.
                Do Until iKaranZir = Roz
                    RoozGhamary = RoozGhamary + 1
                    iKaranZir = iKaranZir + 1
                Loop

                Return RoozGhamary
            End If
        End If

        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetDayOfMonth(mDate)
    End Function


    Public Function GetYear() As Integer
        If Not xmlTT Is Nothing Then
            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)

            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz

            ' The year comes from the matched row's `SalGhamary` attribute, not from any
            ' calculation.
            If GhamaryTT.Count <> Nothing Then Return CInt(GhamaryTT.FirstOrDefault.@SalGhamary)
        End If
        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetYear(_mDate)
    End Function

    Public Function GetYear(ByVal mDate As Date) As Integer

        If My.Computer.FileSystem.FileExists(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml") Then
            Try
                xmlTT = XDocument.Load(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", Shamsi.GetYear(mDate)) & ".xml")
            Catch ex As Exception
                xmlTT = Nothing
            End Try
        Else
            xmlTT = Nothing
        End If
        ' The date is stored after loading the table, so parameterless calls that follow use this
        ' date and table together.
        _mDate = mDate
        If Not xmlTT Is Nothing Then
            Dim KaranZir As Integer = Shamsi.GetMonth(_mDate)
            Dim Roz As Integer = Shamsi.GetDayOfMonth(_mDate)
            Dim GhamaryTT = From elm In xmlTT...<Item> Where elm.@Mah = KaranZir AndAlso elm.@KaranZirShamsi <= Roz AndAlso elm.@KaranBalaShamsi >= Roz
            If GhamaryTT.Count <> Nothing Then Return CInt(GhamaryTT.FirstOrDefault.@SalGhamary)
        End If

        Dim myHigiriCal As HijriCalendar = New HijriCalendar
        myHigiriCal.HijriAdjustment = My.Settings.AdjustHijriDate
        Return myHigiriCal.GetYear(mDate)
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only drops the XML table reference; repeated calls do nothing further.
        If Me.disposedValue = False Then
            If disposing Then
                xmlTT = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
