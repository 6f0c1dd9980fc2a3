' Lays out a Saturday-first Shamsi month grid and formats the text shown on it.
' MohasebehSelolRoozShoroMah turns the weekday of the month's first day into a count of leading
' cells, from 1 to 7, taken by the previous month. That count is then passed to
' MohasebhRoozShoroMahGhably and MohasebehSelolRoozShoroMahBad to find the grid's first day and
' where the next month begins. Other helpers build reminder lines, the month/year caption and the
' event popup, and InfoRoozhayTaghvim carries one day cell's data.
Imports System.Xml.Linq
Imports System.Globalization
Imports <xmlns:Yadavariha="http://tempuri.org/Yadavariha.xsd">
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents

Module SubVaFunctionEshterakyBaynTaghvimHa

    ''' <summary>
    ''' Returns the previous month's day that fills the first grid cell, which is its day count
    ''' minus (idSelolShoroMahJary - 1), and sets TarikhMiladiSelolAval to that day's Gregorian
    ''' date. For example, if the previous month has 31 days and the leading count is 3, the result
    ''' is 29, so days 29, 30 and 31 lead the grid.
    ''' </summary>
    Function MohasebhRoozShoroMahGhably(ByVal s As Integer, ByVal m As Integer, ByVal idSelolShoroMahJary As Integer, ByRef TarikhMiladiSelolAval As Date) As Integer
        Dim sl As Integer = s
        Dim mh As Integer = m - 1
        ' Month 1 wraps to month 12 of the previous year, so the day count and the conversion use
        ' that year.
        If mh = 0 Then
            mh = 12
            sl -= 1
        End If
        Dim ruz As Integer = TaghvimShamsi.Shamsi.GetDaysInMonth(sl, mh)
        Dim RoozShoroMah As Integer = -1
        Select Case idSelolShoroMahJary
            Case 7
                RoozShoroMah = ruz - 6
            Case 1
                RoozShoroMah = ruz
            Case 2
                RoozShoroMah = ruz - 1
            Case 3
                RoozShoroMah = ruz - 2
            Case 4
                RoozShoroMah = ruz - 3
            Case 5
                RoozShoroMah = ruz - 4
            Case 6
                RoozShoroMah = ruz - 5
            ' Any count outside 1 to 7 yields -1, and -1 is also the day passed to the conversion.
            Case Else
                RoozShoroMah = -1
        End Select
        TarikhMiladiSelolAval = DateConvertor.ShamsiToMiladi(sl, mh, RoozShoroMah)
        Return RoozShoroMah
    End Function
    ''' <summary>
    ''' Adds the current month's day count to the leading count to give the number of cells filled
    ''' before the next month starts. With 31 days and 3 leading cells this returns 34, so the next
    ''' month's day 1 sits in cell 35.
    ''' </summary>
    Function MohasebehSelolRoozShoroMahBad(ByVal s As Integer, ByVal m As Integer, ByVal idSelolShoroMahJary As Integer) As Integer
        Dim rm As Integer = TaghvimShamsi.Shamsi.GetDaysInMonth(s, m)
        Return rm + idSelolShoroMahJary
    End Function
    ''' <summary>
    ''' Builds the date from a Persian year and month. With Saturday as day 1, Weekday maps Sunday
    ''' through Friday to 1 through 6 and Saturday to 7, so a month starting on Saturday gets a full
    ''' leading row from the previous month.
    ''' </summary>
    Function MohasebehSelolRoozShoroMah(ByVal s As Integer, ByVal m As Integer) As Integer
        Select Case Weekday(New Date(s, m, 1, New PersianCalendar()), FirstDayOfWeek.Saturday)
            Case 1
                Return 7
            Case 2
                Return 1
            Case 3
                Return 2
            Case 4
                Return 3
            Case 5
                Return 4
            Case 6
                Return 5
            Case 7
                Return 6
            Case Else
                Return -1
        End Select
    End Function

    ''' <summary>
    ''' Builds the display line for one reminder element, with a carriage return separating its
    ''' title from its body.
    ''' </summary>
    Function BargardandanNevshtehYadavariha(ByVal y As XElement, Optional ByVal TaghvimRoozaneh As Boolean = False) As String
        Dim AMPM As String = ""
        ' The all-day flag is read as a Boolean from its element text. All-day reminders skip the
        ' time prefix except in the daily view, where every reminder shows one.
        If y.<Yadavariha:TamamRooz>.Value AndAlso Not TaghvimRoozaneh Then
            Return String.Format("{0} {1} {2}", y.<Yadavariha:Onvan>.Value, Chr(13), y.<Yadavariha:Matn>.Value)
        Else
            ' Hours before 12 get the morning marker and later hours get the afternoon marker,
            ' because "hh" prints a 12-hour clock with no marker of its own.
            If CDate(y.<Yadavariha:TarikhShoro>.Value).Hour < 12 Then
                AMPM = "ق.ظ"
            Else
                AMPM = "ب.ظ"
            End If
            Return String.Format("{0}:{1} {2} {3} {4} {5}", Format(CDate(y.<Yadavariha:TarikhShoro>.Value), "hh"), Format(CDate(y.<Yadavariha:TarikhShoro>.Value), "mm"), AMPM, y.<Yadavariha:Onvan>.Value, Chr(13), y.<Yadavariha:Matn>.Value)
        End If

    End Function

    ''' <summary>
    ''' MahSal holds one to three "month:year" parts joined by "-", with 1-based month numbers that
    ''' are reduced by one to index the Hijri or Gregorian name list. A year shared by neighbouring
    ''' parts is written only once, so "10:1402-11:1402" gives two month names followed by a single
    ''' 1402.
    ''' </summary>
    Function NevshtanSalVaMahBalayTaghvim(ByVal MahSal As String, ByVal Hijri As Boolean) As String
        Dim s1(), s2(), s3(), meta As String
        Dim s() As String = Split(MahSal, "-")
        Select Case s.Length
            Case 1
                s1 = Split(s(0), ":")
                If Hijri Then
                    meta = String.Format("{0} {1}", DateConvertor.NamMahHayHijri(s1(0) - 1), s1(1))
                Else
                    meta = String.Format("{0} {1}", DateConvertor.NamMahHayMiladi(s1(0) - 1), s1(1))
                End If
                Erase s1
            Case 2
                s1 = Split(s(0), ":") : s2 = Split(s(1), ":")
                If s1(1) = s2(1) Then
                    If Hijri Then
                        meta = String.Format("{0} - {1} {2}", DateConvertor.NamMahHayHijri(s1(0) - 1), DateConvertor.NamMahHayHijri(s2(0) - 1), s1(1))
                    Else
                        meta = String.Format("{0} - {1} {2}", DateConvertor.NamMahHayMiladi(s1(0) - 1), DateConvertor.NamMahHayMiladi(s2(0) - 1), s1(1))
                    End If
                Else
                    If Hijri Then
                        meta = String.Format("{0} {1} - {2} {3}", DateConvertor.NamMahHayHijri(s1(0) - 1), s1(1), DateConvertor.NamMahHayHijri(s2(0) - 1), s2(1))
                    Else
                        meta = String.Format("{0} {1} - {2} {3}", DateConvertor.NamMahHayMiladi(s1(0) - 1), s1(1), DateConvertor.NamMahHayMiladi(s2(0) - 1), s2(1))
                    End If
                End If
                Erase s1 : Erase s2
            Case 3
                s1 = Split(s(0), ":") : s2 = Split(s(1), ":") : s3 = Split(s(2), ":")
                ' With three parts, all three sharing a year gives one year at the end. A shared
                ' year for the first two parts groups them before the third, and a shared year for
                ' the last two groups them after the first.
                If s1(1) = s2(1) AndAlso s2(1) = s3(1) Then
                    If Hijri Then
                        meta = String.Format("{0} - {1} - {2} {3}", DateConvertor.NamMahHayHijri(s1(0) - 1), DateConvertor.NamMahHayHijri(s2(0) - 1), DateConvertor.NamMahHayHijri(s3(0) - 1), s1(1))
                    Else
                        meta = String.Format("{0} - {1} - {2} {3}", DateConvertor.NamMahHayMiladi(s1(0) - 1), DateConvertor.NamMahHayMiladi(s2(0) - 1), DateConvertor.NamMahHayMiladi(s3(0) - 1), s1(1))
                    End If
                ElseIf s1(1) = s2(1) Then
                    If Hijri Then
                        meta = String.Format("{0} {1} {2} - {3} {4}", DateConvertor.NamMahHayHijri(s1(0) - 1), DateConvertor.NamMahHayHijri(s2(0) - 1), s1(1), DateConvertor.NamMahHayHijri(s3(0) - 1), s3(1))
                    Else
                        meta = String.Format("{0} {1} {2} - {3} {4}", DateConvertor.NamMahHayMiladi(s1(0) - 1), DateConvertor.NamMahHayMiladi(s2(0) - 1), s1(1), DateConvertor.NamMahHayMiladi(s3(0) - 1), s3(1))
                    End If
                ElseIf s2(1) = s3(1) Then
                    If Hijri Then
                        meta = String.Format("{0} {1} - {2} {3} {4}", DateConvertor.NamMahHayHijri(s1(0) - 1), s1(1), DateConvertor.NamMahHayHijri(s2(0) - 1), DateConvertor.NamMahHayHijri(s3(0) - 1), s3(1))
                    Else
                        meta = String.Format("{0} {1} - {2} {3} {4}", DateConvertor.NamMahHayMiladi(s1(0) - 1), s1(1), DateConvertor.NamMahHayMiladi(s2(0) - 1), DateConvertor.NamMahHayMiladi(s3(0) - 1), s3(1))
                    End If
                End If
                Erase s1 : Erase s2 : Erase s3
        End Select

        Erase s
        Return meta
    End Function

    ''' <summary>
    ''' Shows the event a calendar button's Tag names ("pack:ID") in the calendar's Wiki popup: its
    ''' picture, its title and text, and its Link in txtbBishtar.Tag (txtbBishtar is hidden when
    ''' the Item has no Link). An ID the pack does not hold opens nothing.
    ''' </summary>
    Public Sub NamayeshWiki(ByVal tag As String, ByVal wiki As Popup, ByVal imgWiki As Image, ByVal fdrWiki As FlowDocumentReader, ByVal txtbBishtar As TextBlock)
        Dim mItem As XElement = Rokhdad.YaftanItem(tag)
        If mItem Is Nothing Then Exit Sub

        imgWiki.Source = NamayeshRokhdad.KhandanAks(mItem.@Aks)
        ' The popup's own FlowDocument keeps its font; only its paragraphs are replaced.
        If fdrWiki.Document Is Nothing Then fdrWiki.Document = New FlowDocument
        ' Clearing first keeps the previous event's paragraphs from staying above the new ones.
        fdrWiki.Document.Blocks.Clear()
        fdrWiki.Document.Blocks.Add(New Paragraph(New Bold(New Run(mItem.@Onvan))))
        fdrWiki.Document.Blocks.Add(New Paragraph(New Run(mItem.@Matn)))

        txtbBishtar.Tag = mItem.@Link
        If String.IsNullOrEmpty(mItem.@Link) Then
            txtbBishtar.Visibility = Visibility.Collapsed
        Else
            txtbBishtar.Visibility = Visibility.Visible
        End If

        ' Opens beside the clicked event button rather than at the popup's place in the layout;
        ' closing first moves an already open popup to the newly clicked button.
        wiki.IsOpen = False
        wiki.Placement = PlacementMode.MousePoint
        wiki.IsOpen = True
    End Sub

End Module
''' <summary>
''' Holds one grid cell: the day number in each of the three calendars, the date string, and the
''' holiday and outside-current-month flags.
''' </summary>
Public Class InfoRoozhayTaghvim
    Public roozShamsi, roozMiladi, roozHijri As Byte
    Public TedadBishtar As Integer
    ''' <summary>
    ''' The constructor does not take these two flags, so they start as False.
    ''' </summary>
    Public RadifAvalPor, RadifDovomPor As Boolean
    Public TarikhRooz As String
    Public Tatyl, GheyrJary As Boolean
    ''' <summary>
    ''' tBishtar arrives as a Byte and widens into the Integer field TedadBishtar.
    ''' </summary>
    Sub New(ByVal rShamsi As Byte, ByVal rMiladi As Byte, ByVal rHijri As Byte, ByVal tBishtar As Byte, ByVal tRooz As String, ByVal ayaTatyl As Boolean, ByVal ayaGheyrJary As Boolean)
        roozShamsi = rShamsi : roozHijri = rHijri
        roozMiladi = rMiladi : TedadBishtar = tBishtar
        TarikhRooz = tRooz : Tatyl = ayaTatyl : GheyrJary = ayaGheyrJary
    End Sub
End Class
