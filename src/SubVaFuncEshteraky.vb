' Shared helpers for switching digits and input language, converting images to and from Base64,
' formatting Persian dates, testing holidays, checking SMS length and mobile numbers, and deleting
' reminder records from the XML stores under FileManKojast. The deletion routines share one
' pattern: load the whole file, find items by an ID, then either drop each item or mark it with a
' status from TavabeSMS and raise a settings flag so a later sync pass acts on it. Status values
' are kept in the files as attribute text and compared back against those enums, and
' TabdilBargashtySMSBeTozih turns any of them into Persian text.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports <xmlns:Yadavariha.xsd="http://tempuri.org/Yadavariha.xsd">
Imports <xmlns:FehrestEntezar.xsd="http://tempuri.org/FehrestEntezar.xsd">
Imports <xmlns:SMS.xsd="http://tempuri.org/SMS.xsd">
Imports <xmlns:GoogleCalendar.xsd="http://tempuri.org/GoogleCalendar.xsd">

Public Class TavabeSMS
    ''' <summary>
    ''' TabdilBargashtySMSBeTozih matches these codes: the negatives and 100 are request outcomes,
    ''' 30 to 39 are message delivery states, and all of them lie between -100 and 100.
    ''' </summary>
    Enum BargashtiTavabeSMS
        MaghadirVorody = -4
        ShomarehYektaVojoodNadarad = -18
        Login = -30
        Ozvyat = -31
        Pool = -32
        Flash = -33
        Natijeh = -34
        [Goroohy] = -35
        MahdodyatDarErsalYekja = -36
        SabtDB = -37
        BazyabiRamz = -38
        ErtebatBaKhadamatDahandeh = -100
        DarHalErsal = 30 '(ارسال در مرکز پیام) 
        DarEntezarErsal = 31 '(منتظر تایید واحد صدور) 
        ErsalShodeh = 32 '(ارسال شده از مرکز پیام) 
        DarSafErsal = 33 '(صف ارسال به مخابرات) 
        ResidehbeGooshy = 34 '(رسیده به تلفن همراه) 
        NarisdehBeGooshy = 35 '(نرسیده به تلفن همراه)  
        ResidehBeMokhaberat = 36 '(رسیده به مخابرات)  
        NarisdehBeMokhaberat = 37 '(نرسیده به مخابرات)  
        VazeyatNamoshakhas = 38 '(وضعیت نامشخص)  
        ListSeiah = 39 '(لیست سیاه)  
        BaMovafaghyatAnjamShod = 100
    End Enum


    ''' <summary>
    ''' The values sit at the ends of the SByte range, outside -100..100, so they can share the
    ''' Vazeyat attribute and the single Select in TabdilBargashtySMSBeTozih with BargashtiTavabeSMS
    ''' codes without clashing.
    ''' </summary>
    Enum VazeyatSMSDarBanameh As SByte
        ''' <summary>
        ''' با خطا مواجه شده 
        ''' </summary>
        HamahangSaziNashodeh = 127

        PakNashodeh = -127

        ErsalNashodeh = 126
        ''' <summary>
        ''' هنوز بعد محدودیت پاک شدن استعلام وضعیت نگرفته
        ''' </summary>
        VazeyatBarresyNashodeh = -126
    End Enum


    ''' <summary>
    ''' Uses the same numbers as the matching VazeyatSMSDarBanameh members; HazfYadavariAzGooCal
    ''' writes these values into the Vazeyat attribute of calendar items.
    ''' </summary>
    Enum VazeyatDarGoogle As SByte
        ''' <summary>
        ''' با خطا مواجه شده یا در زمان دیگری ذخیره شده است
        ''' </summary>
        HamahangSaziNashodeh = 127

        PakNashodeh = -127
    End Enum

End Class

Module SubVaFuncEshteraky


#Region "Amoomy Google"

#End Region


#Region "AmoomyRa Shakheseazy kon"
    Public Const cU As String = "YOUR_CLIENT_ID.apps.googleusercontent.com"

    Public Const cS As String = "YOUR_CLIENT_SECRET"


#End Region

    ''' <summary>
    ''' Root folder for the Yadavariha, SMS and GoogleCalendar XML files; paths are built by
    ''' appending a backslash and a subfolder, and while this stays "." they resolve against the
    ''' working directory.
    ''' </summary>
    Public FileManKojast As String = "."


    ''' <summary>
    ''' Sets the WPF input language to Persian or US English; any failure is swallowed, so the
    ''' caller carries on with the current language.
    ''' </summary>
    Sub TaghirZaban(ByVal Befarsi As Boolean)
        Select Case Befarsi
            Case True
                Try
                    Dim faCulture As CultureInfo = New CultureInfo("fa-IR")
                    InputLanguageManager.Current.CurrentInputLanguage = faCulture
                Catch ex As Exception

                End Try

            Case False

                Try
                    Dim enCulture As CultureInfo = New CultureInfo("en-US")
                    InputLanguageManager.Current.CurrentInputLanguage = enCulture
                Catch ex As Exception
                End Try


        End Select
    End Sub

    ''' <summary>
    ''' Maps only the ten Persian digit characters to ASCII, one Replace each, and passes all other
    ''' text through, so "۱۴۰۰/۲" becomes "1400/2".
    ''' </summary>
    Function AdadFaToLatin(ByVal a As String) As String
        a = a.Replace("۰", "0")
        a = a.Replace("۱", "1")
        a = a.Replace("۲", "2")
        a = a.Replace("۳", "3")
        a = a.Replace("۴", "4")
        a = a.Replace("۵", "5")
        a = a.Replace("۶", "6")
        a = a.Replace("۷", "7")
        a = a.Replace("۸", "8")
        a = a.Replace("۹", "9")
        Return a
    End Function

    ''' <summary>
    ''' Encodes the image as PNG in memory and returns its Base64 text; StringToBitmap reverses
    ''' this.
    ''' </summary>
    Function BitmapToBase64(ByVal bi As BitmapImage) As String
        Dim ms As New MemoryStream()
        Dim encoder As New PngBitmapEncoder()
        encoder.Frames.Add(BitmapFrame.Create(bi))
        encoder.Save(ms)
        Return System.Convert.ToBase64String(ms.ToArray())
    End Function

    ''' <summary>
    ''' The MemoryStream is left open as the image's source, so it stays readable after EndInit;
    ''' invalid Base64 throws FormatException.
    ''' </summary>
    Function StringToBitmap(ByVal str64 As String) As BitmapImage
        Dim pic As Byte() = System.Convert.FromBase64String(str64)
        Dim image As New BitmapImage()
        image.BeginInit()
        image.StreamSource = New MemoryStream(pic)
        image.EndInit()
        Return image
    End Function

    ''' <summary>
    ''' The stream's position is left at the end of the written bytes, so a caller must rewind
    ''' before reading.
    ''' </summary>
    Function StringtoMS(ByVal str As String) As MemoryStream
        Dim ms As New MemoryStream
        Dim mfsbytes() As Byte = System.Convert.FromBase64String(str)
        ms.Write(mfsbytes, 0, mfsbytes.Length)
        Return ms
    End Function

    ''' <summary>
    ''' Adding 1 makes bala inclusive, so RandomSelect(1, 6) can return 1 through 6; if zir is
    ''' greater than bala + 1, Random.Next throws.
    ''' </summary>
    Public Function RandomSelect(zir As Integer, bala As Integer) As Integer
        Dim rnd = New Random()
        Return rnd.Next(zir, bala + 1)
    End Function
    ''' <summary>
    ''' Formats year/month/day-HH:mm from TaghvimShamsi.Shamsi; the date parts are not padded but
    ''' hour and minute are, so month 3, day 5 at 9:07 gives y/3/5-09:07.
    ''' </summary>
    Function BeShamsi(ByVal mDate As Date) As String
        Return (TaghvimShamsi.Shamsi.GetYear(mDate) & "/" & TaghvimShamsi.Shamsi.GetMonth(mDate) & "/" _
              & TaghvimShamsi.Shamsi.GetDayOfMonth(mDate) & "-" & mDate.Hour.ToString("00") & ":" & mDate.Minute.ToString("00"))

    End Function

    ''' <summary>
    ''' Tests the rules in order and stops at the first match: the weekly day off, then the
    ''' Gregorian, Persian and lunar day/month keys from settings; a list that is Nothing is
    ''' skipped.
    ''' </summary>
    Function AyaTatylHast(ByVal mDate As Date) As Boolean
        Dim a As Boolean = False
        Dim oGhamary As New Ghamary
        ' With Saturday as the first day, Weekday returns 1 for Saturday through 7 for Friday, so
        ' the setting must use that numbering.
        If Weekday(mDate, FirstDayOfWeek.Saturday) = My.Settings.RoozTatylDarHafteh Then
            a = True
        Else
            If My.Settings.TarikhTatyliMiladi IsNot Nothing Then
                ' The key is day then month without padding, so 5 March is looked up as "5/3".
                If My.Settings.TarikhTatyliMiladi.Contains(mDate.Day & "/" & mDate.Month) Then
                    a = True
                    GoTo PayanBarresy
                End If
            End If

            If My.Settings.TarikhTatyliShamsi IsNot Nothing Then
                If My.Settings.TarikhTatyliShamsi.Contains(TaghvimShamsi.Shamsi.GetDayOfMonth(mDate) & "/" & TaghvimShamsi.Shamsi.GetMonth(mDate)) Then
                    a = True
                    GoTo PayanBarresy
                End If
            End If

            If My.Settings.TarikhTatyliHijri IsNot Nothing Then
                If My.Settings.TarikhTatyliHijri.Contains(oGhamary.GetDayOfMonth(mDate) & "/" & oGhamary.GetMonth(mDate)) Then
                    a = True
                Else

                End If
            Else

            End If
        End If
PayanBarresy:
        oGhamary = Nothing


        Return a
    End Function

    ''' <summary>
    ''' Takes a plain Integer so both the service codes and the program's own SByte statuses can be
    ''' passed in; an unknown code falls through to Nothing.
    ''' </summary>
    Function TabdilBargashtySMSBeTozih(khata As Integer) As String

        Select Case khata
            Case TavabeSMS.BargashtiTavabeSMS.BazyabiRamz
                Return "خطا در بازیابی رمز - در ورود نام کاربری دقت کنید"
            Case TavabeSMS.BargashtiTavabeSMS.DarEntezarErsal
                Return "در انتظار ارسال"

            Case TavabeSMS.BargashtiTavabeSMS.DarHalErsal
                Return "در حال ارسال"

            Case TavabeSMS.BargashtiTavabeSMS.DarSafErsal
                Return "در صف ارسال"

            Case TavabeSMS.BargashtiTavabeSMS.ErsalShodeh
                Return "ارسال شده"

            Case TavabeSMS.BargashtiTavabeSMS.ErtebatBaKhadamatDahandeh
                Return "عدم ارتباط با خدمات دهنده"

            Case TavabeSMS.BargashtiTavabeSMS.Flash
                Return "عدم دسترسی ارسال پیام به صورت فلش(یکبار مصرف)"

            Case TavabeSMS.BargashtiTavabeSMS.Goroohy
                Return "عدم دسترسی ارسال پیام به صورت گروهی"

            Case TavabeSMS.BargashtiTavabeSMS.Login
                Return "از صحیح بودن نام و رمز عبور اطمینان حاصل کنید"

            Case TavabeSMS.BargashtiTavabeSMS.MahdodyatDarErsalYekja
                Return "تعداد ارسال پیام گروهی بیش از محدودیت تعیین شده است"

            Case TavabeSMS.BargashtiTavabeSMS.NarisdehBeGooshy
                Return "نرسیده به گوشی"

            Case TavabeSMS.BargashtiTavabeSMS.NarisdehBeMokhaberat
                Return "نرسیده به مخابرات"

            Case TavabeSMS.BargashtiTavabeSMS.Natijeh
                Return "عدم دسترسی به نمایش وضعیت پیام "

            Case TavabeSMS.BargashtiTavabeSMS.Ozvyat
                Return "عضویت شما به پایان رسیده است"

            Case TavabeSMS.BargashtiTavabeSMS.Pool
                Return "اعتبار شما برای ارسال پیام کافی نمی باشد"

            Case TavabeSMS.BargashtiTavabeSMS.ResidehbeGooshy
                Return "رسیده به گوشی"

            Case TavabeSMS.BargashtiTavabeSMS.ResidehBeMokhaberat
                Return "رسیده به مخابرات"

            Case TavabeSMS.BargashtiTavabeSMS.VazeyatNamoshakhas
                Return "وضعیت نامشخص"

            Case TavabeSMS.BargashtiTavabeSMS.ListSeiah
                Return "لیست سیاه"

            Case TavabeSMS.BargashtiTavabeSMS.SabtDB
                Return "خطای ثبت در دیتابیس سرور"

            Case TavabeSMS.BargashtiTavabeSMS.ShomarehYektaVojoodNadarad
                Return "شماره یکتای پیام وجود ندارد"

            Case TavabeSMS.BargashtiTavabeSMS.MaghadirVorody
                Return "مقادیر ورودی را بررسی کنید مثل شماره موبایل و ..."

            Case TavabeSMS.BargashtiTavabeSMS.BaMovafaghyatAnjamShod
                Return "با موفقیت انجام شد"


            Case TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh
                Return "پیام پاک نشده"
            Case TavabeSMS.VazeyatSMSDarBanameh.VazeyatBarresyNashodeh
                Return "وضعیت بررسی نشده"
            Case TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh
                Return "پیام ارسال نشده"
            Case TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh
                Return "پیام هماهنگ سازی نشده"
        End Select
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns True when any listed Persian letter appears, and sets ZaribTool to the number of
    ''' message parts: the length divided by that script's limit, rounded up, with a minimum of 1.
    ''' With a limit of 70, 150 characters give Fix(2.14) + 1 = 3, and 140 characters give exactly
    ''' 2.
    ''' </summary>
    Function PayamFarsi(ByVal matn As String, ByRef ZaribTool As Integer) As Boolean

        Dim HuroofHayFarsi As String() = {"ا", "ب", "پ", "ت", "ث", "ج", "چ", "ح", "خ", "د", "ذ", "ر", "ز", "ژ",
                                      "س",
                                      "ش", "ص", "ض", "ط", "ظ", "ع", "غ", "ف", "ق", "ک", "گ", "ل", "م", "ن", "و",
                                      "ه",
                                            "ی", "ء", "آ", "اً", "هٔ", "ة", "ي", "ك"}


        ' A limit of 0 makes the Mod below throw DivideByZeroException for any non-empty text.
        Dim ToolPayamFarsi As Integer = My.Settings.ToolPayamFarsi
        Dim ToolPayamLatin As Integer = My.Settings.ToolPayamLatin
        ' Len counts UTF-16 characters and returns 0 for Nothing, so an empty message counts as
        ' Latin with one part.
        Dim tool As Integer = Len(matn)

        For Each harf In HuroofHayFarsi
            If matn.Contains(harf) Then

                If tool > ToolPayamFarsi Then
                    If tool Mod ToolPayamFarsi = 0 Then
                        ' The Double quotient is a whole number here, so assigning it to the
                        ' Integer loses nothing.
                        ZaribTool = tool / ToolPayamFarsi
                    Else
                        ZaribTool = CInt(Fix(tool / ToolPayamFarsi)) + 1
                    End If
                Else
                    ZaribTool = 1
                End If

                Return True
            End If
        Next

        If tool > ToolPayamLatin Then
            If tool Mod ToolPayamLatin = 0 Then
                ZaribTool = tool / ToolPayamLatin
            Else
                ZaribTool = CInt(Fix(tool / ToolPayamLatin)) + 1
            End If
        Else
            ZaribTool = 1
        End If
        Return False 'latin 
    End Function

    ''' <summary>
    ''' Accepts either 10 characters starting with 9, returned with a leading 0 added, or 11
    ''' characters starting with 09, returned unchanged; anything else gives an empty string. For
    ''' example, "9123456789" becomes "09123456789"; the remaining characters are not checked to be
    ''' digits.
    ''' </summary>
    Function MobileMotabar(ByVal mob As String) As String
        Dim mobExact As String = ""
        If mob.Length = 10 Then
            If Left(mob, "1") <> "0" Then
                If Left(mob, 1) = "9" Then
                    mobExact = "0" & mob
                Else
                    mobExact = ""
                End If
            Else
                mobExact = ""
            End If
        Else
            If Left(mob, "2") = "09" Then
                If mob.Length = 11 Then
                    mobExact = mob
                Else
                    mobExact = ""
                End If
            Else
                mobExact = ""
            End If
        End If
        Return mobExact
    End Function

    ''' <summary>
    ''' Builds "day monthName year" through TaghvimShamsi and adds " - h:m" without padding when
    ''' asked; any exception, such as a month index outside NamMahHayShamsi, returns "-".
    ''' </summary>
    Public Function BargardandanTarikh(ByVal mDate As Date, Optional BargardandanSaat As Boolean = False) As String
        Try
            Dim Tarikh As String
            If BargardandanSaat Then
                Tarikh = TaghvimShamsi.Shamsi.GetDayOfMonth(mDate) & " " & TaghvimShamsi.NamMahHayShamsi(TaghvimShamsi.Shamsi.GetMonth(mDate) - 1) & " " & TaghvimShamsi.Shamsi.GetYear(mDate) & " - " & mDate.Hour & ":" & mDate.Minute
            Else
                Tarikh = TaghvimShamsi.Shamsi.GetDayOfMonth(mDate) & " " & TaghvimShamsi.NamMahHayShamsi(TaghvimShamsi.Shamsi.GetMonth(mDate) - 1) & " " & TaghvimShamsi.Shamsi.GetYear(mDate)
            End If
            Return Tarikh
        Catch ex As Exception
            Return "-"
        End Try
    End Function

    ''' <summary>
    ''' Looks for Help.chm relative to the working directory; when the file is absent, a
    ''' right-to-left Persian notice is shown and no help opens.
    ''' </summary>
    Sub AvardanHelp(Topic As String)
        If Not My.Computer.FileSystem.FileExists(".\Help.chm") Then
            MessageBox.Show("راهنمای برنامه نصب نشده است . برای نصب راهنمای برنامه از قسمت درباره ی برنامه بروز رسانی را انتخاب کنید . ", "توجه", MessageBoxButton.OK, MessageBoxImage.Asterisk, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
            Exit Sub
        End If

        System.Windows.Forms.Help.ShowHelp(Nothing, ".\Help.chm", System.Windows.Forms.HelpNavigator.Topic, Topic)
    End Sub

    ''' <summary>
    ''' Removes every Item whose ID descendant equals IDYadavari, then saves the file back even when
    ''' nothing matched.
    ''' </summary>
    Sub HazfPayamAzYadavari(IDYadavari As String)
        Dim XDoc As XDocument = XDocument.Load(FileManKojast & "\Yadavariha\Yadavariha.xml")
        Dim XElm = From XQ In XDoc...<Yadavariha.xsd:Item>
         Where XQ...<Yadavariha.xsd:ID>.Value = IDYadavari

        If XElm.Count > 0 Then
            ' The Remove extension on a sequence copies the matches first, so deleting while the
            ' query is live does not skip any element.
            XElm.Remove()
        End If

        XDoc.Save(FileManKojast & "\Yadavariha\Yadavariha.xml")
        XElm = Nothing
        XDoc = Nothing
    End Sub

    ''' <summary>
    ''' Unlike HazfPayamAzYadavari, this drops only the first ItemEntezar whose IDYadavari attribute
    ''' matches.
    ''' </summary>
    Sub HazfPayamAzFehrestEntezar(IDYadavari As String)
        Dim XDocFehrestEntezar = XDocument.Load(FileManKojast & "\Yadavariha\FehrestEntezar.xml")

        Dim XFehrEntezar = From elm In XDocFehrestEntezar...<FehrestEntezar.xsd:ItemEntezar>
         Where elm.@IDYadavari = IDYadavari

        If XFehrEntezar.Count > 0 Then
            XFehrEntezar.FirstOrDefault.Remove()
        End If

        XDocFehrestEntezar.Save(FileManKojast & "\Yadavariha\FehrestEntezar.xml")
        XFehrEntezar = Nothing
        XDocFehrestEntezar = Nothing
    End Sub

    ''' <summary>
    ''' Items never synced (Vazeyat 127) are deleted outright; all others are only marked
    ''' PakNashodeh so a later step can act on them, and a future-dated one also sets
    ''' NiazBeHamgamSazi.
    ''' </summary>
    Sub HazfPayamAzSMS(IDDasteh As String)
        Dim XDoc As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
        Dim XElm = From XQ In XDoc...<SMS.xsd:Item>
         Where XQ.@IDDasteh = IDDasteh
        ' XElm is a deferred query, and each XElm(i) runs it again; walking from the end keeps the
        ' lower indexes valid when an item is removed, and marked items still match, so they keep
        ' their place.
        Dim EndCount As Integer = XElm.Count - 1
        For i As Integer = EndCount To 0 Step -1
            ' The attribute text is compared numerically with the enum value, so "127" matches
            ' HamahangSaziNashodeh.
            If XElm(i).@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh Then
                XElm(i).Remove()
            Else
                ' CDate parses TarikhSMS with the current culture, so the stored text must be in
                ' that format or this line throws.
                If CDate(XElm(i).@TarikhSMS) > Date.Now Then
                    My.Settings.NiazBeHamgamSazi = True
                    My.Settings.Save()
                End If
                XElm(i).@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh
            End If
        Next

        XDoc.Save(FileManKojast & "\SMS\SMS.xml")
        XDoc = Nothing
        XElm = Nothing
    End Sub

    ''' <summary>
    ''' The recipients of a reminder's SMS group, each number once: the group holds one item per
    ''' number and date, so a number queued for several dates is added only the first time.
    ''' </summary>
    Function GerftanMobileHa(ByVal IDDasteh As String) As Specialized.StringCollection
        Dim XDocSMS As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
        Dim SMS = From elm In XDocSMS...<SMS.xsd:Item> Where elm.@IDDasteh = IDDasteh
        Dim ShomarehMobilHa As New Specialized.StringCollection
        For Each mMobile As XElement In SMS
            If Not ShomarehMobilHa.Contains(mMobile.@Mobile) Then ShomarehMobilHa.Add(mMobile.@Mobile)
        Next
        SMS = Nothing
        XDocSMS = Nothing
        Return ShomarehMobilHa
    End Function

    ''' <summary>
    ''' Follows the same pattern as HazfPayamAzSMS for calendar items, but every item that is not
    ''' removed sets NiazBeHamgamSaziGoogleCalendar, whatever its date.
    ''' </summary>
    Sub HazfYadavariAzGooCal(IDDasteh As String)
        Dim XDoc As XDocument = XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Dim XElm = From XQ In XDoc...<GoogleCalendar.xsd:Item>
         Where XQ.@IDDasteh = IDDasteh
        Dim EndCount As Integer = XElm.Count - 1
        For i As Integer = EndCount To 0 Step -1
            If XElm(i).@Vazeyat = TavabeSMS.VazeyatDarGoogle.HamahangSaziNashodeh Then
                XElm(i).Remove()
            Else
                XElm(i).@Vazeyat = TavabeSMS.VazeyatDarGoogle.PakNashodeh
                My.Settings.NiazBeHamgamSaziGoogleCalendar = True
                My.Settings.Save()
            End If
        Next

        XDoc.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        XDoc = Nothing
        XElm = Nothing
    End Sub

End Module
