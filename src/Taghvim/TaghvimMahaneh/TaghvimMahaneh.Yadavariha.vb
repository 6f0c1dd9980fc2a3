' Fills the 42-day month grid grdRoozha with reminder buttons read from the reminders XML file,
' and a day cell gets a new button only while its count in iTaghvim is below two.
' MohasebehYadavariHayMah loads the file and runs its passes in a fixed order: continuing all-day
' daily reminders, then multi-day one-off reminders, then the other one-off and daily ones, then
' weekly, monthly and yearly ones, so earlier passes take a day's two slots first. The first two
' passes remove what they placed from the loaded document, and the later deferred queries read
' that same document, so nothing is placed twice. Every placement updates the iTaghvim counters
' and takes its row and column from BargardandanCelYadavari. Every button sends its clicks to
' btnYadavri_Click, which raises the reminder's ID.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Xml.Linq
Imports TaghvimShamsi
Imports <xmlns="http://tempuri.org/Yadavariha.xsd">


Partial Public Class TaghvimMahaneh
    Inherits UserControl


    ''' <summary>
    ''' Builds all reminder buttons for the 42 days that start at KPaeayn, which is cell 0 of the
    ''' grid. It runs the two helper passes first, then loops over the one-off/daily query and the
    ''' repeating query. The cell counters in iTaghvim decide which slot each reminder takes and
    ''' whether it gets a button at all.
    ''' </summary>
    Private Sub MohasebehYadavariHayMah(ByVal s As Integer, ByVal m As Integer, ByVal KPaeayn As DateTime)

        Dim tarikhFeli As DateTime = KPaeayn
        ' The file is loaded again on each call, so the Remove calls made by the helpers change
        ' only this in-memory copy and never the file.
        Dim xmlYadavariha = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\Yadavariha\Yadavariha.xml")




        ' Example: KPaeayn 2024-03-01 gives tarikhPayan 2024-04-11 and tarikhPayan2 2024-04-11
        ' 23:59:59, so a reminder at any hour of the last grid day still passes the "<=
        ' tarikhPayan2" tests.
        Dim tarikhPayan = tarikhFeli.AddDays(41)
        Dim tarikhPayan2 As New DateTime(tarikhPayan.Year, tarikhPayan.Month, tarikhPayan.Day, 23, 59, 59)

        ' This must run before qTekrarSefr is enumerated. A daily all-day reminder that starts
        ' exactly at KPaeayn also meets that query's start test, and only its removal here keeps
        ' it from being placed twice.
        SakhtBtnTamamRoozHarRoozEdamehDar(xmlYadavariha, tarikhFeli)

        Dim styleYadavari = CType(Me.FindResource("btnRokhdadYadavariMahaneh"), Style)

        Dim innerTemp As DateTime


        ' This query is deferred, so it runs again each time it is enumerated: once inside
        ' SakhtBtnBedoonTekrarEdamehDar and once in the loop below. Sorting by start date means
        ' earlier reminders take a day's two visible slots first. One-off and daily reminders that
        ' start on the grid pass, and daily ones that started before it and still run.
        Dim qTekrarSefr = From r In xmlYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) _
            Order By CType(r.Element(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")), DateTime) _
        Where CType(r.Element(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Byte) <= 1 _
        AndAlso CType(r.Element(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")), DateTime) <= tarikhPayan2 _
                     AndAlso (CType(r.Element(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")), DateTime) >= tarikhFeli _
                 OrElse (CType(CType(r.Element(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value,  _
                   Byte), TekrarYadavariEnum) = TekrarYadavariEnum.HarRooz _
             AndAlso CType(r.Element(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")), DateTime) >= tarikhFeli))


        'Hame Roozhaye tarikh 42 roozeh Ke Yeki Toleyshon Yek Dore Kamel Dare
        Dim InitialTargetArray As New System.Collections.Specialized.StringCollection
        ' The counter runs 0 to 41, so the item index of each key equals its grid cell: six weeks
        ' of seven days.
        For counter As Byte = 0 To 41
            innerTemp = tarikhFeli.AddDays(counter)

            ' Keys carry only month, day and year, with no zero padding, e.g. "#3/1/2024#". Every
            ' later lookup builds the same string, so a reminder matches a cell by its date alone
            ' and its time of day is ignored. IndexOf gives -1 for any date outside the 42 days.
            InitialTargetArray.Add("#" & innerTemp.Month & "/" & innerTemp.Day & "/" & innerTemp.Year & "#")

        Next
        ' -1 is the IndexOf result for a date that is not on the grid; the lookups below test for
        ' it before touching iTaghvim.
        Dim indexOfDate As Integer = -1


        ' This helper enumerates qTekrarSefr and removes the multi-day one-offs from the document.
        ' Because of that, the loop below, which enumerates the query afresh, sees only single-day
        ' one-offs and daily reminders. The multi-day ones therefore take slots before them.
        SakhtBtnBedoonTekrarEdamehDar(qTekrarSefr, InitialTargetArray, styleYadavari)

        ' T and h receive the row and column from BargardandanCelYadavari through ByRef. They
        ' start at 0 and are overwritten before each button uses them.
        Dim T As Byte = Nothing
        Dim h As Byte = Nothing


        For Each TekrarSefr In qTekrarSefr

            ' The Tekrar element's text is compared with the enum values, so "0" selects the
            ' one-off case and "1" the daily case.
            Select Case TekrarSefr.<Tekrar>.Value

                Case TekrarYadavariEnum.BedoonTekrar
                    ' No -1 test is needed here, because the query keeps one-off reminders only
                    ' when they start between tarikhFeli and tarikhPayan2, and those dates are all
                    ' in InitialTargetArray.
                    indexOfDate = InitialTargetArray.IndexOf("#" & CDate(TekrarSefr.<TarikhShoro>.Value).Month & "/" & _
                                                  CDate(TekrarSefr.<TarikhShoro>.Value).Day & "/" & _
                                                  CDate(TekrarSefr.<TarikhShoro>.Value).Year & "#")

                    ' TedadBishtar is the number of reminders already counted on this day. Only
                    ' counts 0 and 1 get a button, and the flags record which of the two slots is
                    ' now taken.
                    If iTaghvim(indexOfDate).TedadBishtar < 2 Then
                        'Agar Roozaye 2 Radife Yadavari Nashod inja Pas637 nemikonim
                        If iTaghvim(indexOfDate).TedadBishtar + 1 = 1 Then
                            iTaghvim(indexOfDate).RadifAvalPor = True
                        End If
                        If iTaghvim(indexOfDate).TedadBishtar + 1 = 2 Then
                            iTaghvim(indexOfDate).RadifDovomPor = True
                        End If
                        ' The slot number is the count plus one. Example: the first reminder in
                        ' cell 15 gives slot 1, row 2*3+1 = 7, column 15 Mod 7 = 1.
                        BargardandanCelYadavari(indexOfDate, _
                                                iTaghvim(indexOfDate).TedadBishtar + 1, T, h)


                        Dim btnYadavariha As New Button
                        btnYadavariha.Style = styleYadavari
                        AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
                        btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
                        btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
                        ' A Vazeyat of 1 adds an OpacityMask in the busy colour from the settings;
                        ' any other value leaves the button fully drawn.
                        If CDbl(TekrarSefr.<Vazeyat>.Value) = 1 Then
                            btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)

                        End If

                        ' btnYadavri_Click reads this Tag back and parses it as the reminder's
                        ' Guid.
                        btnYadavariha.Tag = TekrarSefr.<ID>.Value
                        btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(TekrarSefr, False)

                        ' Buttons in column 0 are shifted 1.5 units to the left.
                        If h = 0 Or h = 7 Or h = 14 Or h = 21 Or h = 28 Or h = 35 Then
                            btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
                        End If
                        Grid.SetColumn(btnYadavariha, h)
                        Grid.SetRow(btnYadavariha, T)
                        Grid.SetColumnSpan(btnYadavariha, 1)
                        grdRoozha.Children.Add(btnYadavariha)

                    End If
                    ' The count rises even when no button was made, so it holds every reminder on
                    ' the day, not only the two shown.
                    iTaghvim(indexOfDate).TedadBishtar += 1

                Case TekrarYadavariEnum.HarRooz
                    Dim TarikhShoroHarRooz As DateTime
                    ' The start is clipped to the first grid day. Daily reminders that began
                    ' earlier reach this loop through the query's OrElse branch.
                    If CType(TekrarSefr.<TarikhShoro>.Value, Date) < tarikhFeli Then
                        TarikhShoroHarRooz = tarikhFeli
                    Else
                        TarikhShoroHarRooz = CDate(TekrarSefr.<TarikhShoro>.Value)
                    End If
                    Dim TarikhPayanHarRooz As DateTime
                    ' The end is clipped to the last second of the grid, so the range below never
                    ' runs past cell 41.
                    If CType(TekrarSefr.<TarikhPayan>.Value, Date) > tarikhPayan2 Then
                        TarikhPayanHarRooz = tarikhPayan2
                    Else
                        TarikhPayanHarRooz = CDate(TekrarSefr.<TarikhPayan>.Value)
                    End If

                    ' The range has one date per day from the clipped start. Example: start on
                    ' grid day 3 and end on grid day 5 at a later time of day gives 2 whole days +
                    ' 1 = 3 dates, for cells 3, 4 and 5.
                    Dim query = From r In _
                                Enumerable.Range(0, ((TarikhPayanHarRooz - TarikhShoroHarRooz).Days) + 1) _
                                Select TarikhShoroHarRooz.AddDays(r)

                    For Each rooz In query 'Anjamesh


                        indexOfDate = InitialTargetArray.IndexOf("#" & rooz.Month & "/" & rooz.Day & "/" & rooz.Year & "#")

                        ' Each day is looked up by its key, and a day that is not found is skipped
                        ' without touching any counter.
                        If indexOfDate <> -1 Then
                            'Agar Roozaye 2 Radife Yadavari Nashod inja Pas637 nemikonim
                            If iTaghvim(indexOfDate).TedadBishtar < 2 Then
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 1 Then
                                    iTaghvim(indexOfDate).RadifAvalPor = True
                                End If
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 2 Then
                                    iTaghvim(indexOfDate).RadifDovomPor = True
                                End If
                                BargardandanCelYadavari(indexOfDate, _
                                                        iTaghvim(indexOfDate).TedadBishtar + 1, T, h)

                                Dim btnYadavariha As New Button
                                btnYadavariha.Style = styleYadavari
                                AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
                                btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
                                btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
                                If CDbl(TekrarSefr.<Vazeyat>.Value) = 1 Then
                                    btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)
                                End If

                                btnYadavariha.Tag = TekrarSefr.<ID>.Value
                                btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(TekrarSefr, False)

                                If h = 0 Or h = 7 Or h = 14 Or h = 21 Or h = 28 Or h = 35 Then
                                    btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
                                End If
                                Grid.SetColumn(btnYadavariha, h)
                                Grid.SetRow(btnYadavariha, T)
                                Grid.SetColumnSpan(btnYadavariha, 1)
                                grdRoozha.Children.Add(btnYadavariha)

                            End If
                            iTaghvim(indexOfDate).TedadBishtar += 1
                        End If
                    Next
            End Select



        Next
        'EnhesarDarVorodiPas
        qTekrarSefr = Nothing


        ' Repeating reminders (Tekrar 2 or more) that have not ended before the grid starts. Their
        ' start date has no upper bound here, so each case below must itself decide whether any
        ' occurrence falls on the grid.
        Dim qHarAsbooe = From r In xmlYadavariha.Descendants(XName.Get("Item", "http://tempuri.org/Yadavariha.xsd")) _
                    Order By CType(r.Element(XName.Get("TarikhShoro", "http://tempuri.org/Yadavariha.xsd")), DateTime) _
        Where CType(r.Element(XName.Get("Tekrar", "http://tempuri.org/Yadavariha.xsd")).Value, Byte) >= 2 _
        AndAlso CType(r.Element(XName.Get("TarikhPayan", "http://tempuri.org/Yadavariha.xsd")), DateTime) >= tarikhFeli

        For Each TekrarAsbooei In qHarAsbooe

            ' Tekrar values above 1 that match none of the three cases place nothing.
            Select Case TekrarAsbooei.<Tekrar>.Value

                Case TekrarYadavariEnum.HarHaftehYekBar
                    Dim TarikhShoroAsbooei As DateTime = CDate(TekrarAsbooei.<TarikhShoro>.Value)
                    ' Weekday counts from Saturday: Saturday 1, Sunday 2, and so on to Friday 7. A
                    ' reminder that starts on a Tuesday therefore gets 4.
                    Dim RooziAzHaftee As Byte = Weekday(CDate(TekrarAsbooei.<TarikhShoro>.Value), Microsoft.VisualBasic.FirstDayOfWeek.Saturday)


                    Dim TarikhPayanAsbooei As DateTime
                    If CDate(TekrarAsbooei.<TarikhPayan>.Value) > tarikhPayan2 Then
                        TarikhPayanAsbooei = tarikhPayan2
                    Else
                        TarikhPayanAsbooei = CDate(TekrarAsbooei.<TarikhPayan>.Value)
                    End If


                    ' If a weekly reminder starts after the grid's last day, the day count below
                    ' is negative and Enumerable.Range throws. The empty Catch then skips that
                    ' reminder.
                    Try
                        ' The range starts at the reminder's own start date, not at the grid
                        ' start. Days before the grid are still walked, but their lookup gives -1.
                        ' Subtracting the Date parts counts whole calendar days.
                        Dim queryAsbooei = From r In _
                                   Enumerable.Range(0, ((TarikhPayanAsbooei.Date - TarikhShoroAsbooei.Date).Days + 1)) _
                            Select TarikhShoroAsbooei.AddDays(r)

                        For Each rooz In queryAsbooei
                            ' Only days with the start's weekday pass, which is every seventh date
                            ' from the start.
                            If Weekday(rooz, Microsoft.VisualBasic.FirstDayOfWeek.Saturday) = RooziAzHaftee Then

                                indexOfDate = InitialTargetArray.IndexOf("#" & rooz.Month & "/" & rooz.Day & "/" & rooz.Year & "#")

                                If indexOfDate <> -1 Then
                                    'Agar Roozaye 2 Radife Yadavari Nashod inja Pas637 nemikonim
                                    If iTaghvim(indexOfDate).TedadBishtar < 2 Then
                                        If iTaghvim(indexOfDate).TedadBishtar + 1 = 1 Then
                                            iTaghvim(indexOfDate).RadifAvalPor = True
                                        End If
                                        If iTaghvim(indexOfDate).TedadBishtar + 1 = 2 Then
                                            iTaghvim(indexOfDate).RadifDovomPor = True
                                        End If
                                        BargardandanCelYadavari(indexOfDate, _
                                                                iTaghvim(indexOfDate).TedadBishtar + 1, T, h)

                                        Dim btnYadavariha As New Button
                                        btnYadavariha.Style = styleYadavari
                                        AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
                                        btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
                                        btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
                                        If CDbl(TekrarAsbooei.<Vazeyat>.Value) = 1 Then
                                            btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)

                                        End If

                                        btnYadavariha.Tag = TekrarAsbooei.<ID>.Value
                                        btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(TekrarAsbooei, False)

                                        If h = 0 Or h = 7 Or h = 14 Or h = 21 Or h = 28 Or h = 35 Then
                                            btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
                                        End If
                                        Grid.SetColumn(btnYadavariha, h)
                                        Grid.SetRow(btnYadavariha, T)
                                        Grid.SetColumnSpan(btnYadavariha, 1)
                                        grdRoozha.Children.Add(btnYadavariha)



                                    End If
                                    iTaghvim(indexOfDate).TedadBishtar += 1
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                Case TekrarYadavariEnum.Harmah

                    ' Only the day of the Shamsi month is kept from the start; the month and year
                    ' come from SalEntekhaby and MahEntekhaby.
                    Dim ruz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth(CDate(TekrarAsbooei.<TarikhShoro>.Value))

                    Try
                        ' Only the occurrence in the selected Shamsi month is tried. The days of
                        ' the neighbouring months that also show on the grid get no monthly
                        ' occurrence from this pass.
                        innerTemp = DateConvertor.ShamsiToMiladi(SalEntekhaby, MahEntekhaby, ruz)
                        Dim TarikhPayanMah As DateTime = CDate(TekrarAsbooei.<TarikhPayan>.Value)
                        ' Both checks compare with the date part of the end and the start.
                        ' Continue For moves on to the next reminder of qHarAsbooe when this
                        ' month's occurrence lies outside the reminder's span.
                        If (innerTemp > New DateTime(TarikhPayanMah.Year, TarikhPayanMah.Month, TarikhPayanMah.Day)) = True Then
                            Continue For
                        End If
                        Dim TarikhShoroMah As DateTime = CDate(TekrarAsbooei.<TarikhShoro>.Value)
                        If (innerTemp < New DateTime(TarikhShoroMah.Year, TarikhShoroMah.Month, TarikhShoroMah.Day)) = True Then
                            Continue For
                        End If

                        indexOfDate = InitialTargetArray.IndexOf("#" & innerTemp.Month & "/" & innerTemp.Day & "/" & innerTemp.Year & "#")

                        ' Unlike the one-off case, this lookup is tested for -1 before the
                        ' counters are touched.
                        If indexOfDate <> -1 Then
                            'Agar Roozaye 2 Radife Yadavari Nashod inja Pas637 nemikonim
                            If iTaghvim(indexOfDate).TedadBishtar < 2 Then
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 1 Then
                                    iTaghvim(indexOfDate).RadifAvalPor = True
                                End If
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 2 Then
                                    iTaghvim(indexOfDate).RadifDovomPor = True
                                End If
                                BargardandanCelYadavari(indexOfDate, _
                                                        iTaghvim(indexOfDate).TedadBishtar + 1, T, h)

                                Dim btnYadavariha As New Button
                                btnYadavariha.Style = styleYadavari
                                AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
                                btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
                                btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
                                If CDbl(TekrarAsbooei.<Vazeyat>.Value) = 1 Then
                                    btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)
                                End If

                                btnYadavariha.Tag = TekrarAsbooei.<ID>.Value
                                btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(TekrarAsbooei, False)

                                If h = 0 Or h = 7 Or h = 14 Or h = 21 Or h = 28 Or h = 35 Then
                                    btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
                                End If
                                Grid.SetColumn(btnYadavariha, h)
                                Grid.SetRow(btnYadavariha, T)
                                Grid.SetColumnSpan(btnYadavariha, 1)
                                grdRoozha.Children.Add(btnYadavariha)

                            End If

                            iTaghvim(indexOfDate).TedadBishtar += 1
                        End If
                    Catch ex As Exception
                        ' Any exception from the conversion, a date cast or the lookup lands here.
                        ' It writes a debug line, places nothing and lets the loop go on to the
                        ' next reminder.
                        System.Diagnostics.Debug.WriteLine("تاریخ معتبر نیست در هر ماه")

                    End Try

                Case TekrarYadavariEnum.HarSal

                    ' The Shamsi month and day of the start are kept. Example: a start of
                    ' 1402/05/10 with SalEntekhaby 1403 tries 1403/05/10.
                    Dim ruz As Byte = TaghvimShamsi.Shamsi.GetDayOfMonth(CDate(TekrarAsbooei.<TarikhShoro>.Value))
                    Dim mah As Byte = TaghvimShamsi.Shamsi.GetMonth(CDate(TekrarAsbooei.<TarikhShoro>.Value))

                    Try

                        ' Only the occurrence in the selected Shamsi year is tried, so a yearly
                        ' date on grid days that belong to another Shamsi year is not placed.
                        innerTemp = DateConvertor.ShamsiToMiladi(SalEntekhaby, _
                                        mah, ruz)

                        Dim TarikhPayanMah As DateTime = CDate(TekrarAsbooei.<TarikhPayan>.Value)
                        If (innerTemp > New DateTime(TarikhPayanMah.Year, TarikhPayanMah.Month, TarikhPayanMah.Day)) = True Then
                            Continue For
                        End If
                        Dim TarikhShoroMah As DateTime = CDate(TekrarAsbooei.<TarikhShoro>.Value)
                        If (innerTemp < New DateTime(TarikhShoroMah.Year, TarikhShoroMah.Month, TarikhShoroMah.Day)) = True Then
                            Continue For
                        End If
                        ' An occurrence in a month that is not on the 42-day grid gives -1 here
                        ' and is skipped.
                        indexOfDate = InitialTargetArray.IndexOf("#" & innerTemp.Month & "/" & innerTemp.Day & "/" & innerTemp.Year & "#")

                        If indexOfDate <> -1 Then
                            'Agar Roozaye 2 Radife Yadavari Nashod inja Pas637 nemikonim
                            If iTaghvim(indexOfDate).TedadBishtar < 2 Then
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 1 Then
                                    iTaghvim(indexOfDate).RadifAvalPor = True
                                End If
                                If iTaghvim(indexOfDate).TedadBishtar + 1 = 2 Then
                                    iTaghvim(indexOfDate).RadifDovomPor = True
                                End If
                                BargardandanCelYadavari(indexOfDate, _
                                                        iTaghvim(indexOfDate).TedadBishtar + 1, T, h)

                                Dim btnYadavariha As New Button
                                btnYadavariha.Style = styleYadavari
                                AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
                                btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
                                btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
                                If CDbl(TekrarAsbooei.<Vazeyat>.Value) = 1 Then
                                    btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)
                                End If

                                btnYadavariha.Tag = TekrarAsbooei.<ID>.Value
                                btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(TekrarAsbooei, False)

                                If h = 0 Or h = 7 Or h = 14 Or h = 21 Or h = 28 Or h = 35 Then
                                    btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
                                End If
                                Grid.SetColumn(btnYadavariha, h)
                                Grid.SetRow(btnYadavariha, T)
                                Grid.SetColumnSpan(btnYadavariha, 1)
                                grdRoozha.Children.Add(btnYadavariha)

                            End If

                            iTaghvim(indexOfDate).TedadBishtar += 1
                        End If
                    Catch ex As Exception
                        ' Same handling as the monthly case: a debug line, and the reminder is
                        ' skipped.
                        System.Diagnostics.Debug.WriteLine("تاریخ معتبر نیست در هر سالانه")

                    End Try


            End Select

        Next
        'EnhesarDarVorodiPas
        tarikhPayan = Nothing
        ' Clearing the locals and then calling GC.Collect forces a full collection before the
        ' method returns, once the loaded document and its queries are no longer referenced.
        InitialTargetArray = Nothing
        tarikhPayan2 = Nothing
        qTekrarSefr = Nothing
        xmlYadavariha = Nothing


        GC.Collect()


    End Sub

    ''' <summary>
    ''' All-day daily reminders that began on or before the first grid day (KPaeayn) and still run
    ''' then take their rows first, from cell 0 through their end day (cell 41 at most), as MinCal's
    ''' MohasebehYadavariTamamRoozHarRoozEdamehDar marks them. They are then removed from the loaded
    ''' copy of the file (never saved), so the later passes over it do not place them again.
    ''' </summary>
    Private Sub SakhtBtnTamamRoozHarRoozEdamehDar(ByVal xmlYadavariha As XDocument, ByVal KPaeayn As DateTime)
        ' The style is looked up again here; each helper looks it up on its own rather than taking
        ' it from the caller.
        Dim styleYadavari = CType(Me.FindResource("btnRokhdadYadavariMahaneh"), Style)
        ' Only daily reminders whose TamamRooz flag is true and whose span covers KPaeayn pass.
        ' Daily reminders that are not all-day are left for the caller's loop, which clips them to
        ' the grid.
        Dim YadavariAsli = From r In xmlYadavariha...<Item> _
                           Order By CDate(r.<TarikhShoro>.Value) _
                           Where CDate(r.<TarikhShoro>.Value) <= KPaeayn AndAlso CDate(r.<TarikhPayan>.Value) >= KPaeayn _
                           AndAlso CByte(r.<Tekrar>.Value) = TekrarYadavariEnum.HarRooz AndAlso CBool(r.<TamamRooz>.Value)
        For Each Yadavari In YadavariAsli
            ' The end is counted as whole days from the grid start. Example: an end 10 days after
            ' KPaeayn fills cells 0 to 10, and an end 60 days after fills only cells 0 to 41.
            Dim CellPayan As Integer = Math.Min(41, (CDate(Yadavari.<TarikhPayan>.Value).Date - KPaeayn.Date).Days)
            For idCell As Integer = 0 To CellPayan
                SakhtBtnYadavari(Yadavari, idCell, styleYadavari)
            Next
        Next
        ' Remove on a query takes a snapshot of the matched elements before detaching them, so the
        ' deferred query can be removed while it is being evaluated. Only this document loses
        ' them.
        YadavariAsli.Remove()
    End Sub

    ''' <summary>
    ''' One-off reminders of qYadavariha (which holds only those starting on the grid) whose end
    ''' falls on a later day get a button on every day from the start through the end day, cell 41
    ''' at most. Like the pass above, they are then removed from the loaded copy, so the one-off
    ''' case of the caller's loop, which places a reminder on its start day only, skips them.
    ''' </summary>
    Private Sub SakhtBtnBedoonTekrarEdamehDar(ByVal qYadavariha As IEnumerable(Of XElement), ByVal Anasor As System.Collections.Specialized.StringCollection, ByVal styleYadavari As Style)
        ' This query is layered on the caller's deferred query, so enumerating it, and later
        ' calling Remove on it, re-reads the document each time.
        Dim ChandRoozeh = From r In qYadavariha _
                          Where CByte(r.<Tekrar>.Value) = TekrarYadavariEnum.BedoonTekrar _
                          AndAlso CDate(r.<TarikhPayan>.Value).Date > CDate(r.<TarikhShoro>.Value).Date
        For Each Yadavari In ChandRoozeh
            Dim Shoro As DateTime = CDate(Yadavari.<TarikhShoro>.Value)
            ' qYadavariha keeps only starts that lie on the grid, so the start's key is always
            ' found here.
            Dim CellShoro As Integer = Anasor.IndexOf("#" & Shoro.Month & "/" & Shoro.Day & "/" & Shoro.Year & "#")
            ' Example: a start in cell 39 that ends 5 days later gives Min(41, 44) = 41, so only
            ' cells 39 to 41 get buttons.
            Dim CellPayan As Integer = Math.Min(41, CellShoro + (CDate(Yadavari.<TarikhPayan>.Value).Date - Shoro.Date).Days)
            For idCell As Integer = CellShoro To CellPayan
                SakhtBtnYadavari(Yadavari, idCell, styleYadavari)
            Next
        Next
        ' The snapshot Remove detaches these reminders from the document. The caller's next
        ' enumeration of qYadavariha no longer yields them, so each is placed by this method only.
        ChandRoozeh.Remove()
    End Sub

    ''' <summary>
    ''' Puts one reminder button in the next free row of cell idCell and counts it, as each case of
    ''' MohasebehYadavariHayMah does; a cell that already shows two only counts it.
    ''' </summary>
    Private Sub SakhtBtnYadavari(ByVal Yadavari As XElement, ByVal idCell As Integer, ByVal styleYadavari As Style)
        ' T and h are filled by BargardandanCelYadavari before they are read.
        Dim T, h As Byte
        ' This uses the same rule as the caller's cases: slot flags, then the next slot's row and
        ' column, then a button, and only while fewer than two reminders are counted.
        If iTaghvim(idCell).TedadBishtar < 2 Then
            If iTaghvim(idCell).TedadBishtar + 1 = 1 Then iTaghvim(idCell).RadifAvalPor = True
            If iTaghvim(idCell).TedadBishtar + 1 = 2 Then iTaghvim(idCell).RadifDovomPor = True
            BargardandanCelYadavari(idCell, iTaghvim(idCell).TedadBishtar + 1, T, h)

            Dim btnYadavariha As New Button
            btnYadavariha.Style = styleYadavari
            AddHandler btnYadavariha.Click, AddressOf btnYadavri_Click
            btnYadavariha.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
            btnYadavariha.Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
            If CDbl(Yadavari.<Vazeyat>.Value) = 1 Then
                btnYadavariha.OpacityMask = New SolidColorBrush(My.Settings.RangBusyYadavari)
            End If
            btnYadavariha.Tag = Yadavari.<ID>.Value
            btnYadavariha.Content = SubVaFunctionEshterakyBaynTaghvimHa.BargardandanNevshtehYadavariha(Yadavari, False)
            ' The first column gets the same -1.5 left margin as in the passes above.
            If h = 0 Then
                btnYadavariha.Margin = New Thickness(-1.5, 0, 0, 0)
            End If
            Grid.SetColumn(btnYadavariha, h)
            Grid.SetRow(btnYadavariha, T)
            Grid.SetColumnSpan(btnYadavariha, 1)
            grdRoozha.Children.Add(btnYadavariha)
        End If
        ' The counter rises even when the cell is full, so it holds the total number of reminders
        ' on the day.
        iTaghvim(idCell).TedadBishtar += 1
    End Sub

    ''' <summary>
    ''' Every reminder button shares this handler; its Tag holds the reminder's ID, a Guid, which
    ''' MainWindow opens in the reminder form.
    ''' </summary>
    Private Sub btnYadavri_Click(sender As Object, e As RoutedEventArgs)
        ' The Tag is turned into text and parsed as a Guid; text that is not in a Guid format
        ' makes the constructor throw.
        RaiseEvent YadavariClickShod(New Guid(CStr(CType(sender, Button).Tag)))
    End Sub

End Class

''' <summary>
''' The month grid's arithmetic, kept apart from the control so it needs no WPF.
''' </summary>
Friend Module MohasebehCelTaghvimMahaneh

    ''' <summary>
    ''' Gives the grdRoozha row and column of reminder/event slot Radif (1 or 2) of day cell idCell
    ''' (0 to 41). Cells run in rows of seven, so the column is idCell Mod 7 and the week idCell \ 7.
    ''' Each week takes three grid rows: the day-number strip, then slot 1, then slot 2. Example:
    ''' cell 9, slot 2 gives row 5, column 2.
    ''' </summary>
    Friend Sub BargardandanCelYadavari(ByVal idCell As Integer, ByVal Radif As Integer, ByRef Satr As Byte, ByRef Sotoon As Byte)
        ' Example: cell 41, slot 2 gives 5*3+2 = 17, which is the largest row reached for cells 0
        ' to 41 and slots 1 and 2, so CByte does not overflow.
        Satr = CByte((idCell \ 7) * 3 + Radif)
        ' The column is the day's place in its week, 0 to 6, and cell 0 sits in column 0.
        Sotoon = CByte(idCell Mod 7)
    End Sub

End Module
