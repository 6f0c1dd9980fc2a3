Imports System.Windows
Imports SunCalendar.ServiceSunCal

''' <summary>
''' The sync dialog of the reminders' SMS (SMS\SMS.xml). Items still to be synced (Vazeyat 127) are
''' sent to the service as scheduled messages, and items deleted here (Vazeyat -127) are deleted on
''' the service. ShowDialog returns True once every item went through; the callers then clear
''' NiazBeHamgamSazi. When NiazBeHamgamSaziGoogleCalendar is set, the Google pass over
''' GoogleCalendar\GooCal.xml follows (TavabeGooCal.HamahangSaziGooCal) and clears that flag itself.
''' </summary>
Partial Public Class HamahangSaziSMS

    Dim SMS As New WebServiceSunCalendar

    Private Sub HamahangSazi()
        Dim xDoc As XDocument = XDocument.Load(FileManKojast & "\SMS\SMS.xml")
        Dim Items As IEnumerable(Of XElement) = xDoc.Descendants(XName.Get("Item", "http://tempuri.org/SMS.xsd"))
        ' The last answer of the service; a negative one is the error code shown to the user.
        Dim Javab As Long = 0
        Dim NeedToLogin As Boolean = False

        Try
            txtbInfo.Text = "در حال هماهنگ سازی پیامک ها ..."
            ' Lets the status text render before the blocking service calls.
            System.Windows.Forms.Application.DoEvents()

            ' A message whose time has already passed is not sent late.
            For Each Item In Items.Where(Function(x) x.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh AndAlso CDate(x.@TarikhSMS) <= Now).ToList
                Item.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh
            Next

            ' Messages to one number: one call each.
            For Each Item In Items.Where(Function(x) x.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh AndAlso Not CBool(x.@ErsalGoroohy)).ToList
                Javab = CLng(SMS.ErsalSMSTakiZamanDar(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, Item.@Matn, Item.@Mobile, CDate(Item.@TarikhSMS)))
                If Javab <= 0 Then Throw New Exception

                Item.@Yekta = Javab
                Item.@Vazeyat = TavabeSMS.BargashtiTavabeSMS.DarEntezarErsal
                ' Saving after each send keeps what went through if a later call fails.
                xDoc.Save(FileManKojast & "\SMS\SMS.xml")
            Next

            ' Group messages: one call for each IDDasteh, with parallel arrays of text, number and time.
            Dim Dastehha = From Item In Items
                           Where Item.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.HamahangSaziNashodeh
                           Group By IDDasteh = Item.@IDDasteh Into Group
                           Select Group.ToList
            For Each Dasteh In Dastehha.ToList
                Dim Yektaha() As Integer = SMS.ErsalSMSGoroohyZamanDar(My.Settings.NamKarbariSMS, My.Settings.RamzSMS,
                                                                       Dasteh.Select(Function(x) x.@Matn).ToArray,
                                                                       Dasteh.Select(Function(x) x.@Mobile).ToArray,
                                                                       Dasteh.Select(Function(x) CDate(x.@TarikhSMS)).ToArray)
                For i As Integer = 0 To Dasteh.Count - 1
                    Javab = Yektaha(i)
                    ' Items before the first refused one keep their Yekta and are saved below.
                    If Javab <= 0 Then Throw New Exception

                    Dasteh(i).@Yekta = Javab
                    Dasteh(i).@Vazeyat = TavabeSMS.BargashtiTavabeSMS.DarEntezarErsal
                Next
                xDoc.Save(FileManKojast & "\SMS\SMS.xml")
            Next

            ' Messages deleted here are deleted on the service, then dropped from the file. One the
            ' service no longer knows (-18) is dropped as well.
            For Each Item In Items.Where(Function(x) x.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.PakNashodeh).ToList
                If Item.@Yekta IsNot Nothing Then
                    Javab = CLng(SMS.HazfSMS(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, Item.@Yekta))
                    If Javab < 0 AndAlso Javab <> TavabeSMS.BargashtiTavabeSMS.ShomarehYektaVojoodNadarad Then Throw New Exception
                End If

                Item.Remove()
                xDoc.Save(FileManKojast & "\SMS\SMS.xml")
            Next

            ' Signs in and builds the service through the import window's own code.
            If My.Settings.NiazBeHamgamSaziGoogleCalendar Then
                txtbInfo.Text = "در حال هماهنگ سازی با تقویم گوگل ..."
                System.Windows.Forms.Application.DoEvents()
                ImportFromGoogleCalendar.initGoogleCalService()
                TavabeGooCal.HamahangSaziGooCal(ImportFromGoogleCalendar.service)
                My.Settings.NiazBeHamgamSaziGoogleCalendar = False
                My.Settings.Save()
            End If

        Catch WebEx As Exception When TypeOf WebEx Is Net.WebException OrElse TypeOf WebEx Is Net.Http.HttpRequestException

            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            txtbInfo.Text = "عدم وجود ارتباط"
            xDoc.Save(FileManKojast & "\SMS\SMS.xml")
            Exit Sub

        Catch ex As Exception

            VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
            ' An unlisted code, or an answer that is not a number, has no text of its own.
            txtbInfo.Text = If(Javab < 0, TabdilBargashtySMSBeTozih(Javab), Nothing)
            If txtbInfo.Text = Nothing Then txtbInfo.Text = "خطای نا مشخص"
            xDoc.Save(FileManKojast & "\SMS\SMS.xml")

            If Javab = TavabeSMS.BargashtiTavabeSMS.Login Then
                NeedToLogin = True
                GoTo NamayeshLogin
            End If
            Exit Sub

        End Try

        xDoc.Save(FileManKojast & "\SMS\SMS.xml")
        xDoc = Nothing
        Items = Nothing
        ' Reached only when every item went through; closes the dialog with success.
        Me.DialogResult = True

NamayeshLogin:
        If NeedToLogin Then

            Dim Login As New Login
            Login.Top = Me.Top
            Login.Left = Me.Left
            Login.Owner = Me
            Login.ShowDialog()

        End If

    End Sub

    Private Sub HamahangSaziSMS_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        ' The sync starts by itself once the window is shown.
        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        HamahangSazi()
    End Sub

    Private Sub HamahangSaziSMS_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' The window has no title bar (WindowStyle None), so dragging is done here.
        Me.DragMove()
    End Sub

    Private Sub btnHamahangSazi_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHamahangSazi.Click

        txtbInfo.Text = "در حال برقراری ارتباط ..."
        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        System.Windows.Forms.Application.DoEvents()

        HamahangSazi()

    End Sub

End Class
