' Drives a WPF form that creates, edits and deletes reminders kept in XML files under the folder
' FileManKojast. VirayeshYadavari loads one Item from Yadavariha.xml into the controls, and
' IjadYadavariJadid, IjadYadavriAzMinCal and the reset routine fill in defaults instead.
' IDYadavari records which of these cases is current. On save, Button1_Click builds start and end
' dates from the controls and, when editing, deletes the old item's stored entries. It then calls
' ZakhirehPayam, which writes the item, SMS rows to SMS.xml, calendar rows to GooCal.xml and the
' next due time to FehrestEntezar.xml, linking them by group GUIDs. Sync flags in My.Settings then
' trigger the HamahangSaziSMS dialog.
Imports System.Xml.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports <xmlns="http://tempuri.org/Yadavariha.xsd">
Imports <xmlns:sms="http://tempuri.org/SMS.xsd">

Partial Public Class SabtBarnamehKari

	''' <summary>
	''' Raised only by btnModireyatYadavariHa_Click; the hosting code decides what happens.
	''' </summary>
	Public Event BoroBeModireyatYadavri()

	''' <summary>
	''' Guid.Empty means the form holds a new item. Any other value is the ID loaded by
	''' VirayeshYadavari, and Button1_Click deletes that item's stored entries before saving the
	''' replacement.
	''' </summary>
	Private IDYadavari As Guid = Guid.Empty ' وقتی یک متغیر کلاس دارای مقدار اولیه نباشد, در جاهایی که در متدی قرار گیرد و تغییری در آن متغیر در آن متد داده نشود و تست اینکه آیا توسط این نمونه از کلاس فراخوانی شده یک رویداد ایجاد نشده است دیگر خطا صادر نمی شود.

#Region "روال های عمومی"
	''' <summary>
	''' Fills every control from the Item whose ID text equals ID. If no Item matches, it returns
	''' without touching the form or IDYadavari.
	''' </summary>
	Public Sub VirayeshYadavari(ByVal ID As Guid)
		Dim XdocYadavariha = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")

		' Guid.ToString gives the same hyphenated form that ZakhirehPayam writes, so string
		' equality finds the item.
		Dim ItemYadavari = From elm In XdocYadavariha...<Item> Where elm...<ID>.Value = ID.ToString

		If ItemYadavari.Count < 1 Then
			XdocYadavariha = Nothing
			ItemYadavari = Nothing
			Exit Sub
		End If

		IDYadavari = ID
		' The child-axis Value takes the first matching element, or Nothing when it is absent.
		txtKoja.Text = ItemYadavari.FirstOrDefault.<Koja>.Value
		txtMatn.Text = ItemYadavari.FirstOrDefault.<Matn>.Value
		txtOnvan.Text = ItemYadavari.FirstOrDefault.<Onvan>.Value
		chTamamRooz.IsChecked = ItemYadavari.FirstOrDefault.<TamamRooz>.Value

		Dim mDate As Date = ItemYadavari.FirstOrDefault.<TarikhShoro>.Value
		NegahShoro.TarikhMaghsad = mDate
		' The minute list holds only multiples of five, so a minute such as 07 gives IndexOf -1
		' and leaves no selection. "hh" is 12-hour text, so 13:00 gives "01" and 00:30 gives "12",
		' both in the 01..12 list.
		cmbDaghigheShoro.SelectedIndex = cmbDaghigheShoro.Items.IndexOf(Format(mDate, "mm"))
		cmbSaatShoro.SelectedIndex = cmbSaatShoro.Items.IndexOf(Format(mDate, "hh"))
		' Index 0 is AM for hours 0 to 11, and index 1 is PM for hours 12 to 23.
		If mDate.Hour < 12 Then
			cmbAMPMShoro.SelectedIndex = 0
		Else
			cmbAMPMShoro.SelectedIndex = 1
		End If

		mDate = ItemYadavari.FirstOrDefault.<TarikhPayan>.Value
		' This reverses Button1_Click, which stores a non-repeating end of 12:00 AM on day D as
		' 23:59 on day D-1. Adding one minute turns that back into 00:00 on day D, so the pickers
		' show what the user entered.
		If ItemYadavari.FirstOrDefault.<Tekrar>.Value = 0 And Hour(mDate) = 23 And Minute(mDate) = 59 Then mDate = mDate.AddMinutes(1)
		NegahPayan.TarikhMaghsad = mDate.Date
		cmbDaghighePayan.SelectedIndex = cmbDaghighePayan.Items.IndexOf(Format(mDate, "mm"))
		cmbSaatPayan.SelectedIndex = cmbSaatPayan.Items.IndexOf(Format(mDate, "hh"))
		If mDate.Hour < 12 Then
			cmbAMPMPayan.SelectedIndex = 0
		Else
			cmbAMPMPayan.SelectedIndex = 1
		End If
		mDate = Nothing

		' Tekrar, ZamanYadavari and Vazeyat were saved as the combos' selected indexes, so they
		' map straight back.
		cmbTekrar.SelectedIndex = ItemYadavari.FirstOrDefault.<Tekrar>.Value
		cmbYadavari.SelectedIndex = ItemYadavari.FirstOrDefault.<ZamanYadavari>.Value
		cmbVazeyat.SelectedIndex = ItemYadavari.FirstOrDefault.<Vazeyat>.Value

		If ItemYadavari.FirstOrDefault.<SMS>.Value = vbNullString Then
			chSMS.IsChecked = False
			chSMS.Tag = Nothing
		Else
			chSMS.IsChecked = True
			' The Tag keeps the SMS group GUID so a later save or delete can remove that group's
			' rows.
			chSMS.Tag = ItemYadavari.FirstOrDefault.<SMS>.Value

			ShomarehMobilHa.ShomarehHayMobile.Clear()
			ShomarehMobilHa.ShomarehHayMobile = GerftanMobileHa(chSMS.Tag)
			ShomarehMobilHa.AmadehSaziBarayEdit()
		End If

		If ItemYadavari.FirstOrDefault.<GoogleCalendar>.Value = vbNullString Then
			chGooCal.IsChecked = False
			chGooCal.Tag = Nothing
		Else
			chGooCal.IsChecked = True
			chGooCal.Tag = ItemYadavari.FirstOrDefault.<GoogleCalendar>.Value
		End If

		btnHazf.IsEnabled = True

		ItemYadavari = Nothing
		XdocYadavariha = Nothing
	End Sub
	''' <summary>
	''' Starts a blank reminder at mDate's hour with minute 00, ending one hour later. For example,
	''' 23:30 gives a start of 11 PM and an end of 00:30 the next day, shown as hour 12 with AM and
	''' minute 00.
	''' </summary>
	Public Sub IjadYadavariJadid(ByVal mDate As Date)
		IDYadavari = Guid.Empty

		NegahShoro.TarikhMaghsad = mDate
		cmbDaghigheShoro.SelectedIndex = 0
		cmbSaatShoro.SelectedIndex = cmbSaatShoro.Items.IndexOf(Format(mDate, "hh"))
		If mDate.Hour < 12 Then
			cmbAMPMShoro.SelectedIndex = 0
		Else
			cmbAMPMShoro.SelectedIndex = 1
		End If
		mDate = mDate.AddHours(1)
		NegahPayan.TarikhMaghsad = mDate
		cmbDaghighePayan.SelectedIndex = 0
		cmbSaatPayan.SelectedIndex = cmbSaatPayan.Items.IndexOf(Format(mDate, "hh"))
		If mDate.Hour < 12 Then
			cmbAMPMPayan.SelectedIndex = 0
		Else
			cmbAMPMPayan.SelectedIndex = 1
		End If
		mDate = Nothing

		chSMS.Tag = Nothing
		btnHazf.IsEnabled = False
	End Sub
	''' <summary>
	''' Rebuilds cmb with one entry per day of Persian year s and month m, each formatted as the
	''' weekday name from GerftanNamRoozHafteh plus a two-digit day.
	''' </summary>
	Private Sub PorKardanRoozMah(ByVal s As Integer, ByVal m As Integer, ByRef cmb As ComboBox)
		Dim NumRooz As Integer = Shamsi.GetDaysInMonth(s, m)
		cmb.Items.Clear()
		For r As Integer = 1 To NumRooz
			cmb.Items.Add(GerftanNamRoozHafteh(s, m, r) & " , " & Format(r, "00"))
		Next
	End Sub
	''' <summary>
	''' Writes one Item to Yadavariha.xml, with child elements in a fixed order: ZamanYadavari is
	''' appended after the optional SMS and GoogleCalendar elements. MohasebehTarikhYadavari
	''' supplies the dates for SMS, calendar and the pending list. Afterwards the form is reset and
	''' a confirmation popup is shown.
	''' </summary>
	Private Sub ZakhirehPayam(ByVal Onvan As String, ByVal Matn As String, ByVal Makan As String, ByVal TamamRooz As Boolean, ByVal TarikhShoro As Date, ByVal TarikhPayan As Date, ByVal Tekrar As Byte, ByVal Vazeyat As Byte, ByVal ZamanYadavari As Byte, ByVal MobileNumber As Specialized.StringCollection, ByVal GooCal As Boolean)
		Dim Yadavari As New MohasebehTarikhYadavari(TarikhShoro, TarikhPayan, ZamanYadavari, Tekrar)

		Dim ZakhireKon As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")
		' New elements take the namespace of the existing root so they sit beside the items
		' already in the file.
		Dim mNamespace As XNamespace = ZakhireKon.Root.Name.NamespaceName
		Dim NewIDYadavari As Guid = Guid.NewGuid
		Dim NewItem As XElement = New XElement(mNamespace + "Item", _
				New XElement(mNamespace + "ID", NewIDYadavari), _
				New XElement(mNamespace + "Onvan", Onvan), _
				New XElement(mNamespace + "Matn", Matn), _
				New XElement(mNamespace + "Koja", Makan), _
				New XElement(mNamespace + "TamamRooz", TamamRooz), _
				New XElement(mNamespace + "TarikhShoro", TarikhShoro), _
				New XElement(mNamespace + "TarikhPayan", TarikhPayan), _
				New XElement(mNamespace + "Tekrar", Tekrar), _
				New XElement(mNamespace + "Vazeyat", Vazeyat))

		' An empty MobileNumber, as Button1_Click passes when SMS is off or the day is all-day,
		' writes no SMS rows and no SMS element.
		If MobileNumber.Count > 0 Then
			Dim IDDasteh As Guid = Guid.NewGuid
			Dim TarikhSMS() As Date = Yadavari.MohasebehTarikhHayYadavari
			' The SMS element and the sync flag are set only when at least one date exists, so an
			' item never points to a group that has no rows.
			If TarikhSMS.Length > 0 Then
				ZakhirehDarSMS(IDDasteh, Matn, MobileNumber, TarikhSMS, Tekrar)
				My.Settings.NiazBeHamgamSazi = True
				My.Settings.Save()
				NewItem.Add(New XElement(mNamespace + "SMS", IDDasteh.ToString))
			End If
			IDDasteh = Nothing
			TarikhSMS = Nothing
		End If

		If GooCal Then
			Dim IDDasteh As Guid = Guid.NewGuid
			Dim TarikhGooCal() As Date = Yadavari.MohasebehTarikhHayYadavariKamel
			' This is the duration in minutes of each occurrence. Without repetition it runs from
			' the start to the end, so 22:00 to 01:00 the next day gives 180. With repetition the
			' end date only means "repeat until", so only the hour and minute are used, placed on
			' today's date. For example, 09:00 to 10:30 gives 90, and each calendar entry then ends
			' 90 minutes after its own start. Math.Abs keeps the value positive.
			Dim BazehZamany As Long = If(Tekrar = 0, DateDiff(DateInterval.Minute, TarikhShoro, TarikhPayan), Math.Abs(DateDiff(DateInterval.Minute, New Date(Now.Year, Now.Month, Now.Day, TarikhShoro.Hour, TarikhShoro.Minute, 0), New Date(Now.Year, Now.Month, Now.Day, TarikhPayan.Hour, TarikhPayan.Minute, 0), FirstDayOfWeek.Saturday)))
			ZakhirehDarGooCal(IDDasteh, Onvan, Matn, Makan, TarikhGooCal, BazehZamany, TamamRooz, ZamanYadavari)
			My.Settings.NiazBeHamgamSaziGoogleCalendar = True
			My.Settings.Save()
			NewItem.Add(New XElement(mNamespace + "GoogleCalendar", IDDasteh.ToString))
			IDDasteh = Nothing
			BazehZamany = Nothing
			TarikhGooCal = Nothing
		End If

		NewItem.Add(New XElement(mNamespace + "ZamanYadavari", ZamanYadavari))

		Dim mRoot As XElement = ZakhireKon.Root
		mRoot.Add(NewItem)
		ZakhireKon.Save(FileManKojast & "\Yadavariha\Yadavariha.xml")
		mNamespace = Nothing
		mRoot = Nothing
		ZakhireKon = Nothing

		Dim ZamanYadavariJadid As Date = Yadavari.MohasebehNazdiktarinTarikhYadavari
		' A Date equal to Nothing is the default value, so only a real computed time is added to
		' the pending list.
		If ZamanYadavariJadid <> Nothing Then ZakhirehDarFehrestEntezar(NewIDYadavari.ToString, ZamanYadavariJadid)
		Yadavari = Nothing
		ZamanYadavariJadid = Nothing

		BargardandanMaghadirAvalyehCtlHa()

		With popupAnjamShod
			.PlacementTarget = txtMatn
			.Placement = Primitives.PlacementMode.Center
			.IsOpen = True
			.StaysOpen = False
			.Focus()
		End With

		' Either flag may also be left over from an earlier save, so the sync dialog can open even
		' when this item added nothing to sync.
		If My.Settings.NiazBeHamgamSazi Or My.Settings.NiazBeHamgamSaziGoogleCalendar Then
			Dim mHamahangSaziSMS As New HamahangSaziSMS
			mHamahangSaziSMS.Owner = Parent
			mHamahangSaziSMS.ShowDialog()
		End If
	End Sub
	Private Sub ZakhirehDarFehrestEntezar(ByVal IDYadavari As String, ByVal ZamanYadavari As Date)
		Dim XDocFehrestEntezar As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
		Dim mNamespace As XNamespace = XDocFehrestEntezar.Root.Name.NamespaceName

		' The pending entry links back to the item by its ID text and stores the due time as an
		' attribute.
		Dim XElmItemEntezar As XElement = New XElement(mNamespace + "ItemEntezar", New XAttribute("IDYadavari", IDYadavari), New XAttribute("ZamanYadavari", ZamanYadavari))
		Dim mRoot As XElement = XDocFehrestEntezar.Root
		mRoot.Add(XElmItemEntezar)

		XDocFehrestEntezar.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")

		mNamespace = Nothing
		mRoot = Nothing
		XDocFehrestEntezar = Nothing
	End Sub
	''' <summary>
	''' Adds one row per non-default date, all sharing IDGorooh so they can be removed as a group.
	''' Each row ends BazehZamany minutes after its own start, and dates use the sortable "s"
	''' format. Every new row gets Vazeyat 127.
	''' </summary>
	Private Sub ZakhirehDarGooCal(ByVal IDGorooh As Guid, ByVal Onvan As String, ByVal Matn As String, ByVal Koja As String, ByVal TarikhYadavari() As Date, ByVal BazehZamany As Long, ByVal TamamRooz As Boolean, ByVal ZamanYadavari As Byte)
		Dim ZamanYadavariBeDaghighe As Integer = 0
		' Maps the reminder combo index to minutes before the event. An index above 7 keeps 0.
		Select Case ZamanYadavari
			Case 0 : ZamanYadavariBeDaghighe = 0 'مشخص نیست
			Case 1 : ZamanYadavariBeDaghighe = 5 ' 5 دقیقه قبل
			Case 2 : ZamanYadavariBeDaghighe = 15 ' 15 دقیقه قبل
			Case 3 : ZamanYadavariBeDaghighe = 30 ' 30 دقیقه قبل
			Case 4 : ZamanYadavariBeDaghighe = 60 ' یک ساعت قبل
			Case 5 : ZamanYadavariBeDaghighe = 1080 ' 18 ساعت قبل معادل یک انتخاب چالش برانگیز
			Case 6 : ZamanYadavariBeDaghighe = 1440 ' یک روز
			Case 7 : ZamanYadavariBeDaghighe = 10080 ' هفت روز یا یک هفته
		End Select

		Dim ZakhireKon As XDocument = XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
		Dim mRoot As XElement = ZakhireKon.Root
		Dim mNamespace As XNamespace = ZakhireKon.Root.Name.NamespaceName

		Dim TarikhEntezarYadavari() As Date = TarikhYadavari
		For Each TarikhEntezar As Date In TarikhEntezarYadavari
			If TarikhEntezar <> Nothing Then
				Dim mItemGooCal As New XElement(mNamespace + "Item")
				mItemGooCal.Add(New XAttribute("IDGooCal", Guid.NewGuid.ToString))
				mItemGooCal.Add(New XAttribute("Onvan", Onvan))
				mItemGooCal.Add(New XAttribute("Matn", Matn))
				mItemGooCal.Add(New XAttribute("Koja", Koja))
				mItemGooCal.Add(New XAttribute("DaghighehZoodtar", ZamanYadavariBeDaghighe))
				mItemGooCal.Add(New XAttribute("IDDasteh", IDGorooh.ToString))
				mItemGooCal.Add(New XAttribute("TarikhYadavari", TarikhEntezar.ToString("s")))
				mItemGooCal.Add(New XAttribute("TamamRooz", TamamRooz))
				Dim TarikhPayanEntezar As Date = TarikhEntezar.AddMinutes(BazehZamany)
				mItemGooCal.Add(New XAttribute("TarikhYadavariPayan", TarikhPayanEntezar.ToString("s")))
				mItemGooCal.Add(New XAttribute("Vazeyat", 127))
				mRoot.Add(mItemGooCal)
				TarikhPayanEntezar = Nothing
			End If
		Next
		ZakhireKon.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
		mNamespace = Nothing
		mRoot = Nothing
		ZakhireKon = Nothing
		ZamanYadavariBeDaghighe = Nothing
	End Sub
	''' <summary>
	''' Writes one row for each pair of mobile number and non-default date. For example, 2 numbers
	''' and 3 dates give 6 rows, all with ErsalGoroohy True because Count is above 1. Every row
	''' shares IDGorooh.
	''' </summary>
	Private Sub ZakhirehDarSMS(ByVal IDGorooh As Guid, ByVal Matn As String, ByVal Mobile As Specialized.StringCollection, ByVal TarikhSMS() As Date, ByVal NoveTekrar As Byte)
		Dim ZakhireKon As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
		Dim mRoot As XElement = ZakhireKon.Root
		Dim mNamespace As XNamespace = ZakhireKon.Root.Name.NamespaceName

		Dim EnumMobile As Specialized.StringEnumerator = Mobile.GetEnumerator
		Do While EnumMobile.MoveNext
			Dim TarikhEntezarSMS() As Date = TarikhSMS
			For Each TarikhEntezar As Date In TarikhEntezarSMS
				If TarikhEntezar <> Nothing Then
					Dim mItemSMS As New XElement(mNamespace + "Item")
					mItemSMS.Add(New XAttribute("IDSMS", Guid.NewGuid.ToString))
					mItemSMS.Add(New XAttribute("Matn", Matn))
					mItemSMS.Add(New XAttribute("Mobile", EnumMobile.Current))
					mItemSMS.Add(New XAttribute("NoveTekrar", NoveTekrar))
					If Mobile.Count > 1 Then
						mItemSMS.Add(New XAttribute("ErsalGoroohy", True))
					Else
						mItemSMS.Add(New XAttribute("ErsalGoroohy", False))
					End If
					mItemSMS.Add(New XAttribute("IDDasteh", IDGorooh.ToString))
					mItemSMS.Add(New XAttribute("TarikhSMS", TarikhEntezar.ToString("s")))
					mItemSMS.Add(New XAttribute("Vazeyat", 127))
					mRoot.Add(mItemSMS)
				End If
			Next
		Loop
		ZakhireKon.Save(FileManKojast & "\SMS\SMS.xml")
		mNamespace = Nothing
		mRoot = Nothing
		ZakhireKon = Nothing
	End Sub
	''' <summary>
	''' Restores the new-reminder defaults after a save or delete. Hour index 8 is "09" and index 9
	''' is "10" in the 01..12 list, so the times become 09:00 AM to 10:00 AM. IDYadavari is not
	''' changed here.
	''' </summary>
	Private Sub BargardandanMaghadirAvalyehCtlHa()
		cmbSaatShoro.IsEnabled = True
		cmbDaghigheShoro.IsEnabled = True
		cmbAMPMShoro.IsEnabled = True
		cmbSaatPayan.IsEnabled = True
		cmbDaghighePayan.IsEnabled = True
		cmbAMPMPayan.IsEnabled = True
		chSMS.Tag = Nothing
		txtKoja.Text = vbNullString
		txtMatn.Text = "افزودن متن"
		txtOnvan.Text = "افزودن عنوان"
		chTamamRooz.IsChecked = False

		NegahShoro.TarikhMaghsad = Now
		cmbDaghigheShoro.SelectedIndex = 0
		cmbSaatShoro.SelectedIndex = 8
		cmbAMPMShoro.SelectedIndex = 0
		NegahPayan.TarikhMaghsad = Now.AddHours(1)
		cmbDaghighePayan.SelectedIndex = 0
		cmbSaatPayan.SelectedIndex = 9
		cmbAMPMPayan.SelectedIndex = 0

		cmbTekrar.SelectedIndex = 0
		cmbYadavari.SelectedIndex = 2
		cmbVazeyat.SelectedIndex = 0


		' The mobile panel is cleared only while chSMS is still checked, so this must run before
		' the uncheck below.
		If chSMS.IsChecked Then
			ShomarehMobilHa.ShomarehHayMobile.Clear()
			ShomarehMobilHa.PakKardanShomarehHaAzPanel()
		End If
		chSMS.IsChecked = False
		chGooCal.IsChecked = False

		btnHazf.IsEnabled = False
	End Sub
	''' <summary>
	''' Resets the form like BargardandanMaghadirAvalyehCtlHa but puts both date pickers on Persian
	''' date s/m/r. It also marks the form as a new item.
	''' </summary>
	Public Sub IjadYadavriAzMinCal(ByVal s As Integer, ByVal m As Byte, ByVal r As Byte)
#Region "برگرداندن این ctl ها به مقادیر اولیه و نشان دادن تاریخ این روز و ساعت اکنون"
		IDYadavari = Guid.Empty

		cmbSaatShoro.IsEnabled = True
		cmbDaghigheShoro.IsEnabled = True
		cmbAMPMShoro.IsEnabled = True
		cmbSaatPayan.IsEnabled = True
		cmbDaghighePayan.IsEnabled = True
		cmbAMPMPayan.IsEnabled = True
		chSMS.Tag = Nothing
		txtKoja.Text = vbNullString
		txtMatn.Text = "افزودن متن"
		txtOnvan.Text = "افزودن عنوان"
		chTamamRooz.IsChecked = False

		NegahShoro.BoroeBeTarikh(s, m, r)
		cmbDaghigheShoro.SelectedIndex = 0
		cmbSaatShoro.SelectedIndex = 8
		cmbAMPMShoro.SelectedIndex = 0
		NegahPayan.BoroeBeTarikh(s, m, r)
		cmbDaghighePayan.SelectedIndex = 0
		cmbSaatPayan.SelectedIndex = 9
		cmbAMPMPayan.SelectedIndex = 0

		cmbTekrar.SelectedIndex = 0
		cmbYadavari.SelectedIndex = 2
		cmbVazeyat.SelectedIndex = 0

		If chSMS.IsChecked Then
			ShomarehMobilHa.ShomarehHayMobile.Clear()
			ShomarehMobilHa.PakKardanShomarehHaAzPanel()
		End If
		chSMS.IsChecked = False

		btnHazf.IsEnabled = False
#End Region
	End Sub
#End Region

#Region "روال های رویداد گردان"
	''' <summary>
	''' The hour and minute lists must be filled before IjadYadavariJadid runs, because it selects
	''' entries by IndexOf. Minutes step by 5, giving 00 to 55.
	''' </summary>
	Private Sub SabtBarnamehKari_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
		For s As Integer = 1 To 12
			cmbSaatShoro.Items.Add(Format(s, "00"))
			cmbSaatPayan.Items.Add(Format(s, "00"))
		Next
		For s As Integer = 0 To 59 Step 5
			cmbDaghigheShoro.Items.Add(Format(s, "00"))
			cmbDaghighePayan.Items.Add(Format(s, "00"))
		Next

		IjadYadavariJadid(New Date(Now.Year, Now.Month, Now.Day, 9, 0, 0))
	End Sub
	''' <summary>
	''' Keeps the selected day when the month changes, clamped to the new month's length. For
	''' example, day 31 moved to a 30-day month becomes index 29, which is day 30. The month handler
	''' takes the year from the combo text, while the year handler uses SelectedIndex plus
	''' KaranPaeinSalShamsi.
	''' </summary>
	Private Sub cmbMahShoro_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbMahShoro.SelectionChanged
		If cmbSalShoro.SelectedIndex = -1 Then Exit Sub

		Dim rooz As Integer = cmbRoozShoro.SelectedIndex + 1
		Call PorKardanRoozMah(cmbSalShoro.Text, cmbMahShoro.SelectedIndex + 1, cmbRoozShoro)

		If rooz > Shamsi.GetDaysInMonth(cmbSalShoro.Text, cmbMahShoro.SelectedIndex + 1) Then
			cmbRoozShoro.SelectedIndex = Shamsi.GetDaysInMonth(cmbSalShoro.Text, cmbMahShoro.SelectedIndex + 1) - 1
		Else
			cmbRoozShoro.SelectedIndex = rooz - 1
		End If
	End Sub
	Private Sub cmbSalShoro_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbSalShoro.SelectionChanged
		If cmbMahShoro.SelectedIndex = -1 Then Exit Sub
		Dim rooz As Integer = cmbRoozShoro.SelectedIndex + 1
		Call PorKardanRoozMah(cmbSalShoro.SelectedIndex + KaranPaeinSalShamsi, cmbMahShoro.SelectedIndex + 1, cmbRoozShoro)
		If rooz > Shamsi.GetDaysInMonth(cmbSalShoro.SelectedIndex + KaranPaeinSalShamsi, cmbMahShoro.SelectedIndex + 1) Then
			cmbRoozShoro.SelectedIndex = Shamsi.GetDaysInMonth(cmbSalShoro.SelectedIndex + KaranPaeinSalShamsi, cmbMahShoro.SelectedIndex + 1) - 1
		Else
			cmbRoozShoro.SelectedIndex = rooz - 1
		End If
	End Sub
	Private Sub cmbMahPayan_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbMahPayan.SelectionChanged
		If cmbSalPayan.SelectedIndex = -1 Then Exit Sub
		Dim rooz As Integer = cmbRoozPayan.SelectedIndex + 1
		Call PorKardanRoozMah(cmbSalPayan.Text, cmbMahPayan.SelectedIndex + 1, cmbRoozPayan)
		If rooz > Shamsi.GetDaysInMonth(cmbSalPayan.Text, cmbMahPayan.SelectedIndex + 1) Then
			cmbRoozPayan.SelectedIndex = Shamsi.GetDaysInMonth(cmbSalPayan.Text, cmbMahPayan.SelectedIndex + 1) - 1
		Else
			cmbRoozPayan.SelectedIndex = rooz - 1
		End If
	End Sub
	Private Sub cmbSalPayan_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbSalPayan.SelectionChanged
		If cmbMahPayan.SelectedIndex = -1 Then Exit Sub
		Dim rooz As Integer = cmbRoozPayan.SelectedIndex + 1
		Call PorKardanRoozMah(cmbSalPayan.SelectedIndex + KaranPaeinSalShamsi, cmbMahPayan.SelectedIndex + 1, cmbRoozPayan)
		If rooz > Shamsi.GetDaysInMonth(cmbSalPayan.SelectedIndex + KaranPaeinSalShamsi, cmbMahPayan.SelectedIndex + 1) Then
			cmbRoozPayan.SelectedIndex = Shamsi.GetDaysInMonth(cmbSalPayan.SelectedIndex + KaranPaeinSalShamsi, cmbMahPayan.SelectedIndex + 1) - 1
		Else
			cmbRoozPayan.SelectedIndex = rooz - 1
		End If
	End Sub
	''' <summary>
	''' Checked and Unchecked also fire when IsChecked is set in code, as in VirayeshYadavari and the
	''' reset routines, so a timed reminder loaded or a form reset after an all-day one gets the time
	''' combos and the SMS panel back. Click covers the user clicking the box.
	''' </summary>
	Private Sub chTamamRooz_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles chTamamRooz.Checked, chTamamRooz.Unchecked
		cmbSaatShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbDaghigheShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbAMPMShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbSaatPayan.IsEnabled = Not chTamamRooz.IsChecked
		cmbDaghighePayan.IsEnabled = Not chTamamRooz.IsChecked
		cmbAMPMPayan.IsEnabled = Not chTamamRooz.IsChecked
		grdSMS.IsEnabled = Not chTamamRooz.IsChecked
	End Sub
	Private Sub chTamamRooz_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles chTamamRooz.Click
		cmbSaatShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbDaghigheShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbAMPMShoro.IsEnabled = Not chTamamRooz.IsChecked
		cmbSaatPayan.IsEnabled = Not chTamamRooz.IsChecked
		cmbDaghighePayan.IsEnabled = Not chTamamRooz.IsChecked
		cmbAMPMPayan.IsEnabled = Not chTamamRooz.IsChecked
		grdSMS.IsEnabled = Not chTamamRooz.IsChecked
	End Sub
	Private Sub txtOnvan_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtOnvan.GotFocus
		If txtOnvan.Text = "افزودن عنوان" Then txtOnvan.Text = vbNullString
	End Sub
	Private Sub txtOnvan_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtOnvan.LostFocus
		If txtOnvan.Text = vbNullString Then txtOnvan.Text = "افزودن عنوان"
	End Sub
	Private Sub txtMatn_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtMatn.GotFocus
		If txtMatn.Text = "افزودن متن" Then txtMatn.Text = vbNullString
	End Sub
	Private Sub txtMatn_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtMatn.LostFocus
		If txtMatn.Text = vbNullString Then txtMatn.Text = "افزودن متن"
	End Sub
	''' <summary>
	''' Validates the inputs, turns them into Persian-calendar start and end Dates, and saves them
	''' through ZakhirehPayam.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
		If txtMatn.Text = vbNullString Then MessageBox.Show("لطفا متن یادآوری را وارد کنید .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) : Exit Sub

		' The hour, minute and the text SaatDavazdah returns for the AM/PM index are parsed with
		' CDate and reformatted, so Hour and Minute below read 24-hour values.
		Dim SaatShoro As String = FormatDateTime(CDate(cmbSaatShoro.Text & ":" & cmbDaghigheShoro.Text & ":00 " & SaatDavazdah(cmbAMPMShoro.SelectedIndex)), DateFormat.ShortTime)
		Dim SaatPayan As String = FormatDateTime(CDate(cmbSaatPayan.Text & ":" & cmbDaghighePayan.Text & ":00 " & SaatDavazdah(cmbAMPMPayan.SelectedIndex)), DateFormat.ShortTime)
		If cmbTekrar.SelectedIndex <> 0 AndAlso CDate(SaatPayan) < CDate(SaatShoro) Then MessageBox.Show("زمان شروع از پایان بزرگتر است .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) : Exit Sub

		Dim TarikhShoro, TarikhPayan As Date
		If chTamamRooz.IsChecked Then
			' All-day items store midnight for both dates and ignore the time combos.
			TarikhShoro = New Date(NegahShoro.SalEntekhaby, NegahShoro.MahEntekhaby, NegahShoro.RoozEntekhaby, 0, 0, 0, New System.Globalization.PersianCalendar)
			TarikhPayan = New Date(NegahPayan.SalEntekhaby, NegahPayan.MahEntekhaby, NegahPayan.RoozEntekhaby, 0, 0, 0, New System.Globalization.PersianCalendar)
		ElseIf Not chTamamRooz.IsChecked Then
			TarikhShoro = New Date(NegahShoro.SalEntekhaby, NegahShoro.MahEntekhaby, NegahShoro.RoozEntekhaby, Hour(SaatShoro), Minute(SaatShoro), 0, New System.Globalization.PersianCalendar)
			' A non-repeating end of 12:00 AM is stored as 23:59 of the previous day. For example,
			' an end of day 5 at 00:00 is saved as day 4 at 23:59, and VirayeshYadavari adds the
			' minute back.
			If cmbTekrar.SelectedIndex = 0 AndAlso (Hour(SaatPayan) = 0 AndAlso Minute(SaatPayan) = 0) Then
				TarikhPayan = New Date(NegahPayan.SalEntekhaby, NegahPayan.MahEntekhaby, NegahPayan.RoozEntekhaby, 23, 59, 0, New System.Globalization.PersianCalendar)
				TarikhPayan = TarikhPayan.AddDays(-1)
			Else
				TarikhPayan = New Date(NegahPayan.SalEntekhaby, NegahPayan.MahEntekhaby, NegahPayan.RoozEntekhaby, Hour(SaatPayan), Minute(SaatPayan), 0, New System.Globalization.PersianCalendar)
			End If
		End If
		If TarikhPayan < TarikhShoro Then MessageBox.Show("تاریخ شروع از پایان بزرگتر است .", "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) : Exit Sub

		' An edit deletes the old item, its pending entry and its SMS and calendar groups, then
		' saves a new item with a new GUID, so the ID changes on every edit.
		If IDYadavari <> Guid.Empty Then
			HazfPayamAzYadavari(IDYadavari.ToString)
			HazfPayamAzFehrestEntezar(IDYadavari.ToString)
			If Not chSMS.Tag = Nothing Then HazfPayamAzSMS(chSMS.Tag.ToString) : chSMS.Tag = Nothing
			If Not chGooCal.Tag = Nothing Then HazfYadavariAzGooCal(chGooCal.Tag.ToString) : chGooCal.Tag = Nothing
			IDYadavari = Guid.Empty
		End If

		Dim MobileNumber As New Specialized.StringCollection
		' grdSMS is disabled for all-day items, so those never get SMS rows, even when chSMS is
		' checked.
		If chSMS.IsChecked AndAlso grdSMS.IsEnabled Then MobileNumber = ShomarehMobilHa.ShomarehHayMobile
		' Placeholder text still present means the field was never filled, so a fixed default
		' title or text is saved instead.
		If txtOnvan.Text = "افزودن عنوان" Then txtOnvan.Text = "بدون عنوان"
		If txtMatn.Text = "افزودن متن" Then txtMatn.Text = "بدون متن"

		Call ZakhirehPayam(txtOnvan.Text, txtMatn.Text, txtKoja.Text, chTamamRooz.IsChecked, TarikhShoro, TarikhPayan, cmbTekrar.SelectedIndex, cmbVazeyat.SelectedIndex, cmbYadavari.SelectedIndex, MobileNumber, chGooCal.IsChecked)
		' Refreshes only the first open window whose ToString contains "wMinCal".
		If My.Settings.PinMinCal Then
			Dim mMinCal As wMinCal = Nothing
			For Each mWin As Window In Application.Current.Windows
				If mWin.ToString.Contains("wMinCal") Then mMinCal = DirectCast(mWin, wMinCal) : mMinCal.RefreshMinCal() : Exit For
			Next
		End If
	End Sub
	''' <summary>
	''' Index 0 means no repetition. Any other index changes the labels because the end date then
	''' acts as the repeat limit.
	''' </summary>
	Private Sub cmbTekrar_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbTekrar.SelectionChanged
		If cmbTekrar.SelectedIndex = 0 Then
			lblNovePayan.Content = "تاریخ پایان"
			lblNoveTarikh.Content = "تاریخ شروع"
		Else
			lblNovePayan.Content = "تکرار تا"
			lblNoveTarikh.Content = "تاریخ شروع و پایان"
		End If
	End Sub
	Private Sub btnModireyatYadavariHa_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnModireyatYadavariHa.Click
		RaiseEvent BoroBeModireyatYadavri()
	End Sub
	''' <summary>
	''' After confirmation, it removes the item from the pending list and Yadavariha.xml, and
	''' removes any SMS or calendar group recorded in the Tags. It then resets the form and runs the
	''' same sync and mini-calendar refresh steps as a save.
	''' </summary>
	Private Sub btnHazf_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHazf.Click
		If MessageBox.Show("یادآوری حذف شود؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = MessageBoxResult.Yes Then
			HazfPayamAzFehrestEntezar(IDYadavari.ToString)
			HazfPayamAzYadavari(IDYadavari.ToString)
			If Not IsNothing(chSMS.Tag) Then HazfPayamAzSMS(chSMS.Tag)
			If Not IsNothing(chGooCal.Tag) Then HazfYadavariAzGooCal(chGooCal.Tag)
			BargardandanMaghadirAvalyehCtlHa()
			If My.Settings.NiazBeHamgamSazi Or My.Settings.NiazBeHamgamSaziGoogleCalendar Then
				Dim mHamahangSaziSMS As New HamahangSaziSMS
				mHamahangSaziSMS.Owner = Parent
				mHamahangSaziSMS.ShowDialog()
			End If
			If My.Settings.PinMinCal Then
				Dim mMinCal As wMinCal = Nothing
				For Each mWin As Window In Application.Current.Windows
					If mWin.ToString.Contains("wMinCal") Then mMinCal = DirectCast(mWin, wMinCal) : mMinCal.RefreshMinCal() : Exit For
				Next
			End If
		End If
	End Sub
#End Region

End Class
