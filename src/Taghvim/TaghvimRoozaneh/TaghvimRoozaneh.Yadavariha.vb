' Builds the view of one Shamsi day from the reminders file. Items whose date range covers the day
' are read once. The all-day ones become equal-width buttons in the grid named grd.Name &
' "TamamRoozContent", and the timed ones become buttons over slot rows in column 2 of grd. Timed
' items are moved onto the shown day, sorted by start, and turned by MohasebehShoroVaToseh into a
' start slot and a row extension; slots joined by multi-row reminders share one container Grid,
' where each reminder takes the first free column. All-day and single-day items are removed from
' the loaded document between passes, so each later pass over the deferred query TozihatHa sees
' fewer items, and iTaghvim is filled and cleared once for each part.
Imports ArabicSupport
Imports System.Globalization
Imports System.Windows.Media.Animation
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media

Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports SunCalendar.EditorKonandehYadavari
Imports <xmlns="http://tempuri.org/Yadavariha.xsd">

Partial Public Class TaghvimRoozaneh
    Inherits System.Windows.Controls.UserControl

#Region "توابع تنظیم برنامه روزانه بر حسب یک روز"

    ''' <summary>
    ''' grd is the slot grid to redraw, and its Name also finds the all-day grid through FindName.
    ''' s, m and r are the Shamsi year, month and day to draw; -1 for any of them takes that part
    ''' from the current date in TaghvimShamsi.
    ''' </summary>
    Private Sub AmadehSaziRoozHarSaat12Qesmat(ByRef grd As Grid, Optional ByVal s As Integer = -1, Optional ByVal m As Integer = -1, Optional ByVal r As Integer = -1)

        If s = -1 Then s = TaghvimShamsi.SalJary
        If m = -1 Then m = TaghvimShamsi.MahJary
        If r = -1 Then r = TaghvimShamsi.RoozJary

        'برای به روز روسانی فقط برنامه روزانه یک یادآوری
        iTaghvim.Clear()

        ' rozMiladi is the Gregorian form of the shown day, and every range test and projected
        ' time below is built on it.
        Dim rozMiladi As Date = DateConvertor.ShamsiToMiladi(s, m, r)
        ' The file is read again on each call, and XDocument.Load throws if it is missing or not
        ' well-formed. Items are removed from this in-memory copy further down, but nothing in
        ' this method writes it back.
        Dim xmlYadavariha As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\" & "Yadavariha.xml")

        Dim stl As Style = FindResource("btnYadavariRoozaneh") ' as Style

        ' Keeps items whose start and end days enclose the shown day, with both ends inclusive and
        ' times of day ignored. The query is deferred, so each For Each over it reruns against the
        ' document as it is at that moment. Example: an item from day 1 at 22:00 to day 3 at 01:00
        ' is picked on days 1, 2 and 3.
        Dim TozihatHa = From zamanTozihHa As XElement In xmlYadavariha...<Item>
                        Order By CDate(zamanTozihHa.<TarikhShoro>.Value) Ascending
                        Where CDate(zamanTozihHa.<TarikhShoro>.Value).Date <= rozMiladi.Date AndAlso
                        CDate(zamanTozihHa.<TarikhPayan>.Value).Date >= rozMiladi.Date

        ' TamamRooz text is converted to Boolean for the comparison, so a value that cannot be
        ' read as a Boolean throws InvalidCastException when the loop first enumerates this query.
        Dim TamamRoozHa = From zamanTozihHa As XElement In TozihatHa
                          Where zamanTozihHa.<TamamRooz>.Value = True

        ' Each all-day item that passes its Tekrar test becomes an entry with zero in its three
        ' numeric fields, because all-day buttons are placed by column alone.
        For Each tozih As XElement In TamamRoozHa
            Debug.WriteLine(tozih.<Onvan>.Value)
            ' Tekrar 0 and 1 need no further test because the date range filter already holds.
            ' Type 2 matches weekday, 3 the day of the Shamsi month, and 4 both day and month.
            ' Cases 3 and 4 compare with r and m, the Shamsi day and month being drawn, which
            ' for grd2 is the day after RoozEntekhaby.
            Select Case tozih.<Tekrar>.Value
                Case 0, 1
                    iTaghvim.Add(New InfoTaghvimRoozaneh(tozih.<ID>.Value, tozih.<Onvan>.Value, 0, 0, 0, tozih.<Vazeyat>.Value))
                Case 2
                    ' Both weekdays are counted with Saturday as 1, so only equality matters: a
                    ' start on a Monday matches every Monday inside the range.
                    Dim hafteh As Byte = Weekday((CDate(tozih.<TarikhShoro>.Value)), vbSaturday)
                    If Weekday(rozMiladi, vbSaturday) = hafteh Then
                        iTaghvim.Add(New InfoTaghvimRoozaneh(tozih.<ID>.Value, tozih.<Onvan>.Value, 0, 0, 0, tozih.<Vazeyat>.Value))
                    End If
                Case 3
                    Dim roozMah As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth((CDate(tozih.<TarikhShoro>.Value)))
                    If r = roozMah Then
                        iTaghvim.Add(New InfoTaghvimRoozaneh(tozih.<ID>.Value, tozih.<Onvan>.Value, 0, 0, 0, tozih.<Vazeyat>.Value))
                    End If
                Case 4
                    Dim rooz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth((CDate(tozih.<TarikhShoro>.Value)))
                    Dim mah As Byte = TaghvimShamsi.Shamsi.GetMonth((CDate(tozih.<TarikhShoro>.Value)))
                    If r = rooz AndAlso m = mah Then
                        iTaghvim.Add(New InfoTaghvimRoozaneh(tozih.<ID>.Value, tozih.<Onvan>.Value, 0, 0, 0, tozih.<Vazeyat>.Value))
                    End If
            End Select
        Next

        ' Runs after the all-day reminders are in iTaghvim and before any button is made, so
        ' whatever it adds to iTaghvim is drawn in the same all-day row.
        MohasebehRokhdadhayRooz(rozMiladi)

        'حذف تمام روز یادآوری ها
        TryCast(FindName(grd.Name & "TamamRoozContent"), Grid).ColumnDefinitions.Clear()
        TryCast(FindName(grd.Name & "TamamRoozContent"), Grid).Children.Clear()
        ' Removes the previous day's containers, walking backwards so RemoveAt does not shift the
        ' indexes still to be visited; children of grd that are not a Grid stay in place.
        For i As Integer = grd.Children.Count - 1 To 0 Step -1

            'یادآوری یافت شد، باید حذف شود
            If TypeOf grd.Children(i) Is Grid Then

                grd.Children.RemoveAt(i)
            End If
        Next

        ' With no entries the all-day grid stays empty, because its columns and children were
        ' cleared above.
        If iTaghvim.Count > 0 Then

            Dim lg As Grid = CType(Me.FindName(grd.Name & "TamamRoozContent"), Grid)
            For c As Integer = 1 To iTaghvim.Count

                Dim colDef As New ColumnDefinition
                ' Every column gets the same star weight, so they share the width equally: with 4
                ' entries each weight is 25 and each column takes a quarter.
                colDef.Width = New GridLength(100 / iTaghvim.Count, GridUnitType.Star) '//Specifying the width of the columns in the Grid
                lg.ColumnDefinitions.Add(colDef)

            Next
            Dim stlRokhdad As Style = FindResource("btnRokhdadYadavariMahaneh") ' as Style

            For i As Integer = 0 To iTaghvim.Count - 1

                Dim bt As New Button
                bt.Style = stlRokhdad
                ' An ID containing "|0", "|1" or "|2" is tested in that order; it goes to
                ' btnRokhdad_Click and takes the matching Shamsi, Ghamary or Miladi colours from
                ' settings. Any other ID is a reminder and goes to btnYadavri_Click.
                If iTaghvim.Item(i).ID.Contains("|0") Then

                    AddHandler bt.Click, AddressOf btnRokhdad_Click
                    bt.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadShamsi) '-1S
                    bt.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadShamsi)
                    ' Replace with Nothing deletes every occurrence of the marker, so the Tag set
                    ' below holds the ID without it.
                    iTaghvim.Item(i).ID = iTaghvim.Item(i).ID.Replace("|0", Nothing)

                ElseIf iTaghvim.Item(i).ID.Contains("|1") Then
                    AddHandler bt.Click, AddressOf btnRokhdad_Click
                    bt.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadGhamary) '-1G
                    bt.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadGhamary)
                    iTaghvim.Item(i).ID = iTaghvim.Item(i).ID.Replace("|1", Nothing)

                ElseIf iTaghvim.Item(i).ID.Contains("|2") Then

                    AddHandler bt.Click, AddressOf btnRokhdad_Click
                    bt.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadMiladi) '-1M
                    bt.Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadMiladi)
                    iTaghvim.Item(i).ID = iTaghvim.Item(i).ID.Replace("|2", Nothing)
                Else
                    AddHandler bt.Click, AddressOf btnYadavri_Click
                    bt.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari) '0
                    bt.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)

                End If

                bt.Tag = iTaghvim.Item(i).ID '-2
                bt.Content = iTaghvim.Item(i).Onvan
                bt.Margin = New Thickness(3, 3, 0.5, 3)
                bt.Style = stl
                ' The ith entry goes in column i, matching the ith star column added above.
                Grid.SetColumn(bt, i)
                Grid.SetRow(bt, 0)
                lg.Children.Add(bt)

            Next

        End If

        ' Empties iTaghvim so the timed pass below starts with no entries.
        iTaghvim.Clear()

        ' Detaches every all-day Item from xmlYadavariha. Because TozihatHa is a deferred query
        ' over that document, each later enumeration of it skips them.
        TamamRoozHa.Remove()
        TamamRoozHa = Nothing

        ' Collects one Item per timed reminder, with start and end already moved onto the shown
        ' day. The literal uses the imported default namespace, so the Yadavariha...<Item> query
        ' below finds these Items.
        Dim Yadavariha As XElement = <Yadavariha></Yadavariha>


        '---------------------- شروع ردیف های کاملا روزانه
        Dim QueryTamamRoozeh = From zamanTozihHa As XElement In TozihatHa Where
                            CDate(zamanTozihHa.<TarikhShoro>.Value).Date = CDate(zamanTozihHa.<TarikhPayan>.Value).Date

        ' An item here starts and ends on the same day, and the range filter makes that day the
        ' shown day, so it is copied with its stored times.
        For Each lyt As XElement In QueryTamamRoozeh

            If CDate(lyt.<TarikhShoro>.Value).Date = CDate(lyt.<TarikhPayan>.Value).Date Then

                'تعریف Xml
                Yadavariha.Add(<Item>
                                       <ID><%= lyt.<ID>.Value %></ID>
                                       <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                       <Matn><%= lyt.<Matn>.Value %></Matn>
                                       <Koja><%= lyt.<Koja>.Value %></Koja>
                                       <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                       <TarikhShoro><%= lyt.<TarikhShoro>.Value %></TarikhShoro>
                                       <TarikhPayan><%= lyt.<TarikhPayan>.Value %></TarikhPayan>
                                       <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                       <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                       <SMS><%= lyt.<SMS>.Value %></SMS>
                                       <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                   </Item>)

            ElseIf CDate(lyt.<TarikhShoro>.Value).Date = rozMiladi Then

                'تعریف Xml
                Yadavariha.Add(<Item>
                                       <ID><%= lyt.<ID>.Value %></ID>
                                       <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                       <Matn><%= lyt.<Matn>.Value %></Matn>
                                       <Koja><%= lyt.<Koja>.Value %></Koja>
                                       <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                       <TarikhShoro><%= lyt.<TarikhShoro>.Value %></TarikhShoro>
                                       <TarikhPayan><%= New Date(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, 23, 59, 0) %></TarikhPayan>
                                       <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                       <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                       <SMS><%= lyt.<SMS>.Value %></SMS>
                                       <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                   </Item>)

            ElseIf CDate(lyt.<TarikhPayan>.Value).Date = rozMiladi Then

                'تعریف Xml
                Yadavariha.Add(<Item>
                                       <ID><%= lyt.<ID>.Value %></ID>
                                       <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                       <Matn><%= lyt.<Matn>.Value %></Matn>
                                       <Koja><%= lyt.<Koja>.Value %></Koja>
                                       <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                       <TarikhShoro><%= New Date(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, 0, 0, 0) %></TarikhShoro>
                                       <TarikhPayan><%= lyt.<TarikhPayan>.Value %></TarikhPayan>
                                       <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                       <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                       <SMS><%= lyt.<SMS>.Value %></SMS>
                                       <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                   </Item>)

            Else

                'تعریف Xml
                Yadavariha.Add(<Item>
                                       <ID><%= lyt.<ID>.Value %></ID>
                                       <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                       <Matn><%= lyt.<Matn>.Value %></Matn>
                                       <Koja><%= lyt.<Koja>.Value %></Koja>
                                       <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                       <TarikhShoro><%= New Date(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, 0, 0, 0) %></TarikhShoro>
                                       <TarikhPayan><%= New Date(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, 23, 59, 0) %></TarikhPayan>
                                       <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                       <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                       <SMS><%= lyt.<SMS>.Value %></SMS>
                                       <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                   </Item>)

            End If

        Next
        ' Detaching these keeps the Tekrar passes below from adding a second row for the same
        ' single-day item.
        QueryTamamRoozeh.Remove()

        '---------------------- Quey نوع یادآوری های تک نمونه

        For Each lyt As XElement In TozihatHa

            ' Only multi-day Tekrar 0 items reach this point, since single-day ones were
            ' removed above. They keep their stored end; on a day after the first they start at
            ' the shown day's 00:00, and the end on a later day fills the day to its last row.
            If lyt.<Tekrar>.Value = 0 Then

                'تعریف Xml
                Yadavariha.Add(<Item>
                                       <ID><%= lyt.<ID>.Value %></ID>
                                       <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                       <Matn><%= lyt.<Matn>.Value %></Matn>
                                       <Koja><%= lyt.<Koja>.Value %></Koja>
                                       <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                       <TarikhShoro><%= ShoroDarRooz(lyt.<TarikhShoro>.Value, rozMiladi) %></TarikhShoro>
                                       <TarikhPayan><%= lyt.<TarikhPayan>.Value %></TarikhPayan>
                                       <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                       <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                       <SMS><%= lyt.<SMS>.Value %></SMS>
                                       <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                   </Item>)

            End If

        Next

        '---------------------- شروع Queyهای متفرقه دیگر
        For Each lyt As XElement In TozihatHa

            ' Only multi-day items remain at this point. Tekrar 0 was handled by the loop above
            ' and matches no case here.
            Select Case lyt.<Tekrar>.Value
                Case 1


                    ' Tekrar 1 repeats every day of the range: the stored hour and minute of start
                    ' and end are put on the shown day and seconds are dropped. Example: stored
                    ' 09:30:15 to 11:15 gives 09:30 to 11:15 on whichever day of the range is
                    ' shown.
                    Dim tarikhShoro As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhShoro>.Value)), Minute(CDate(lyt.<TarikhShoro>.Value)), 0)
                    Dim tarikhPayan As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhPayan>.Value)), Minute(CDate(lyt.<TarikhPayan>.Value)), 0)


                    'تعریف Xml
                    Yadavariha.Add(<Item>
                                           <ID><%= lyt.<ID>.Value %></ID>
                                           <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                           <Matn><%= lyt.<Matn>.Value %></Matn>
                                           <Koja><%= lyt.<Koja>.Value %></Koja>
                                           <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                           <TarikhShoro><%= tarikhShoro %></TarikhShoro>
                                           <TarikhPayan><%= tarikhPayan %></TarikhPayan>
                                           <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                           <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                           <SMS><%= lyt.<SMS>.Value %></SMS>
                                           <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                       </Item>)

                    tarikhShoro = Nothing
                    tarikhPayan = Nothing

                Case 2

                    ' Same weekday test as for all-day items, counted from Saturday; on a match
                    ' the times are moved onto the shown day as in case 1.
                    Dim MotabeghRozHafteh As Byte = Weekday((CDate(lyt.<TarikhShoro>.Value)), vbSaturday)

                    If Weekday(rozMiladi, vbSaturday) = MotabeghRozHafteh Then

                        'Xml فیلدهای لازم برای یک ردیف

                        Dim tarikhShoro As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhShoro>.Value)), Minute(CDate(lyt.<TarikhShoro>.Value)), 0)
                        Dim tarikhPayan As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhPayan>.Value)), Minute(CDate(lyt.<TarikhPayan>.Value)), 0)


                        'تعریف Xml
                        Yadavariha.Add(<Item>
                                               <ID><%= lyt.<ID>.Value %></ID>
                                               <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                               <Matn><%= lyt.<Matn>.Value %></Matn>
                                               <Koja><%= lyt.<Koja>.Value %></Koja>
                                               <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                               <TarikhShoro><%= tarikhShoro %></TarikhShoro>
                                               <TarikhPayan><%= tarikhPayan %></TarikhPayan>
                                               <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                               <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                               <SMS><%= lyt.<SMS>.Value %></SMS>
                                               <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                           </Item>)

                        tarikhShoro = Nothing
                        tarikhPayan = Nothing

                    End If

                Case 3

                    ' Matches when the Shamsi day of month of rozMiladi equals that of the stored
                    ' start, inside the range; times are moved as in case 1.
                    Dim roozMotabegh As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth((CDate(lyt.<TarikhShoro>.Value)))
                    If TaghvimShamsi.Shamsi.GetDayOfMonth(rozMiladi) = roozMotabegh Then

                        'Xml فیلدهای لازم برای یک ردیف

                        Dim tarikhShoro As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhShoro>.Value)), Minute(CDate(lyt.<TarikhShoro>.Value)), 0)
                        Dim tarikhPayan As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhPayan>.Value)), Minute(CDate(lyt.<TarikhPayan>.Value)), 0)


                        'تعریف Xml
                        Yadavariha.Add(<Item>
                                               <ID><%= lyt.<ID>.Value %></ID>
                                               <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                               <Matn><%= lyt.<Matn>.Value %></Matn>
                                               <Koja><%= lyt.<Koja>.Value %></Koja>
                                               <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                               <TarikhShoro><%= tarikhShoro %></TarikhShoro>
                                               <TarikhPayan><%= tarikhPayan %></TarikhPayan>
                                               <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                               <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                               <SMS><%= lyt.<SMS>.Value %></SMS>
                                               <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                           </Item>)

                        tarikhShoro = Nothing
                        tarikhPayan = Nothing

                    End If

                Case 4
                    ' Needs both the Shamsi day and the Shamsi month of the start to match the
                    ' shown day. Example: a start on day 5 of month 2 shows only when the shown
                    ' day is day 5 of month 2.
                    Dim rooz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth((CDate(lyt.<TarikhShoro>.Value)))
                    Dim mah As Byte = TaghvimShamsi.Shamsi.GetMonth((CDate(lyt.<TarikhShoro>.Value)))
                    If TaghvimShamsi.Shamsi.GetDayOfMonth(rozMiladi) = rooz AndAlso TaghvimShamsi.Shamsi.GetMonth(rozMiladi) = mah Then

                        'Xml فیلدهای لازم برای یک ردیف

                        Dim tarikhShoro As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhShoro>.Value)), Minute(CDate(lyt.<TarikhShoro>.Value)), 0)
                        Dim tarikhPayan As New DateTime(rozMiladi.Year, rozMiladi.Month, rozMiladi.Day, Hour(CDate(lyt.<TarikhPayan>.Value)), Minute(CDate(lyt.<TarikhPayan>.Value)), 0)


                        'تعریف Xml
                        Yadavariha.Add(<Item>
                                               <ID><%= lyt.<ID>.Value %></ID>
                                               <Onvan><%= lyt.<Onvan>.Value %></Onvan>
                                               <Matn><%= lyt.<Matn>.Value %></Matn>
                                               <Koja><%= lyt.<Koja>.Value %></Koja>
                                               <TamamRooz><%= lyt.<TamamRooz> %></TamamRooz>
                                               <TarikhShoro><%= tarikhShoro %></TarikhShoro>
                                               <TarikhPayan><%= tarikhPayan %></TarikhPayan>
                                               <Tekrar><%= lyt.<Tekrar>.Value %></Tekrar>
                                               <Vazeyat><%= lyt.<Vazeyat>.Value %></Vazeyat>
                                               <SMS><%= lyt.<SMS>.Value %></SMS>
                                               <ZamanYadavari><%= lyt.<ZamanYadavari>.Value %></ZamanYadavari>
                                           </Item>)

                        tarikhShoro = Nothing
                        tarikhPayan = Nothing

                    End If

            End Select

        Next

        ' Sorting by start fixes the order of iTaghvim, and so the order in which reminders claim
        ' columns below: earlier starts take the lower free columns.
        Dim sortedYadavariha = From myY In Yadavariha...<Item>
                               Order By CDate(myY.<TarikhShoro>.Value) Ascending


        Dim QRadifShoro As Integer
        Dim QmatShoro As Byte
        Dim QRadifTosehShoro As Integer
        For Each Yadvari1 In sortedYadavariha

            ' Receives the row's start and end text; after the call the values of QmatShoro,
            ' QRadifShoro and QRadifTosehShoro go into the new entry in that order.
            MohasebehShoroVaToseh(Yadvari1.<TarikhShoro>.Value, Yadvari1.<TarikhPayan>.Value, QRadifShoro, QmatShoro, QRadifTosehShoro, True)
            iTaghvim.Add(New InfoTaghvimRoozaneh(Yadvari1.<ID>.Value, Yadvari1.<Onvan>.Value, QmatShoro, QRadifShoro, QRadifTosehShoro, Yadvari1.<Vazeyat>.Value))
        Next

        'برحسب ردیف بندی انجام شده ممکن ایت در یک ردیف چند یادآوری باشد برای هر یادآوری یک سلول لازم است
        Dim sotoonMotaneghyerYadavari As New Collection(Of InfoRadifhaDarTaghvimRoozaneh)
        ' One entry per slot, indexes 0 to 311. Any reminder whose RadifShoro + TosehRadif
        ' reaches 312 or more makes Item(i) below throw.
        For i As Integer = 0 To 311
            sotoonMotaneghyerYadavari.Add(New InfoRadifhaDarTaghvimRoozaneh(i, 0, False, False))
        Next

        ' Builds the slot table: each reminder marks every slot its button will cover.
        For Each itm In iTaghvim

            Debug.WriteLine(itm.ToString)
            Dim sh As Integer = itm.RadifShoro
            ' This is the last slot covered, the last row its button spans. Example: RadifShoro
            ' 10 and TosehRadif 2 mark slots 10, 11 and 12. With TosehRadif 0 the reminder marks
            ' its own slot only, and unless another reminder shares it that slot gets a
            ' one-row container below.
            Dim sp As Integer = itm.RadifShoro + itm.TosehRadif
            ' Every covered slot counts the reminder once, so TedadYadavari is the number of
            ' reminders overlapping that slot.
            For i As Integer = sh To sp
                'i را به عنوان شماره ردیف و ستون در نظر می گیریم
                Dim radif As InfoRadifhaDarTaghvimRoozaneh = sotoonMotaneghyerYadavari.Item(i)
                radif.ShomarehRadif = i
                radif.TedadYadavari += 1
                ' Flags are set only for multi-row reminders. Example: RadifShoro 10 and
                ' TosehRadif 2 mark slot 10 MotaselBeBaady and slots 11 and 12 MotaselBeGhably. A
                ' slot where one reminder ends and another begins carries both flags.
                If itm.TosehRadif > 0 Then
                    If i > itm.RadifShoro Then
                        radif.MotaselBeGhably = True
                    ElseIf i = itm.RadifShoro Then
                        radif.MotaselBeBaady = True
                    End If
                End If
                radif = Nothing
            Next

        Next

        ' First slot of the chain being grouped; it is read only inside the chain branch.
        Dim radifGridRo As Integer = -1

        For i As Integer = 0 To 311

            If sotoonMotaneghyerYadavari.Item(i).TedadYadavari > 0 Then

                ' A slot with neither flag holds only single-row reminders, so its container spans
                ' one row and its Tag is "slot|1". A slot flagged MotaselBeGhably never starts a
                ' container; the chain branch walks past it.
                If Not sotoonMotaneghyerYadavari.Item(i).MotaselBeGhably AndAlso Not sotoonMotaneghyerYadavari.Item(i).MotaselBeBaady Then

                    Dim grdParent As New Grid
                    Grid.SetColumn(grdParent, 2)
                    Grid.SetRow(grdParent, sotoonMotaneghyerYadavari.Item(i).ShomarehRadif)

                    grdParent.Tag = Join(New String() {sotoonMotaneghyerYadavari.Item(i).ShomarehRadif, 1}, "|")
                    grd.Children.Add(grdParent)
                ElseIf Not sotoonMotaneghyerYadavari.Item(i).MotaselBeGhably AndAlso sotoonMotaneghyerYadavari.Item(i).MotaselBeBaady Then

                    radifGridRo = sotoonMotaneghyerYadavari.Item(i).ShomarehRadif
                    Debug.WriteLine(String.Format("{0} {1}", "شماره ردیف شروع گرید", radifGridRo))

                    ' Example: slot 10 starts a chain, slots 11 and 12 carry MotaselBeGhably and
                    ' 13 does not. Then i moves 11, 12, 13 and stops, giving span 13 - 10 = 3 and
                    ' Tag "10|3". Reaching slot 311 sets i to 312, so the span includes the last
                    ' slot without reading index 312.
                    i += 1
                    If i < 312 Then
                        While sotoonMotaneghyerYadavari.Item(i).MotaselBeGhably
                            If i = 311 Then
                                i = 312
                                Exit While
                            End If
                            i += 1
                        End While
                    End If

                    Debug.WriteLine(String.Format("{0} {1}", "ادامه دادن گرید تا", i))
                    Dim grdParent As New Grid
                    Grid.SetColumn(grdParent, 2)
                    Grid.SetRow(grdParent, radifGridRo)
                    Grid.SetRowSpan(grdParent, i - radifGridRo)
                    grdParent.Tag = Join(New String() {radifGridRo, i - radifGridRo}, "|")
                    grd.Children.Add(grdParent)
                    ' Steps back one so the For's Next lands on the first slot after the chain, 13
                    ' in the example, which is then tested on its own.
                    i -= 1

                End If

            End If

        Next

        'final addition of rows and columns
        For Each child In grd.Children

            ' Only the containers made above are Grid children now, since the older ones were
            ' removed at the start.
            If TypeOf child Is Grid Then
                Debug.WriteLine(String.Format("{0} {1}", "تعریف ستون ها و ردیف های لازم برای گریدها", CType(child, Grid).Tag))

                ' The placement loop below needs each container's Tag to list, from its third
                ' field on, the slot numbers the container covers; the tags built above hold only
                ' two fields.
                SakhtSottonVaRadifHayGrid(child, sotoonMotaneghyerYadavari)
            End If

        Next

        For Each itm In iTaghvim

            Dim myInfoTaghvimRoozaneh As InfoTaghvimRoozaneh = itm
            Dim grdParent As Grid = Nothing
            Dim ColumnShoro As Integer = -1

            Dim radifDarGrid As Integer = -1

            '//find the Radif
            'find  the Column
            For Each ctl In grd.Children

                If TypeOf ctl Is Grid Then

                    ' Tag fields from the third on are compared as text with RadifShoro. The first
                    ' container that lists that slot becomes the reminder's parent.
                    Dim ms() As String = Split(CType(ctl, Grid).Tag, "|")
                    Dim ms2 = ms.Skip(2)
                    If ms2.Contains(myInfoTaghvimRoozaneh.RadifShoro) Then
                        'grid  ای یافت شد که اولین یادآوری در ستون آن باشد
                        grdParent = ctl
                        Exit For
                    End If

                End If

            Next
            ' If no container listed the slot, grdParent is still Nothing and reading its Tag
            ' throws.
            Dim mss() As String = Split(grdParent.Tag, "|")
            Dim RadifShoroHa As Integer = CInt(mss(0))
            Dim RadifTosehHa As Integer = CInt(mss(1))

            Dim radifshoro2 As Integer = CInt(mss(2))
            ' Counts from the first listed slot up to RadifShoro to get the row inside the
            ' container. Example: listed slots 10, 11, 12 with RadifShoro 12 make radifDarGrid 0,
            ' 1, 2, so it ends at 2.
            For idx As Integer = radifshoro2 To radifshoro2 + RadifShoroHa
                radifDarGrid += 1

                If idx = myInfoTaghvimRoozaneh.RadifShoro Then

                    Exit For
                End If
            Next

            ' Looks for the first free column in that row. First throws when no child sits at
            ' column idx and row radifDarGrid, and the Catch stops the loop with ColumnShoro on
            ' that column. Example: with columns 0 and 1 taken, the button goes in column 2. The
            ' loop runs at most mss(1) times.
            For idx As Integer = 0 To RadifTosehHa - 1
                Try

                    ColumnShoro += 1

                    Dim ctr As UIElement = grdParent.Children.Cast(Of UIElement).First(Function(child) Grid.GetColumn(child) = idx AndAlso Grid.GetRow(child) = radifDarGrid)

                Catch ex As Exception

                    Exit For

                End Try

            Next

            ' ColumnShoro is still -1 only when mss(1) is 0 or less, and then no button is made.
            If Not ColumnShoro = -1 AndAlso Not radifDarGrid = -1 Then

                Dim btn As Button = New Button
                btn.Style = stl

                AddHandler btn.Click, AddressOf btnYadavri_Click
                btn.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari) '0

                btn.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)

                ' Vazeyat 1 adds the busy colour as an opacity mask on top of the usual reminder
                ' colours.
                If myInfoTaghvimRoozaneh.Vazeyat = 1 Then
                    btn.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)
                End If

                ' Uid carries DaghigheShoro as text, and Tag carries the ID, as the all-day
                ' reminder buttons do.
                btn.Uid = myInfoTaghvimRoozaneh.DaghigheShoro '--1
                btn.Tag = myInfoTaghvimRoozaneh.ID '-2
                btn.Content = myInfoTaghvimRoozaneh.Onvan
                btn.Margin = New Thickness(1, 1, 2, 1)
                Grid.SetColumn(btn, ColumnShoro)
                Grid.SetRow(btn, radifDarGrid)
                ' One Rectangle per covered row marks those cells as taken, because Grid.GetRow on
                ' the button reports only its start row. Without them, a later reminder starting
                ' in a lower row of this button could pick the same column.
                For i As Integer = 1 To myInfoTaghvimRoozaneh.TosehRadif + 1
                    Dim rect As New Rectangle

                    Grid.SetRow(rect, radifDarGrid + i - 1)
                    Grid.SetColumn(rect, ColumnShoro)

                    grdParent.Children.Add(rect)
                Next

                ' TosehRadif 2 spans 3 rows, the same slots RadifShoro to RadifShoro + 2 that were
                ' counted in the slot table.
                Grid.SetRowSpan(btn, myInfoTaghvimRoozaneh.TosehRadif + 1)
                grdParent.Children.Add(btn)

            End If

            mss = Nothing

        Next

        ' Empties iTaghvim and the slot table so the next call starts with no entries; GC.Collect
        ' then forces a full collection after the document and queries are dropped.
        iTaghvim.Clear()
        sotoonMotaneghyerYadavari.Clear()
        rozMiladi = Nothing
        sotoonMotaneghyerYadavari = Nothing
        xmlYadavariha = Nothing
        TozihatHa = Nothing
        TamamRoozHa = Nothing
        stl = Nothing
        GC.Collect()
    End Sub

#End Region


End Class
