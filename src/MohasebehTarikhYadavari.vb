' Works out reminder times for an event that runs from a start to an end date, optionally
' repeating daily, weekly, monthly or yearly. The constructor turns the reminder byte into a lead
' time in minutes and the repeat byte into a NoveTekrarPayam value. The lead time is subtracted
' from the start and end, and occurrences are generated by stepping the start forward. Month and
' year steps use Persian calendar fields and skip ahead when the day doesn't exist in the target
' month. "No date" is returned as Nothing, which is the default Date.
Imports System.Windows
Imports System.Globalization

Public Class MohasebehTarikhYadavari
    Private shoro As Date
    Private payan As Date
    ''' <summary>
    ''' Lead time in minutes; a reminder byte that matches no case leaves it at 0.
    ''' </summary>
    Private zamanzoodtar As Double
    Private novepayam As NoveTekrarPayam

    Public Sub New(ByVal _shoro As Date, ByVal _payan As Date, ByVal yadavari As Byte, ByVal _novepayam As Byte)
        shoro = _shoro
        payan = _payan
        Dim noeYadavari As MoteghayerhayEshteraky.Yadavari = CType(yadavari, MoteghayerhayEshteraky.Yadavari)
        Select Case noeYadavari
            Case MoteghayerhayEshteraky.Yadavari.Nakon : zamanzoodtar = 0
            Case MoteghayerhayEshteraky.Yadavari.PanjD : zamanzoodtar = 5
            Case MoteghayerhayEshteraky.Yadavari.PanzdahD : zamanzoodtar = 15
            Case MoteghayerhayEshteraky.Yadavari.SeiD : zamanzoodtar = 30
            Case MoteghayerhayEshteraky.Yadavari.YekSaat : zamanzoodtar = 60
            ' 18 hours, i.e. 1080 minutes.
            Case MoteghayerhayEshteraky.Yadavari.HijdahSaat : zamanzoodtar = 60 * 18
            Case MoteghayerhayEshteraky.Yadavari.YekRooz : zamanzoodtar = 1440
            Case MoteghayerhayEshteraky.Yadavari.YekHafteh : zamanzoodtar = 10080
        End Select
        novepayam = CType(_novepayam, NoveTekrarPayam)
        noeYadavari = MoteghayerhayEshteraky.Yadavari.Nakon
    End Sub

    ''' <summary>
    ''' Returns the next reminder time after now, or Nothing if there is none.
    ''' </summary>
    Public Function MohasebehNazdiktarinTarikhYadavari() As Date
        ' This overwrites the stored fields, so every later call sees the already shifted start
        ' and end. Example: a 10:00 start with PanzdahD becomes 09:45.
        shoro = shoro.AddMinutes(zamanzoodtar * -1)
        payan = payan.AddMinutes(zamanzoodtar * -1)

        ' A non-repeating event has only its start to check; the end is ignored.
        If novepayam = NoveTekrarPayam.BedoonTekrar Then
            If Date.Now > shoro Then
                shoro = Nothing
            End If
        ElseIf Date.Now >= payan Then
            shoro = Nothing
        Else
            ' Steps forward from a past start until it is after now or past the end. Example,
            ' daily: start yesterday 09:45, now 12:00, so today 09:45 is still past and tomorrow
            ' 09:45 is returned.
            While shoro <= payan
                If shoro < Date.Now Then
                    Select Case novepayam
                        Case NoveTekrarPayam.HarRooz : shoro = shoro.AddDays(1)
                        Case NoveTekrarPayam.HarHafteh : shoro = shoro.AddDays(7)
                        Case NoveTekrarPayam.HarMah : shoro = EzafehKardanMah(shoro)
                        Case NoveTekrarPayam.HarSal : shoro = EzafehKardanSal(shoro)
                    End Select
                    If shoro > payan Then
                        shoro = Nothing
                        Exit While
                    ElseIf shoro > Date.Now Then
                        Exit While
                    End If
                Else
                    Exit While
                End If
            End While
        End If
        Return shoro
    End Function

    ''' <summary>
    ''' Lists every reminder time from the shifted start up to the shifted end, without changing the
    ''' fields.
    ''' </summary>
    Public Function MohasebehTarikhHayYadavari() As Date()
        Dim tmpTShoro As Date = shoro.AddMinutes(zamanzoodtar * -1)
        Dim tmpTPayan As Date = payan.AddMinutes(zamanzoodtar * -1)
        Dim Tarikhha As New Collection

        If novepayam = NoveTekrarPayam.BedoonTekrar Then
            If Date.Now > tmpTShoro Then
                tmpTShoro = Nothing
            End If
            Tarikhha.Add(tmpTShoro)
        ElseIf Date.Now >= tmpTPayan Then
            tmpTShoro = Nothing
            Tarikhha.Add(tmpTShoro)
        Else
            ' The end is inclusive; a step landing exactly on it is still added.
            While tmpTShoro <= tmpTPayan
                Tarikhha.Add(tmpTShoro)
                Select Case novepayam
                    Case NoveTekrarPayam.HarRooz : tmpTShoro = tmpTShoro.AddDays(1)
                    Case NoveTekrarPayam.HarHafteh : tmpTShoro = tmpTShoro.AddDays(7)
                    Case NoveTekrarPayam.HarMah : tmpTShoro = EzafehKardanMah(tmpTShoro)
                    Case NoveTekrarPayam.HarSal : tmpTShoro = EzafehKardanSal(tmpTShoro)
                End Select
            End While
        End If

        ' The array keeps one slot per occurrence; slots whose time is not after now stay Nothing.
        ' The Collection is 1-based, hence i + 1.
        Dim khorooji(Tarikhha.Count - 1) As Date
        For i = 0 To Tarikhha.Count - 1
            If CDate(Tarikhha(i + 1)) > Date.Now Then khorooji(i) = CDate(Tarikhha(i + 1))
        Next
        Tarikhha.Clear()
        Return khorooji
    End Function

    ''' <summary>
    ''' Same walk as above, but without the lead time and with past times kept.
    ''' </summary>
    Public Function MohasebehTarikhHayYadavariKamel() As Date()
        Dim tmpTShoro As Date = shoro
        Dim tmpTPayan As Date = payan
        Dim Tarikhha As New Collection

        If novepayam = NoveTekrarPayam.BedoonTekrar Then
            Tarikhha.Add(tmpTShoro)
        Else
            While tmpTShoro <= tmpTPayan
                Tarikhha.Add(tmpTShoro)
                Select Case novepayam
                    Case NoveTekrarPayam.HarRooz : tmpTShoro = tmpTShoro.AddDays(1)
                    Case NoveTekrarPayam.HarHafteh : tmpTShoro = tmpTShoro.AddDays(7)
                    Case NoveTekrarPayam.HarMah : tmpTShoro = EzafehKardanMah(tmpTShoro)
                    Case NoveTekrarPayam.HarSal : tmpTShoro = EzafehKardanSal(tmpTShoro)
                End Select
            End While
        End If

        Dim khorooji(Tarikhha.Count - 1) As Date
        For i = 0 To Tarikhha.Count - 1
            khorooji(i) = CDate(Tarikhha(i + 1))
        Next
        Tarikhha.Clear()
        Return khorooji
    End Function

    ''' <summary>
    ''' Moves to the same Persian day in the next month. The Date constructor throws for a day the
    ''' month lacks, and the loop then tries the month after. Example: day 31 of month 6 fails for
    ''' months 7 to 12 (30 or fewer days), giving day 31 of month 1 in the next year.
    ''' </summary>
    Private Function EzafehKardanMah(ByVal tShoro As Date) As Date
        Dim sal, mah, roozmah As Integer
        Dim tmp As Date
        sal = Shamsi.GetYear(tShoro)
        mah = Shamsi.GetMonth(tShoro)
        roozmah = Shamsi.GetDayOfMonth(tShoro)
        While (True)
            If mah = 12 Then
                mah = 1
                sal += 1
            Else
                mah += 1
            End If
            Try
                tmp = New Date(sal, mah, roozmah, tShoro.Hour, tShoro.Minute, tShoro.Second, tShoro.Millisecond, New PersianCalendar())
                Exit While
            Catch ex As Exception

            End Try
        End While
        Return tmp
    End Function

    ''' <summary>
    ''' Same Persian day and month in a later year. Day 30 of month 12 exists only in leap years, so
    ''' the loop runs on to the next leap year.
    ''' </summary>
    Private Function EzafehKardanSal(ByVal tShoro As Date) As Date
        Dim sal, mah, roozmah As Integer
        Dim tmp As Date
        sal = Shamsi.GetYear(tShoro)
        mah = Shamsi.GetMonth(tShoro)
        roozmah = Shamsi.GetDayOfMonth(tShoro)
        While (True)
            sal += 1
            Try
                tmp = New Date(sal, mah, roozmah, tShoro.Hour, tShoro.Minute, tShoro.Second, tShoro.Millisecond, New PersianCalendar())
                Exit While
            Catch ex As Exception

            End Try
        End While
        Return tmp
    End Function
End Class
