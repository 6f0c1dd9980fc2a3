' Backs a settings page: it fills the page's lists from the Azan, Payam\Seda and PostehAbyat
' folders and from the city XML file, then copies every saved My.Settings value into the controls.
' Each change handler writes its one setting back and calls My.Settings.Save at once, so no
' separate apply step exists. The constructor must fill the lists before GerftanTanzimat runs,
' because saved values are reselected by matching item Content. TanzimatRoyCTLHaSetShod tells
' several handlers whether that first load is still in progress. Backup and restore pack the
' application's XML data files into an OPC package, unpack them into the data folder and restart
' the application.
Imports System.IO
Imports System.IO.Packaging
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Xml.XPath
Imports System.Xml
Imports System.Globalization
Imports System.Media
Imports System.Windows.Media

Public Class Tanzimat
    ''' <summary>
    ''' Untyped, so calls on it are late-bound. It holds the Abyat window created by the last folder
    ''' choice, and Khorooj is called on that window before a new one replaces it.
    ''' </summary>
    Private myAbyat
    ''' <summary>
    ''' False while the constructor is filling the controls and True from then on. Handlers that
    ''' test it skip saving, opening windows or refreshing while GerftanTanzimat sets values
    ''' programmatically. Not every handler tests it: the sound combos, the checkbox Click handlers
    ''' and several combo handlers save even during loading.
    ''' </summary>
    Private TanzimatRoyCTLHaSetShod As Boolean = False
    ''' <summary>
    ''' CreatePackage tags each part with this package-level relationship type, and
    ''' ExtractPackageParts finds the parts to restore only through it. Parts without it are never
    ''' extracted.
    ''' </summary>
    Private Const PackageRelationshipType As String = "http://schemas.microsoft.com/opc/2006/sample/document"
    ''' <summary>
    ''' Only read during extraction, where it is looked up on a document part. CreatePackage never
    ''' writes relationships of this type.
    ''' </summary>
    Private Const ResourceRelationshipType As String = "http://schemas.microsoft.com/opc/2006/sample/required-resource"

#Region "تنظیمات کلی"
    ''' <summary>
    ''' The four list builders run before GerftanTanzimat because it selects saved values by looking
    ''' up existing items. Setting the flag last keeps the handlers fired by that loading from
    ''' acting as if the user made the change.
    ''' </summary>
    Sub New()
        ' This call is required for the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        GerftanAzanHayMovjood()
        AvardanShahrHa()
        GerftanPostehHayMizKetab()
        GerftanZangHoshdarHayMovjood()


        GerftanTanzimat()
        TanzimatRoyCTLHaSetShod = True

    End Sub
    ''' <summary>
    ''' Rebuilds the city list from ToolVaArzShahrha.xml under FileManKojast. It is called again
    ''' after the ModiryatShahrHa dialog reports a change. A missing or unreadable file makes
    ''' XDocument.Load throw out of this method.
    ''' </summary>
    Private Sub AvardanShahrHa()
        cmbShahrOwghatSahree.SelectedIndex = -1

        cmbShahrOwghatSahree.Items.Clear()

        ' Only Item elements in the ToolVaArzShahrha.xsd namespace are taken, sorted by NamShahr.
        ' An Item lacking NamShahr, Tool or Arz throws when its attribute's Value is read.
        Dim Shahrhayemovjood = XDocument.Load(SubVaFuncEshteraky.FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml").Descendants(XName.Get("Item", "http://tempuri.org/ToolVaArzShahrha.xsd")).OrderBy(Function(x) x.Attribute("NamShahr").Value)

        Dim inItem As New ComboBoxItem
        inItem.Content = "هیچ کدام"
        ' Tag format is "longitude:latitude", split on the colon when a city is saved. This first
        ' entry carries "0:0", so choosing it saves both coordinates as 0.
        inItem.Tag = "0:0"
        cmbShahrOwghatSahree.Items.Add(inItem)

        For Each p In Shahrhayemovjood

            inItem = New ComboBoxItem
            inItem.Content = p.Attribute("NamShahr").Value
            inItem.Tag = p.Attribute("Tool").Value & ":" & p.Attribute("Arz").Value

            cmbShahrOwghatSahree.Items.Add(inItem)
        Next

        ' This entry must stay last. cmbShahrOwghatSahree_SelectionChanged treats the last index,
        ' not the "new" tag, as the request to open ModiryatShahrHa.
        inItem = New ComboBoxItem
        inItem.Content = "مدیریت شهر ها ..."
        inItem.Tag = "new"
        cmbShahrOwghatSahree.Items.Add(inItem)

    End Sub
    ''' <summary>
    ''' Lists the .mp3 files directly inside .\Azan, resolved against the current working directory
    ''' rather than FileManKojast. The displayed name is what My.Settings.Azan stores and what
    ''' btnPlayStop_Click appends to "./Azan/".
    ''' </summary>
    Private Sub GerftanAzanHayMovjood()
        cmbMoazzen.Items.Clear()

        Dim Azanhayemovjood As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(".\Azan\", FileIO.SearchOption.SearchTopLevelOnly, "*.mp3")

        Dim Moazenha As ComboBoxItem

        ' With no files the combo stays empty with nothing selected. chMoazzen_Checked then finds
        ' no item to select.
        If Azanhayemovjood Is Nothing Or Azanhayemovjood.Count < 1 Then cmbMoazzen.SelectedIndex = -1 : Exit Sub


        For Each p In Azanhayemovjood

            Dim MoazenMotghayere = Split(p, "\")

            ' Mid from position 1 for the full length returns the whole last segment, so the
            ' extension is kept. For example, a path ending "\Azan\a.mp3" splits into segments
            ' ending in "a.mp3", and "a.mp3" is shown and saved.
            Dim MoazenGexPaak As String = Mid(MoazenMotghayere(UBound(MoazenMotghayere)), 1, Len(MoazenMotghayere(UBound(MoazenMotghayere))))

            Moazenha = New ComboBoxItem

            Moazenha.Content = MoazenGexPaak

            cmbMoazzen.Items.Add(Moazenha)

            MoazenMotghayere = Nothing
            MoazenGexPaak = Nothing
        Next

        Moazenha = Nothing

    End Sub
    ''' <summary>
    ''' Same scheme as the Azan list, but any file type in .\Payam\Seda is accepted. The names are
    ''' later appended to "./Payam/Seda/" for the preview.
    ''' </summary>
    Private Sub GerftanZangHoshdarHayMovjood()

        cmbZangHoshdar.Items.Clear()

        Dim Zanghoshdarhayemovjood As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(".\Payam\Seda\", FileIO.SearchOption.SearchTopLevelOnly, "*.*")

        Dim sedahaItem As ComboBoxItem

        If Zanghoshdarhayemovjood Is Nothing Or Zanghoshdarhayemovjood.Count < 1 Then cmbZangHoshdar.SelectedIndex = -1 : Exit Sub


        For Each p In Zanghoshdarhayemovjood


            Dim sedaMotghayere = Split(p, "\")

            Dim sedaGexPaak As String = Mid(sedaMotghayere(UBound(sedaMotghayere)), 1, Len(sedaMotghayere(UBound(sedaMotghayere))))

            sedahaItem = New ComboBoxItem

            sedahaItem.Content = sedaGexPaak

            cmbZangHoshdar.Items.Add(sedahaItem)

            sedaMotghayere = Nothing
            sedaGexPaak = Nothing
        Next

        sedahaItem = Nothing

    End Sub
    ''' <summary>
    ''' Lists the subfolders of .\PostehAbyat by their last path segment; that name is saved as
    ''' PostehEntekhaby and passed to the Abyat constructor.
    ''' </summary>
    Private Sub GerftanPostehHayMizKetab()
        cmbEntekhabPoostehMizKetab.Items.Clear()

        Dim Postehayemovjood As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(".\PostehAbyat\")

        If Postehayemovjood Is Nothing Or Postehayemovjood.Count < 1 Then cmbEntekhabPoostehMizKetab.SelectedIndex = -1 : Exit Sub

        Dim Postehha As ComboBoxItem

        For Each p In Postehayemovjood

            Dim Postehmotghayere = Split(p, "\")

            Postehha = New ComboBoxItem
            Postehha.Content = Postehmotghayere(UBound(Postehmotghayere))

            cmbEntekhabPoostehMizKetab.Items.Add(Postehha)

            Postehmotghayere = Nothing
        Next

        ' The extra entry appears only when there are at least two folders. With one folder the
        ' list holds just that folder. cmbEntekhabPoostehMizKetab_SelectionChanged saves this
        ' entry but opens no Abyat window for it.
        If Postehayemovjood.Count > 1 Then
            Postehha = New ComboBoxItem
            Postehha.Content = "تصادفی"
            cmbEntekhabPoostehMizKetab.Items.Add(Postehha)
        End If

        Postehha = Nothing

    End Sub
    ''' <summary>
    ''' Called by the constructor with the flag False and by the reset handler with it True. In the
    ''' second case the handlers that test the flag fire again and save the freshly reset values
    ''' straight back.
    ''' </summary>
    Private Sub GerftanTanzimat()

        chNamyeshMizKetab.IsChecked = My.Settings.NamyehMizKetabHengamRahandazi

#Region "تعیین روزهای تعطیل هفته"
        cmbRoozTatylHafteh.Items.Clear()

        For Each PayaneHafteh In TaghvimShamsi.NamRoozhayHafteh
            cmbRoozTatylHafteh.Items.Add(PayaneHafteh)
        Next
        ' The setting is 1-based and the combo 0-based. A saved 7 selects index 6, the seventh
        ' name in NamRoozhayHafteh, and cmbRoozTatylHafteh_SelectionChanged adds the 1 back.
        cmbRoozTatylHafteh.SelectedIndex = My.Settings.RoozTatylDarHafteh - 1
#End Region
#Region "انتخاب تقویم پیش فرض"
        cmbTaghvimPishfarzKhaneh.Items.Clear()
        cmbTaghvimPishfarzKhaneh.Items.Add("تقویم ماهانه")
        cmbTaghvimPishfarzKhaneh.Items.Add("تقویم روزانه")
        ' Any stored value other than "TaghvimMahaneh" selects the second entry. This matches the
        ' two strings cmbTaghvimPishfarzKhaneh_SelectionChanged writes.
        If My.Settings.TaghvimPishFrazKhaneh = "TaghvimMahaneh" Then
            cmbTaghvimPishfarzKhaneh.SelectedIndex = 0
        Else
            cmbTaghvimPishfarzKhaneh.SelectedIndex = 1
        End If
#End Region
#Region "رنگبندی زمینه ها"
        ' Each colour button keeps its background colour in BorderBrush and its text colour in
        ' Foreground. btnRang_Click reads them back by casting to SolidColorBrush, so both must
        ' stay solid brushes.
        With btnRangYadavari
            .BorderBrush = New SolidColorBrush(My.Settings.RangZaminehYadavari)
            .Foreground = New SolidColorBrush(My.Settings.RangNevshtehYadavari)
        End With

        With btnRangRokhdadHijri
            .BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadGhamary)
            .Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadGhamary)
        End With

        With btnRangRokhdadMiladi
            .BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadMiladi)
            .Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadMiladi)
        End With

        With btnRangRokhdadShamsi
            .BorderBrush = New SolidColorBrush(My.Settings.RangZaminehRokhdadShamsi)
            .Foreground = New SolidColorBrush(My.Settings.RangNevshtehRokhdadShamsi)
        End With
        With btnRangHayTaghvim
            .BorderBrush = New SolidColorBrush(My.Settings.RangZaminehTaghvim)
            .Foreground = New SolidColorBrush(My.Settings.RangNevshtehTaghvim)
        End With

#End Region
#Region "تنظیم چرخش مناسبت قرار گرفته در فهرست ابیات "
        ' These slider assignments raise ValueChanged, and the flag keeps those handlers from
        ' re-saving during construction.
        sliderCharkhshMonasebatHa.Value = My.Settings.SanyehHayCharkhshMonasebatHa
#End Region
#Region "تنظیم مدت زمان خروج شاعر از پنجره ابیات در حین بیت خوانی"
        sliderKhoroojAzAbyat.Value = My.Settings.SaneyehKhoroojAzPanjrehAbyat
#End Region
#Region "تنظیم نحوه لغزش تکرار"
        sliderMoallaghMandadnYadavari.Value = My.Settings.DaghighehMoallagh
#End Region
#Region "تنظیم مدت زمان نمایش یکباره هر بیت در زمان بیت خوانی"
        sliderNamyeshAbyatHar.Value = My.Settings.DaghighehYekbar
#End Region

#Region "تنظیم شمارش معکوس"

        chShomareshMakoos.IsChecked = My.Settings.ShomareshMakoosFaal


        If chShomareshMakoos.IsChecked = True Then

            ' Comparing a Date with Nothing compares it with the type's default value. The picker
            ' is left untouched unless a date was actually saved and the countdown is on.
            If My.Settings.TarikhMiladiPayanShoamreshMakoos <> Nothing Then

                NegahShomareshMakoos.TarikhMaghsad = My.Settings.TarikhMiladiPayanShoamreshMakoos

            End If

        End If

#End Region
#Region "انتخاب پوشه مینی کتاب"
#Region "تعیین آیتم پیش فرض همزمان با بارگذازی"

        ' Matches the saved folder by Content. With no match, the placeholder ComboBoxItem is not
        ' in Items, IndexOf returns -1 and nothing is selected. The selection raises the folder
        ' handler, which saves the same name but opens no window while the flag is False.
        Dim Entekhabi = From x In cmbEntekhabPoostehMizKetab.Items Where x.content = My.Settings.PostehEntekhaby

        Dim EntekhabiForFirstOrDefault As New ComboBoxItem

        If Entekhabi.Count > 0 Then
            EntekhabiForFirstOrDefault = Entekhabi.FirstOrDefault
        End If
        cmbEntekhabPoostehMizKetab.SelectedIndex = cmbEntekhabPoostehMizKetab.Items.IndexOf(EntekhabiForFirstOrDefault)

        Entekhabi = Nothing
        EntekhabiForFirstOrDefault = Nothing

#End Region
#End Region
#Region "انتخاب شهر"
        ' Same lookup for the saved city. A city no longer in the XML leaves the combo without a
        ' selection.
        Dim EntekhabiTanzimat = From x In cmbShahrOwghatSahree.Items Where x.content = My.Settings.ShahrEntekhaby Select x

        Dim EntekhabiForFirstOrDefaultTanzimat As New ComboBoxItem

        If EntekhabiTanzimat.Count > 0 Then
            EntekhabiForFirstOrDefaultTanzimat = EntekhabiTanzimat.FirstOrDefault
        End If
        cmbShahrOwghatSahree.SelectedIndex = cmbShahrOwghatSahree.Items.IndexOf(EntekhabiForFirstOrDefaultTanzimat)

        EntekhabiTanzimat = Nothing
        EntekhabiForFirstOrDefaultTanzimat = Nothing
#End Region
#Region "اوقات شرعی تابستانی"
        chOwaghtTabestany.IsChecked = My.Settings.OwghatTabestany
#End Region
#Region "موذن"

        ' "0" is the stored marker for no Azan sound. Ticking the box here raises
        ' chMoazzen_Checked, which reselects the saved file in cmbMoazzen.
        If My.Settings.Azan = "0" Then
            chMoazzen.IsChecked = False
        Else
            chMoazzen.IsChecked = True
        End If


#End Region
#Region "پنجره ی پیغام همیشه در بالا"
        chPanjrehPayamOnTop.IsChecked = My.Settings.PanjrehPayamOnTop

#End Region
#Region "انتخاب زنگ هشدار"

        ' "0" likewise means no alarm sound, and ticking the box runs chZangHoshdar_Checked to
        ' reselect the saved file.
        If My.Settings.ZangHoshdarPanjrehPayam = "0" Then
            chZangHoshdar.IsChecked = False
        Else
            chZangHoshdar.IsChecked = True
        End If

#End Region
#Region "نمایش روزهای دارای یادآوری در تقویم کوچک"
        chNamyeshYadavariDarTaghvimKoochak.IsChecked = My.Settings.NamayeshRoozHayPayamDarDarMinCal
#End Region
#Region "تنظیم تاریخ هجری قمری"

        Try

            ' The file name is built from the current Shamsi year; a SalJary of 1400 gives
            ' ".\TaghvimTatbighy\TaghvimTatbighy1400.xml". If it loads, the Hijri adjustment combo
            ' is disabled as it stands. Only when loading throws is the five-day list built.
            Dim TaghvimTatbighyXml As XDocument = XDocument.Load(".\TaghvimTatbighy\" & String.Format("{0}{1}", "TaghvimTatbighy", TaghvimShamsi.SalJary.ToString) + ".xml")
            TaghvimTatbighyXml = Nothing
            cmbAdjustTarikhHijriQamary.IsEnabled = False
        Catch TaghvimMojoodNist As Exception

            cmbAdjustTarikhHijriQamary.Items.Clear()

            ' There are five choices, from two days before today to two days after. Combo index =
            ' AdjustHijriDate + 2, so the entries map to adjustments -2 through +2. Each entry is
            ' itself an adjustment, so the saved one is not added to them.
            Dim HijriDate As New HijriCalendar
            HijriDate.HijriAdjustment = 0

            ' Each entry is weekday name, Hijri day, month name and year. Weekday counted from
            ' Saturday returns 1 for Saturday, so subtracting 1 indexes NamRoozhayHafteh from 0.
            ' The 1-based Hijri month likewise becomes a 0-based index into NamMahHayHijri.
            cmbAdjustTarikhHijriQamary.Items.Add(String.Format("{0} {1} {2} {3}", TaghvimShamsi.NamRoozhayHafteh(Weekday(Now.AddDays(-2), FirstDayOfWeek.Saturday) - 1), HijriDate.GetDayOfMonth(Now.AddDays(-2)), DateConvertor.NamMahHayHijri(HijriDate.GetMonth(Now.AddDays(-2)) - 1), HijriDate.GetYear(Now.AddDays(-2))))
            cmbAdjustTarikhHijriQamary.Items.Add(String.Format("{0} {1} {2} {3}", TaghvimShamsi.NamRoozhayHafteh(Weekday(Now.AddDays(-1), FirstDayOfWeek.Saturday) - 1), HijriDate.GetDayOfMonth(Now.AddDays(-1)), DateConvertor.NamMahHayHijri(HijriDate.GetMonth(Now.AddDays(-1)) - 1), HijriDate.GetYear(Now.AddDays(-1))))
            cmbAdjustTarikhHijriQamary.Items.Add(String.Format("{0} {1} {2} {3}", TaghvimShamsi.NamRoozhayHafteh(Weekday(Now, FirstDayOfWeek.Saturday) - 1), HijriDate.GetDayOfMonth(Now), DateConvertor.NamMahHayHijri(HijriDate.GetMonth(Now) - 1), HijriDate.GetYear(Now)))
            cmbAdjustTarikhHijriQamary.Items.Add(String.Format("{0} {1} {2} {3}", TaghvimShamsi.NamRoozhayHafteh(Weekday(Now.AddDays(1), FirstDayOfWeek.Saturday) - 1), HijriDate.GetDayOfMonth(Now.AddDays(1)), DateConvertor.NamMahHayHijri(HijriDate.GetMonth(Now.AddDays(1)) - 1), HijriDate.GetYear(Now.AddDays(1))))
            cmbAdjustTarikhHijriQamary.Items.Add(String.Format("{0} {1} {2} {3}", TaghvimShamsi.NamRoozhayHafteh(Weekday(Now.AddDays(2), FirstDayOfWeek.Saturday) - 1), HijriDate.GetDayOfMonth(Now.AddDays(2)), DateConvertor.NamMahHayHijri(HijriDate.GetMonth(Now.AddDays(2)) - 1), HijriDate.GetYear(Now.AddDays(2))))

            HijriDate = Nothing

            cmbAdjustTarikhHijriQamary.IsEnabled = True
            cmbAdjustTarikhHijriQamary.SelectedIndex = My.Settings.AdjustHijriDate + 2
        End Try

#End Region

    End Sub

    ''' <summary>
    ''' Writes seven XML data files under FileManKojast into a new package at AddressPoshtiban,
    ''' overwriting any file there. Each becomes a text/xml part named after its relative path, with
    ''' a root relationship of PackageRelationshipType. A missing source file makes FileStream
    ''' throw, and that exception leaves the method.
    ''' </summary>
    Private Shared Sub CreatePackage(AddressPoshtiban As String)

        ' The part names mirror the files' locations relative to the data folder. ExtractPart
        ' turns the part name straight back into a path, so restoring writes each file to where it
        ' came from.
        Dim UriPayamResan As Uri = PackUriHelper.CreatePartUri(New Uri("\Abzar\PayamResan\PayamResan.xml", UriKind.Relative))
        Dim UriDaftarTelephone As Uri = PackUriHelper.CreatePartUri(New Uri("\DaftarTelephone\DaftarTelephone.xml", UriKind.Relative))
        Dim UriToolVaArzShahrha As Uri = PackUriHelper.CreatePartUri(New Uri("\OwghatSharee\ToolVaArzShahrha.xml", UriKind.Relative))
        Dim UriSMS As Uri = PackUriHelper.CreatePartUri(New Uri("\SMS\SMS.xml", UriKind.Relative))
        Dim UriYadavariha As Uri = PackUriHelper.CreatePartUri(New Uri("\Yadavariha\Yadavariha.xml", UriKind.Relative))
        Dim UriFehrestEntezar As Uri = PackUriHelper.CreatePartUri(New Uri("\Yadavariha\FehrestEntezar.xml", UriKind.Relative))
        Dim UriGooCal As Uri = PackUriHelper.CreatePartUri(New Uri("\GoogleCalendar\GooCal.xml", UriKind.Relative))

        Using PackagePoshtiban As Package = Package.Open(AddressPoshtiban, FileMode.Create)

            Dim PartPayamResan As PackagePart = PackagePoshtiban.CreatePart(UriPayamResan, "text/xml")
            ' Each source file is opened read-only and copied in 4 KB blocks into its part stream.
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\Abzar\PayamResan\PayamResan.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartPayamResan.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartPayamResan.Uri, TargetMode.Internal, PackageRelationshipType)
            UriPayamResan = Nothing

            Dim PartDaftarTelephone As PackagePart = PackagePoshtiban.CreatePart(UriDaftarTelephone, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\DaftarTelephone\DaftarTelephone.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartDaftarTelephone.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartDaftarTelephone.Uri, TargetMode.Internal, PackageRelationshipType)
            UriDaftarTelephone = Nothing

            Dim PartToolVaArzShahrha As PackagePart = PackagePoshtiban.CreatePart(UriToolVaArzShahrha, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\OwghatSharee\ToolVaArzShahrha.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartToolVaArzShahrha.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartToolVaArzShahrha.Uri, TargetMode.Internal, PackageRelationshipType)
            UriToolVaArzShahrha = Nothing

            Dim PartSMS As PackagePart = PackagePoshtiban.CreatePart(UriSMS, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\SMS\SMS.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartSMS.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartSMS.Uri, TargetMode.Internal, PackageRelationshipType)
            UriSMS = Nothing

            Dim PartYadavariha As PackagePart = PackagePoshtiban.CreatePart(UriYadavariha, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\Yadavariha\Yadavariha.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartYadavariha.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartYadavariha.Uri, TargetMode.Internal, PackageRelationshipType)
            UriYadavariha = Nothing

            Dim PartFehrestEntezar As PackagePart = PackagePoshtiban.CreatePart(UriFehrestEntezar, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\Yadavariha\FehrestEntezar.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartFehrestEntezar.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartFehrestEntezar.Uri, TargetMode.Internal, PackageRelationshipType)
            UriFehrestEntezar = Nothing

            Dim PartGooCal As PackagePart = PackagePoshtiban.CreatePart(UriGooCal, "text/xml")
            Using FileMabda As New FileStream(SubVaFuncEshteraky.FileManKojast & "\GoogleCalendar\GooCal.xml", FileMode.Open, FileAccess.Read)
                CopyStream(FileMabda, PartGooCal.GetStream())
            End Using
            PackagePoshtiban.CreateRelationship(PartGooCal.Uri, TargetMode.Internal, PackageRelationshipType)
            UriFehrestEntezar = Nothing

        End Using

        UriPayamResan = Nothing
        UriDaftarTelephone = Nothing
        UriToolVaArzShahrha = Nothing
        UriSMS = Nothing
        UriYadavariha = Nothing
        UriFehrestEntezar = Nothing
        UriGooCal = Nothing

    End Sub

    ''' <summary>
    ''' Opens the package read-only and extracts every part reachable from a root relationship of
    ''' PackageRelationshipType, resolving each target against the package root "/".
    ''' </summary>
    Private Shared Sub ExtractPackageParts(packagePath As String, targetDirectory As String)

        Dim PooshehMaghsad As New DirectoryInfo(targetDirectory)

        Using PackagePoshtiban As Package = Package.Open(packagePath, FileMode.Open, FileAccess.Read)

            Dim DocumentPart As PackagePart = Nothing
            Dim ResourcePart As PackagePart = Nothing

            Dim UriDocumentTarget As Uri = Nothing
            For Each Relationship As PackageRelationship In PackagePoshtiban.GetRelationshipsByType(PackageRelationshipType)
                UriDocumentTarget = PackUriHelper.ResolvePartUri(New Uri("/", UriKind.Relative), Relationship.TargetUri)
                DocumentPart = PackagePoshtiban.GetPart(UriDocumentTarget)
                ExtractPart(DocumentPart, targetDirectory)
            Next

            Dim UriResourceTarget As Uri = Nothing
            ' After the first loop DocumentPart holds the last document part extracted. Resource
            ' relationships are looked up on that part only, with targets resolved relative to its
            ' URI.
            For Each Relationship As PackageRelationship In DocumentPart.GetRelationshipsByType(ResourceRelationshipType)
                UriResourceTarget = PackUriHelper.ResolvePartUri(DocumentPart.Uri, Relationship.TargetUri)
                ResourcePart = PackagePoshtiban.GetPart(UriResourceTarget)
                ExtractPart(ResourcePart, targetDirectory)
            Next

        End Using

    End Sub

    ''' <summary>
    ''' Turns a part URI into a file path under targetDirectory and copies the part there. For
    ''' example, part "/Yadavariha/Yadavariha.xml" with target "C:\Data\" becomes
    ''' "C:\Data\Yadavariha\Yadavariha.xml".
    ''' </summary>
    Private Shared Sub ExtractPart(packagePart As PackagePart, targetDirectory As String)

        Dim PooshehJary As String = Directory.GetCurrentDirectory()
        Dim MasirMaghsad As String = targetDirectory
        Dim NamPart As String = packagePart.Uri.ToString().TrimStart("/"c)
        Dim UriPart As New Uri(NamPart, UriKind.Relative)
        ' The base must be an absolute URI ending in a separator. With "C:\Data" instead of
        ' "C:\Data\", relative resolution would replace the last segment and write to
        ' "C:\Yadavariha\...". Both callers append "\".
        Dim UriKamelPart As New Uri(New Uri(MasirMaghsad, UriKind.Absolute), UriPart)

        Dim PooshehPayeh As String = Path.GetFullPath(MasirMaghsad)
        ' The trailing separator keeps the prefix test exact, so a base of "C:\Data" cannot also
        ' accept "C:\DataOld\x.xml".
        If Not PooshehPayeh.EndsWith(Path.DirectorySeparatorChar.ToString()) Then PooshehPayeh &= Path.DirectorySeparatorChar
        Dim MasirKamelPart As String = Path.GetFullPath(UriKamelPart.LocalPath)
        ' A part whose name resolves outside the target folder, for example through ".." segments,
        ' is skipped without a message. The comparison ignores case, as Windows paths do.
        If Not MasirKamelPart.StartsWith(PooshehPayeh, StringComparison.OrdinalIgnoreCase) Then Exit Sub

        ' Creates any missing intermediate folders, so restoring into an empty data folder still
        ' works.
        Directory.CreateDirectory(Path.GetDirectoryName(MasirKamelPart))

        ' FileMode.Create overwrites the existing data file with the backup copy.
        Using FileMaghsad As New FileStream(MasirKamelPart, FileMode.Create)
            CopyStream(packagePart.GetStream(), FileMaghsad)
        End Using

    End Sub

    ''' <summary>
    ''' Copies until Read returns 0, writing only the byte count each Read reports, because a read
    ''' may return fewer than 4096 bytes. Neither stream is closed here; closing is left to the
    ''' caller.
    ''' </summary>
    Private Shared Sub CopyStream(source As Stream, target As Stream)

        Dim Buffer(4095) As Byte
        Dim TedadKhandeh As Integer = 0
        TedadKhandeh = source.Read(Buffer, 0, 4096)
        Do While TedadKhandeh > 0
            target.Write(Buffer, 0, TedadKhandeh)
            TedadKhandeh = source.Read(Buffer, 0, 4096)
        Loop

    End Sub

    ''' <summary>
    ''' On confirmation, the settings return to their defaults with TanzimatUpdate forced to False,
    ''' and are saved. The controls are then reloaded, but the city, folder and sound lists built in
    ''' the constructor are not rebuilt.
    ''' </summary>
    Private Sub txtbTanzimatPishFarz_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles txtbTanzimatPishFarz.MouseDown

        If MessageBox.Show("آیا مایلید به تنظیمات پیش فرض برگردید؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.Yes Then

            My.Settings.Reset()
            My.Settings.TanzimatUpdate = False
            My.Settings.Save()
            GerftanTanzimat()
        End If
    End Sub

    ''' <summary>
    ''' Underlines the reset text while the pointer is over it; MouseLeave removes the decoration.
    ''' </summary>
    Private Sub txtbTanzimatPishFarz_MouseEnter(sender As Object, e As MouseEventArgs) Handles txtbTanzimatPishFarz.MouseEnter
        txtbTanzimatPishFarz.TextDecorations = System.Windows.TextDecorations.Underline
    End Sub

    Private Sub txtbTanzimatPishFarz_MouseLeave(sender As Object, e As MouseEventArgs) Handles txtbTanzimatPishFarz.MouseLeave
        txtbTanzimatPishFarz.TextDecorations = Nothing
    End Sub

#End Region
#Region "نمایش میتی کتاب"

    Private Sub chNamyeshMizKetab_Click(sender As Object, e As RoutedEventArgs) Handles chNamyeshMizKetab.Click

        ' IsChecked is a nullable Boolean converted to the Boolean setting. The setting is saved
        ' on every click, including during loading.
        My.Settings.NamyehMizKetabHengamRahandazi = chNamyeshMizKetab.IsChecked
        My.Settings.Save()

    End Sub

#End Region
#Region "چرخش مناسبت ها"

    Private Sub sliderCharkhshMonasebatHa_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderCharkhshMonasebatHa.ValueChanged
        If TanzimatRoyCTLHaSetShod = True Then

            ' The slider's Double value is stored as is, and saved on every move once loading is
            ' done.
            My.Settings.SanyehHayCharkhshMonasebatHa = e.NewValue
            My.Settings.Save()
        End If
    End Sub

#End Region
#Region "خروج از ابیات"

    Private Sub sliderKhoroojAzAbyat_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderKhoroojAzAbyat.ValueChanged
        If TanzimatRoyCTLHaSetShod = True Then

            My.Settings.SaneyehKhoroojAzPanjrehAbyat = e.NewValue
            My.Settings.Save()

        End If
    End Sub

#End Region
#Region "نمایش یکباره هر بیت"

    ''' <summary>
    ''' Besides saving, this shows tbInfoRestart only when the value leaves 0. For example, 0 to 3
    ''' shows it, 3 to 5 does not, and returning to 0 does not hide it again.
    ''' </summary>
    Private Sub sliderNamyeshAbyatHar_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderNamyeshAbyatHar.ValueChanged
        If TanzimatRoyCTLHaSetShod = True Then

            My.Settings.DaghighehYekbar = e.NewValue
            My.Settings.Save()

            If e.OldValue = 0 Then

                If e.NewValue <> 0 Then tbInfoRestart.Visibility = System.Windows.Visibility.Visible

            End If


        End If
    End Sub

#End Region

#Region "انتخاب پوشه مینی کتاب"

    Private Sub cmbEntekhabPoostehMizKetab_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbEntekhabPoostehMizKetab.SelectionChanged

        ' -1 occurs while the list is cleared or nothing matched, and must not overwrite the saved
        ' folder.
        If cmbEntekhabPoostehMizKetab.SelectedIndex < 0 Then Exit Sub

        My.Settings.PostehEntekhaby = cmbEntekhabPoostehMizKetab.SelectedItem.content
        My.Settings.Save()

        ' A real folder chosen after loading closes the current Abyat window through Khorooj,
        ' pumps the message queue, then creates a new Abyat for that folder. Closed is subscribed
        ' so the handler can detach from the window again.
        If My.Settings.PostehEntekhaby <> "تصادفی" Then
            If TanzimatRoyCTLHaSetShod = True Then
                If myAbyat IsNot Nothing Then
                    CType(myAbyat, Abyat).Khorooj()
                End If

                System.Windows.Forms.Application.DoEvents()

                myAbyat = New Abyat(My.Settings.PostehEntekhaby)
                AddHandler CType(myAbyat, Abyat).Closed, AddressOf WindowAbyat_Closed

            End If
        End If


    End Sub

    Private Sub WindowAbyat_Closed(sender As Object, e As EventArgs)
        ' A new delegate to the same method on the same instance compares equal to the one added
        ' in the folder handler, so RemoveHandler does detach it.
        RemoveHandler CType(sender, Window).Closed, New EventHandler(AddressOf WindowAbyat_Closed)

        sender = Nothing

    End Sub

#End Region
#Region "تنظیم شمارش معکوس"

    ''' <summary>
    ''' Keeps the saved Gregorian end date in step with the picker. The Shamsi year, month and day
    ''' are converted only while the countdown box is ticked, otherwise the date is cleared, and the
    ''' enabled flag is saved either way.
    ''' </summary>
    Private Sub NegahShomareshMakoos_TarikhTaghirKard(S As Integer, m As Byte, r As Byte) Handles NegahShomareshMakoos.TarikhTaghirKard


        If chShomareshMakoos.IsChecked = True Then

            My.Settings.TarikhMiladiPayanShoamreshMakoos = DateConvertor.ShamsiToMiladi(S, m, r)

        Else

            My.Settings.TarikhMiladiPayanShoamreshMakoos = Nothing

        End If

        My.Settings.ShomareshMakoosFaal = chShomareshMakoos.IsChecked

        My.Settings.Save()

    End Sub

    Private Sub chShomareshMakoos_Click(sender As Object, e As RoutedEventArgs) Handles chShomareshMakoos.Click


        ' Same rule as the picker handler, but the date comes from the picker's current selection,
        ' so ticking the box at once saves whatever date is showing.
        If chShomareshMakoos.IsChecked = True Then

            My.Settings.TarikhMiladiPayanShoamreshMakoos = DateConvertor.ShamsiToMiladi(NegahShomareshMakoos.SalEntekhaby, NegahShomareshMakoos.MahEntekhaby, NegahShomareshMakoos.RoozEntekhaby)

        Else

            My.Settings.TarikhMiladiPayanShoamreshMakoos = Nothing

        End If

        My.Settings.ShomareshMakoosFaal = chShomareshMakoos.IsChecked

        My.Settings.Save()

    End Sub

#End Region
#Region " رنگ بندی زمینه ها"

    ''' <summary>
    ''' Shared by the colour buttons. The dialog is seeded with the pressed button's two colours,
    ''' and on acceptance the pair of settings chosen by the button's Name is updated. Renaming a
    ''' button stops its colours from being saved, although the button is still repainted.
    ''' </summary>
    Private Sub btnRang_Click(sender As Object, e As RoutedEventArgs)
        Dim TaghirRngWin As New TaghirRang

        Dim btnTaghirDahande As Button = sender
        ' The window holding the page owns this and every dialog on this page. The page sits in
        ' the main window's Frame, so its Parent is not a Window.
        TaghirRngWin.Owner = Window.GetWindow(Me)
        TaghirRngWin.RangZamineh = CType(btnTaghirDahande.BorderBrush, SolidColorBrush).Color

        TaghirRngWin.RangNevshteh = CType(btnTaghirDahande.Foreground, SolidColorBrush).Color
        TaghirRngWin.btnPishNamayesh.BorderBrush = btnTaghirDahande.BorderBrush
        TaghirRngWin.btnPishNamayesh.Foreground = btnTaghirDahande.Foreground

        TaghirRngWin.ShowDialog()

        ' DialogResult is a nullable Boolean, so only an explicit acceptance passes this test;
        ' closing the dialog leaves everything unchanged.
        If TaghirRngWin.DialogResult = True Then

            Select Case btnTaghirDahande.Name

                Case "btnRangYadavari"

                    My.Settings.RangZaminehYadavari = TaghirRngWin.RangZamineh
                    My.Settings.RangNevshtehYadavari = TaghirRngWin.RangNevshteh

                Case "btnRangRokhdadHijri"

                    My.Settings.RangZaminehRokhdadGhamary = TaghirRngWin.RangZamineh
                    My.Settings.RangNevshtehRokhdadGhamary = TaghirRngWin.RangNevshteh


                Case "btnRangRokhdadMiladi"

                    My.Settings.RangZaminehRokhdadMiladi = TaghirRngWin.RangZamineh
                    My.Settings.RangNevshtehRokhdadMiladi = TaghirRngWin.RangNevshteh

                Case "btnRangRokhdadShamsi"

                    My.Settings.RangZaminehRokhdadShamsi = TaghirRngWin.RangZamineh
                    My.Settings.RangNevshtehRokhdadShamsi = TaghirRngWin.RangNevshteh

            End Select

            btnTaghirDahande.BorderBrush = New SolidColorBrush(TaghirRngWin.RangZamineh)
            btnTaghirDahande.Foreground = New SolidColorBrush(TaghirRngWin.RangNevshteh)

            My.Settings.Save()

        End If

        TaghirRngWin = Nothing
        btnTaghirDahande = Nothing

    End Sub


#End Region
#Region "رنگ بندی حوزه های تقویم"
    ''' <summary>
    ''' After acceptance the button is repainted from RangZaminehTaghvim and RangNevshtehTaghvim,
    ''' not from values on the dialog. It shows whatever those settings hold when the dialog
    ''' returns.
    ''' </summary>
    Private Sub btnRangHayTaghvim_Click(sender As Object, e As RoutedEventArgs) Handles btnRangHayTaghvim.Click

        Dim TaghirRangHayTaghvimWin As New TaghirRangHayTaghvim
        TaghirRangHayTaghvimWin.Owner = Window.GetWindow(Me)

        TaghirRangHayTaghvimWin.ShowDialog()
        If TaghirRangHayTaghvimWin.DialogResult = True Then
            btnRangHayTaghvim.BorderBrush = New SolidColorBrush(My.Settings.RangZaminehTaghvim)
            btnRangHayTaghvim.Foreground = New SolidColorBrush(My.Settings.RangNevshtehTaghvim)

        End If

        TaghirRangHayTaghvimWin = Nothing

    End Sub
#End Region
#Region "اوقات شرعی"

    Private Sub chOwaghtTabestany_Click(sender As Object, e As RoutedEventArgs) Handles chOwaghtTabestany.Click
        My.Settings.OwghatTabestany = chOwaghtTabestany.IsChecked
        My.Settings.Save()
    End Sub

    Private Sub cmbShahrOwghatSahree_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbShahrOwghatSahree.SelectionChanged

        ' Choosing the last entry opens ModiryatShahrHa, and the list is rebuilt only when it
        ' returns True. The selection then moves to index 0, which raises this handler again and
        ' saves that first entry.
        If cmbShahrOwghatSahree.SelectedIndex = cmbShahrOwghatSahree.Items.Count - 1 Then
            Dim TagheirShahr As New ModiryatShahrHa
            TagheirShahr.Owner = Window.GetWindow(Me)

            If TagheirShahr.ShowDialog = True Then AvardanShahrHa()

            cmbShahrOwghatSahree.SelectedIndex = 0
        End If


        If TanzimatRoyCTLHaSetShod = True Then

            ' Neither no selection nor the last entry is saved as a city. Any other entry saves
            ' its name and both coordinates.
            If Not (cmbShahrOwghatSahree.SelectedIndex = -1 Or cmbShahrOwghatSahree.SelectedIndex = cmbShahrOwghatSahree.Items.Count - 1) Then
                My.Settings.ShahrEntekhaby = cmbShahrOwghatSahree.SelectedItem.content
                Dim NewCoordinateStr = Split(cmbShahrOwghatSahree.SelectedItem.tag, ":")
                ' Parsed with the invariant culture so the dot is the decimal separator whatever
                ' the user's locale. A tag of "12.5:34.25" saves longitude 12.5 and latitude
                ' 34.25.
                My.Settings.ToolGoghrafyaeiShahrEntekhaby = Double.Parse(NewCoordinateStr(0), NumberStyles.Any, NumberFormatInfo.InvariantInfo)
                My.Settings.ArzGoghrafyaeiShahrEntekhaby = Double.Parse(NewCoordinateStr(1), NumberStyles.Any, NumberFormatInfo.InvariantInfo)
                ' OwghatShareeBaady is reset to its default every time a city is saved.
                My.Settings.OwghatShareeBaady = Nothing
                My.Settings.Save()

            End If

        End If


    End Sub

#End Region
#Region "موذن"
    ''' <summary>
    ''' With no saved sound, the first file, if the folder holds any, is chosen and saved.
    ''' Otherwise the saved name is reselected, and a name no longer in the folder leaves nothing
    ''' selected. This also runs during loading, when GerftanTanzimat ticks the box.
    ''' </summary>
    Private Sub chMoazzen_Checked(sender As Object, e As RoutedEventArgs) Handles chMoazzen.Checked

        If My.Settings.Azan = "0" Then

            ' Selecting index 0 raises cmbMoazzen_SelectionChanged, which also saves the name.
            ' When the list is empty, SelectedItem stays Nothing and Azan keeps its "0".
            cmbMoazzen.SelectedIndex = 0
            If cmbMoazzen.SelectedItem IsNot Nothing Then My.Settings.Azan = cmbMoazzen.SelectedItem.content
            My.Settings.Save()
        Else

            Dim Moazenha = From x In cmbMoazzen.Items Where x.content = My.Settings.Azan Select x

            Dim MoazenPasorat As New ComboBoxItem

            If Moazenha.Count > 0 Then

                MoazenPasorat = Moazenha.FirstOrDefault
            End If

            cmbMoazzen.SelectedIndex = cmbMoazzen.Items.IndexOf(MoazenPasorat)

            Moazenha = Nothing
            MoazenPasorat = Nothing

        End If

    End Sub

    Private Sub chMoazzen_Unchecked(sender As Object, e As RoutedEventArgs) Handles chMoazzen.Unchecked

        ' Writing "0" is what GerftanTanzimat reads as the box being unticked. The combo keeps its
        ' visible selection.
        My.Settings.Azan = "0"
        My.Settings.Save()

        myMedia.Stop()
        btnPlayStop.Content = "پخش"

    End Sub
    Private Sub cmbMoazzen_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles cmbMoazzen.IsEnabledChanged

        If TanzimatRoyCTLHaSetShod Then

            ' Once loading is done, the preview button's enabled state follows the combo's.
            btnPlayStop.IsEnabled = cmbMoazzen.IsEnabled

        End If

    End Sub
    Private Sub cmbMoazzen_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbMoazzen.SelectionChanged

        ' Runs even during loading. With no selection Azan keeps its old value, but Save still
        ' runs and the preview button is disabled.
        If cmbMoazzen.SelectedItem IsNot Nothing Then My.Settings.Azan = cmbMoazzen.SelectedItem.content
        My.Settings.Save()

        If Not cmbMoazzen.SelectedIndex > -1 Then
            btnPlayStop.IsEnabled = False
        Else
            btnPlayStop.IsEnabled = True
        End If

    End Sub

    Private Sub btnPlayStop_Click(sender As Object, e As RoutedEventArgs) Handles btnPlayStop.Click

        ' Preview needs a selected item in an enabled combo. Source is reset from the saved name
        ' on each click, resolved against "./Azan/".
        If Not (cmbMoazzen.SelectedIndex < 0 OrElse Not cmbMoazzen.IsEnabled) Then

            myMedia.Source = New Uri("./Azan/" & My.Settings.Azan, UriKind.RelativeOrAbsolute)
            ' The button's caption doubles as the play state. MediaEnded sets it back to the first
            ' caption, so the next click plays again.
            If btnPlayStop.Content = "پخش" Then
                myMedia.Play()
                btnPlayStop.Content = "توقف"
            Else
                myMedia.Stop()
                btnPlayStop.Content = "پخش"
            End If

        End If

    End Sub

    Private Sub myMedia_MediaEnded(sender As Object, e As RoutedEventArgs) Handles myMedia.MediaEnded

        btnPlayStop.Content = "پخش"


    End Sub

    Private Sub btnBazKardanPoosheyAzan_Click(sender As Object, e As RoutedEventArgs) Handles btnBazKardanPoosheyAzan.Click

        Dim MahalPoosheAzan As New ProcessStartInfo
        MahalPoosheAzan.FileName = "explorer.exe"
        ' The path is relative to the current working directory, as in GerftanAzanHayMovjood.
        MahalPoosheAzan.Arguments = ".\Azan"

        System.Diagnostics.Process.Start(MahalPoosheAzan)

    End Sub
#End Region
#Region "پشتیبانی"

    Private Sub btnLogin_Click(sender As Object, e As RoutedEventArgs) Handles btnLogin.Click

        Dim LoginView As New Login With {.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen}
        ' Each account dialog is modal and owned by the page's window, so it stays above it.
        LoginView.Owner = Window.GetWindow(Me)
        LoginView.ShowDialog()

    End Sub

    Private Sub btnNamyeshEtealaatHesab_Click(sender As Object, e As RoutedEventArgs) Handles btnNamyeshEtealaatHesab.Click

        Dim EtelaatHesabWindow As New EtelaatHesab
        EtelaatHesabWindow.Owner = Window.GetWindow(Me)
        EtelaatHesabWindow.ShowDialog()

    End Sub

    Private Sub btnTaghirRamzOboor_Click(sender As Object, e As RoutedEventArgs) Handles btnTaghirRamzOboor.Click
        Dim TaghierRamzWindow As New TaghirRamzOboor
        TaghierRamzWindow.Owner = Window.GetWindow(Me)
        TaghierRamzWindow.ShowDialog()
    End Sub

    Private Sub btnBaziabiRamzOboor_Click(sender As Object, e As RoutedEventArgs) Handles btnBaziabiRamzOboor.Click
        Dim BazyabiWindow As New BazyabiRamzOboor
        BazyabiWindow.Owner = Window.GetWindow(Me)
        BazyabiWindow.ShowDialog()
    End Sub

    Private Sub btnKhoroojAzHesab_Click(sender As Object, e As RoutedEventArgs) Handles btnKhoroojAzHesab.Click

        ' The question is asked only when a user name is stored. A Yes clears both the saved user
        ' name and password.
        If Not My.Settings.NamKarbariSMS Is "" Then

            If System.Windows.MessageBox.Show("از حساب خود خارج می شوید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.Yes Then

                My.Settings.NamKarbariSMS = ""
                My.Settings.RamzSMS = ""
                My.Settings.Save()

            End If
        End If

    End Sub

    Private Sub btnImportFromGooCal_Click(sender As Object, e As RoutedEventArgs) Handles btnImportFromGooCal.Click

        Dim ImportGooCalWindow As New ImportFromGoogleCalendar
        ImportGooCalWindow.Owner = Window.GetWindow(Me)
        ImportGooCalWindow.ShowDialog()

    End Sub

    ''' <summary>
    ''' Deletes the token the Google sign-in saved (key "user") from the Google APIs FileDataStore
    ''' named "SunCalendar". With False, that store is the folder %APPDATA%\SunCalendar, which also
    ''' holds the app's own data, so only that one entry is deleted, never the folder.
    ''' </summary>
    Private Sub btnKhoroojAzHesabGooCal_Click(sender As Object, e As RoutedEventArgs) Handles btnKhoroojAzHesabGooCal.Click

        Dim Pejvand As New Google.Apis.Util.Store.FileDataStore("SunCalendar", False)
        ' The token store is read synchronously by blocking on Result, so the UI thread waits for
        ' the file read.
        If Pejvand.GetAsync(Of Google.Apis.Auth.OAuth2.Responses.TokenResponse)("user").Result IsNot Nothing Then

            If System.Windows.MessageBox.Show("از حساب خود خارج می شوید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.Yes Then

                ' Wait blocks until that single token entry is removed.
                Pejvand.DeleteAsync(Of Google.Apis.Auth.OAuth2.Responses.TokenResponse)("user").Wait()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks where to save a backup and passes the chosen path to CreatePackage. Cancelling writes
    ''' nothing.
    ''' </summary>
    Private Sub btnDaryaftPoshtiban_Click(sender As Object, e As RoutedEventArgs) Handles btnDaryaftPoshtiban.Click

        Dim SfdPoshtiban As New Microsoft.Win32.SaveFileDialog
        With SfdPoshtiban
            SubVaFuncEshteraky.TaghirZaban(False)
            .CheckPathExists = True
            .DefaultExt = ""
            .DereferenceLinks = True
            .FileName = ""
            .Filter = "Package (*.package)|*.package"

            .Title = "ذخیره فایل پشتیبان"

            .ValidateNames = True
            ' The suggested name is "Poshtiban-" followed by the Shamsi day and month as two
            ' digits each and then the year. Day 5 of month 11 of year 1402 gives
            ' "Poshtiban-05111402".
            .FileName = String.Format("{0}-{1}{2}{3}", "Poshtiban", TaghvimShamsi.Shamsi.GetDayOfMonth(Now).ToString("00"), TaghvimShamsi.Shamsi.GetMonth(Now).ToString("00"), TaghvimShamsi.Shamsi.GetYear(Now))

            If .ShowDialog = True Then

                CreatePackage(.FileName)

            End If
        End With

        SfdPoshtiban = Nothing

    End Sub

    Private Sub btnEmalPoshtiabn_Click(sender As Object, e As RoutedEventArgs) Handles btnEmalPoshtiabn.Click

        Dim OfdPoshtiban As New Microsoft.Win32.OpenFileDialog


        With OfdPoshtiban
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = ""
            .DereferenceLinks = True
            .FileName = ""
            .Filter = "Package (*.package)|*.package"

            .Title = "ورود فایل پشتیبان"

            .ValidateNames = True

            If .ShowDialog = True Then


                ' ExtractPart needs an absolute base with a trailing separator. A FileManKojast of
                ' "." is therefore replaced by the absolute current directory, and "\" is appended
                ' in both branches.
                If SubVaFuncEshteraky.FileManKojast = "." Then
                    ExtractPackageParts(.FileName, Directory.GetCurrentDirectory & "\")
                Else
                    ExtractPackageParts(.FileName, SubVaFuncEshteraky.FileManKojast & "\")
                End If

                ' Restart starts a new instance and End then stops this process at once. The
                ' running instance never uses the overwritten files, and the lines after this
                ' branch are not reached on a restore.
                System.Windows.Forms.Application.Restart()

                End

            End If
        End With

        OfdPoshtiban = Nothing

    End Sub

    Private Sub sliderMoallaghMandadnYadavari_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles sliderMoallaghMandadnYadavari.ValueChanged
        If TanzimatRoyCTLHaSetShod = True Then

            ' Saved only after loading, like the other sliders.
            My.Settings.DaghighehMoallagh = e.NewValue
            My.Settings.Save()

        End If
    End Sub


    Private Sub chPanjrehPayamOnTop_Click(sender As Object, e As RoutedEventArgs) Handles chPanjrehPayamOnTop.Click

        My.Settings.PanjrehPayamOnTop = chPanjrehPayamOnTop.IsChecked
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Mirrors chMoazzen_Checked for the alarm sound. "0" selects and saves the first file,
    ''' otherwise the saved name is reselected, and a name missing from the folder leaves nothing
    ''' selected.
    ''' </summary>
    Private Sub chZangHoshdar_Checked(sender As Object, e As RoutedEventArgs) Handles chZangHoshdar.Checked

        If My.Settings.ZangHoshdarPanjrehPayam = "0" Then

            cmbZangHoshdar.SelectedIndex = 0
            If cmbZangHoshdar.SelectedItem IsNot Nothing Then My.Settings.ZangHoshdarPanjrehPayam = cmbZangHoshdar.SelectedItem.content
            My.Settings.Save()
        Else

            Dim ZangHaitemNahayee = From x In cmbZangHoshdar.Items Where x.content = My.Settings.ZangHoshdarPanjrehPayam Select x

            Dim ZangPasorat As New ComboBoxItem

            If ZangHaitemNahayee.Count > 0 Then

                ZangPasorat = ZangHaitemNahayee.FirstOrDefault
            End If

            cmbZangHoshdar.SelectedIndex = cmbZangHoshdar.Items.IndexOf(ZangPasorat)

            ZangHaitemNahayee = Nothing
            ZangPasorat = Nothing

        End If

    End Sub

    Private Sub chZangHoshdar_Unchecked(sender As Object, e As RoutedEventArgs) Handles chZangHoshdar.Unchecked

        ' "0" is the marker GerftanTanzimat reads as the alarm box being unticked. Any running
        ' preview is stopped as well.
        My.Settings.ZangHoshdarPanjrehPayam = "0"
        My.Settings.Save()

        myMediaHoshdar.Stop()
        btnPlayStopHoshdar.Content = "پخش"

    End Sub

    Private Sub cmbZangHoshdar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles cmbZangHoshdar.IsEnabledChanged
        If TanzimatRoyCTLHaSetShod Then

            ' The alarm preview button follows the combo's enabled state once loading is done.
            btnPlayStopHoshdar.IsEnabled = cmbZangHoshdar.IsEnabled

        End If

    End Sub

    Private Sub cmbZangHoshdar_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbZangHoshdar.SelectionChanged

        ' As with the Azan combo, this saves even during loading, and an empty selection only
        ' disables the preview.
        If cmbZangHoshdar.SelectedItem IsNot Nothing Then My.Settings.ZangHoshdarPanjrehPayam = cmbZangHoshdar.SelectedItem.content
        My.Settings.Save()

        If Not cmbZangHoshdar.SelectedIndex > -1 Then
            btnPlayStopHoshdar.IsEnabled = False
        Else
            btnPlayStopHoshdar.IsEnabled = True
        End If

    End Sub

    Private Sub btnPlayStopHoshdar_Click(sender As Object, e As RoutedEventArgs) Handles btnPlayStopHoshdar.Click

        If Not (cmbZangHoshdar.SelectedIndex < 0 OrElse Not cmbZangHoshdar.IsEnabled) Then

            ' The saved file name is resolved under "./Payam/Seda/", the folder
            ' GerftanZangHoshdarHayMovjood lists.
            myMediaHoshdar.Source = New Uri("./Payam/Seda/" & My.Settings.ZangHoshdarPanjrehPayam, UriKind.RelativeOrAbsolute)
            If btnPlayStopHoshdar.Content = "پخش" Then
                myMediaHoshdar.Play()
                btnPlayStopHoshdar.Content = "توقف"
            Else
                myMediaHoshdar.Stop()
                btnPlayStopHoshdar.Content = "پخش"
            End If


        End If

    End Sub

    Private Sub myMediaHoshdar_MediaEnded(sender As Object, e As RoutedEventArgs) Handles myMediaHoshdar.MediaEnded
        ' Resets the caption so the next click plays the alarm sound from the start.
        btnPlayStopHoshdar.Content = "پخش"

    End Sub

    Private Sub cmbAdjustTarikhHijriQamary_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbAdjustTarikhHijriQamary.SelectionChanged
        If cmbAdjustTarikhHijriQamary.SelectedIndex < 0 Then Exit Sub

        ' Turns the combo index back into the adjustment: index 0 saves -2 and index 4 saves +2.
        ' The list is filled only when no TaghvimTatbighy file exists for the year.
        My.Settings.AdjustHijriDate = cmbAdjustTarikhHijriQamary.SelectedIndex - 2
        My.Settings.Save()

    End Sub

    Private Sub cmbTaghvimPishfarzKhaneh_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbTaghvimPishfarzKhaneh.SelectionChanged

        ' -1 occurs while the list is being cleared and is ignored.
        If cmbTaghvimPishfarzKhaneh.SelectedIndex < 0 Then Exit Sub

        If cmbTaghvimPishfarzKhaneh.SelectedIndex = 0 Then
            My.Settings.TaghvimPishFrazKhaneh = "TaghvimMahaneh"
        Else
            My.Settings.TaghvimPishFrazKhaneh = "TaghvimRoozaneh"
        End If

        My.Settings.Save()

    End Sub

    Private Sub cmbRoozTatylHafteh_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbRoozTatylHafteh.SelectionChanged
        If cmbRoozTatylHafteh.SelectedIndex < 0 Then Exit Sub

        ' Index 0 saves 1, keeping the 1-based value GerftanTanzimat expects.
        My.Settings.RoozTatylDarHafteh = cmbRoozTatylHafteh.SelectedIndex + 1
        My.Settings.Save()

    End Sub

    Private Sub btnRokhdadhayEntekhaby_Click(sender As Object, e As RoutedEventArgs) Handles btnRokhdadhayEntekhaby.Click

        Dim EntekhabRokhdadHaItem As New EntekhabRokhdadHa
        EntekhabRokhdadHaItem.Owner = Window.GetWindow(Me)
        EntekhabRokhdadHaItem.ShowDialog()

    End Sub

    Private Sub btnTatyliha_Click(sender As Object, e As RoutedEventArgs) Handles btnTatyliha.Click

        Dim TatyliHaItem As New TatyliHa
        TatyliHaItem.Owner = Window.GetWindow(Me)
        TatyliHaItem.ShowDialog()

    End Sub

    Private Sub chNamyeshYadavariDarTaghvimKoochak_Click(sender As Object, e As RoutedEventArgs) Handles chNamyeshYadavariDarTaghvimKoochak.Click

        My.Settings.NamayeshRoozHayPayamDarDarMinCal = chNamyeshYadavariDarTaghvimKoochak.IsChecked
        My.Settings.Save()

        ' After loading, and only while PinMinCal is set, the first open window whose text
        ' contains "wMinCal" is cast to wMinCal and refreshed, so the change appears without
        ' reopening it. Later matches are not refreshed.
        If TanzimatRoyCTLHaSetShod = True Then

            If My.Settings.PinMinCal Then

                Dim TaghvimKochakWin As New wMinCal

                For Each WindowItem As Window In Application.Current.Windows
                    If WindowItem.ToString.Contains("wMinCal") Then
                        TaghvimKochakWin = WindowItem

                        TaghvimKochakWin.RefreshMinCal()

                        Exit For
                    End If

                Next

            End If

        End If

    End Sub

#End Region

End Class
