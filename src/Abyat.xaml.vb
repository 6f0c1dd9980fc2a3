Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports <xmlns="http://tempuri.org/Rokhdadha.xsd">

''' <summary>
''' The book desk: a small window above the tray showing a random excerpt of a chosen book over the
''' picture of a folder of .\PostehAbyat\, with today's date, today's occasions (one at a time,
''' every SanyehHayCharkhshMonasebatHa seconds) and, when on, the countdown. It closes itself
''' SaneyehKhoroojAzPanjrehAbyat seconds after it opens; the count waits while the mouse is on it.
''' </summary>
Public Class Abyat
    Private Const PostehTasadofy As String = "تصادفی"

    Private WithEvents timerKhorooj As New DispatcherTimer
    Private WithEvents timerCharkhesh As New DispatcherTimer
    Private Monasebatha As New List(Of String)
    Private ShomarehMonasebat As Integer = 0

    ''' <summary>
    ''' posteh is a folder name of .\PostehAbyat\, or "تصادفی" for any one of them. The window shows
    ''' itself; callers only keep it to handle Closed or to call Khorooj.
    ''' </summary>
    Sub New(ByVal posteh As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim WorkingArea As Rect = SystemParameters.WorkArea
        Me.Left = WorkingArea.Right - Me.Width
        Me.Top = WorkingArea.Bottom - Me.Height

        NamayeshPosteh(posteh)
        NamayeshTarikh()
        NamayeshBeyt()
        MohasebehMonasebatHa()
        NamayeshShomareshMakoos()

        If My.Settings.SaneyehKhoroojAzPanjrehAbyat > 0 Then
            timerKhorooj.Interval = TimeSpan.FromSeconds(My.Settings.SaneyehKhoroojAzPanjrehAbyat)
            timerKhorooj.Start()
        End If

        Me.Show()
    End Sub

    ''' <summary>
    ''' Closes the window; Closed then reaches the handlers of the tray or the settings page.
    ''' </summary>
    Public Sub Khorooj()
        timerKhorooj.Stop()
        timerCharkhesh.Stop()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The first picture found in the folder becomes the background. A missing folder or picture
    ''' leaves the plain background of the XAML.
    ''' </summary>
    Private Sub NamayeshPosteh(ByVal posteh As String)
        If Directory.Exists(".\PostehAbyat\") = False Then Exit Sub

        If posteh = PostehTasadofy Then
            Dim Postehayemovjood() As String = Directory.GetDirectories(".\PostehAbyat\")
            If Postehayemovjood.Length = 0 Then Exit Sub
            posteh = Path.GetFileName(Postehayemovjood(SubVaFuncEshteraky.RandomSelect(1, Postehayemovjood.Length) - 1))
        End If

        If Directory.Exists(".\PostehAbyat\" & posteh) = False Then Exit Sub

        Dim aks = (From f In Directory.GetFiles(".\PostehAbyat\" & posteh)
                   Where {".png", ".jpg", ".jpeg", ".bmp", ".gif"}.Contains(Path.GetExtension(f).ToLower)).FirstOrDefault
        If aks Is Nothing Then Exit Sub

        ' OnLoad reads the file at once, so the picture is not locked while the window is open.
        Dim bmp As New BitmapImage
        bmp.BeginInit()
        bmp.CacheOption = BitmapCacheOption.OnLoad
        bmp.UriSource = New Uri(Path.GetFullPath(aks))
        bmp.EndInit()

        Dim zamineh As New ImageBrush(bmp)
        zamineh.Stretch = Stretch.UniformToFill
        brdMain.Background = zamineh
    End Sub

    Private Sub NamayeshTarikh()
        txtbTarikh.Text = String.Format("{0} {1} {2} {3}", TaghvimShamsi.GerftanNamRoozHafteh(Now), TaghvimShamsi.Shamsi.GetDayOfMonth(Now),
                                        TaghvimShamsi.NamMahHayShamsi(TaghvimShamsi.Shamsi.GetMonth(Now) - 1), TaghvimShamsi.Shamsi.GetYear(Now))
    End Sub

    ''' <summary>
    ''' A random Item of a random book of KetabHayEntekhaby, picked the way the tray balloon picks
    ''' its excerpt.
    ''' </summary>
    Private Sub NamayeshBeyt()
        If My.Settings.KetabHayEntekhaby Is Nothing OrElse My.Settings.KetabHayEntekhaby.Count = 0 Then
            fdsvBeyt.Document = Nothing
            txtbNamKetab.Text = "لطفا با رفتن به قسمت کتابخانه حداقل یک کتاب را جهت نمایش انتخاب کنید"
            Exit Sub
        End If

        Dim NamLatin As String = My.Settings.KetabHayEntekhaby(SubVaFuncEshteraky.RandomSelect(1, My.Settings.KetabHayEntekhaby.Count) - 1)
        Dim masir As String = ".\KetabKhaneh\" & NamLatin & ".xml"
        If File.Exists(masir) = False Then
            fdsvBeyt.Document = Nothing
            txtbNamKetab.Text = NamLatin
            Exit Sub
        End If

        Dim xmlDocKetab As XDocument = XDocument.Load(masir)
        Dim matn As List(Of String) = TavabeKetab.MatnHayKetab(xmlDocKetab)

        If matn.Count > 0 Then
            Dim flowDoc As System.Windows.Documents.FlowDocument = TavabeKetab.BargozariMatn(matn(SubVaFuncEshteraky.RandomSelect(1, matn.Count) - 1))
            flowDoc.FlowDirection = FlowDirection.RightToLeft
            flowDoc.TextAlignment = TextAlignment.Center
            flowDoc.PagePadding = New Thickness(4)
            fdsvBeyt.Document = flowDoc
        Else
            fdsvBeyt.Document = Nothing
        End If
        txtbNamKetab.Text = TavabeKetab.NamFarsiKetab(xmlDocKetab)

        xmlDocKetab = Nothing
    End Sub

    ''' <summary>
    ''' Titles of today's items in the selected event packs (RokhdadhyEntekhaby): Mah and Rooz are
    ''' matched against today's Shamsi (NoveTaghvim 0), Hijri (1) or Gregorian (2) month and day.
    ''' </summary>
    Private Sub MohasebehMonasebatHa()
        Dim mah() As Integer
        Dim rooz() As Integer
        Using mGhamary As New Ghamary
            mah = {TaghvimShamsi.Shamsi.GetMonth(Now), mGhamary.GetMonth(Now), Now.Month}
            rooz = {TaghvimShamsi.Shamsi.GetDayOfMonth(Now), mGhamary.GetDayOfMonth(Now), Now.Day}
        End Using

        Monasebatha.Clear()
        If My.Settings.RokhdadhyEntekhaby IsNot Nothing Then
            For Each mRokhdadh As String In My.Settings.RokhdadhyEntekhaby
                If File.Exists(".\Rokhdadha\" & mRokhdadh & ".xml") = False Then Continue For

                Dim mRokhdadha As XDocument = XDocument.Load(".\Rokhdadha\" & mRokhdadh & ".xml")
                For Each elm In mRokhdadha...<Item>
                    Dim nove As Integer = CInt(elm.@NoveTaghvim)
                    If nove >= 0 AndAlso nove <= 2 AndAlso CInt(elm.@Mah) = mah(nove) AndAlso CInt(elm.@Rooz) = rooz(nove) Then
                        Monasebatha.Add(elm.@Onvan)
                    End If
                Next
                mRokhdadha = Nothing
            Next
        End If

        If Monasebatha.Count = 0 Then
            txtbMonasebat.Text = "هیچ رخدادی ثبت نشده است ."
            Exit Sub
        End If

        ShomarehMonasebat = 0
        txtbMonasebat.Text = Monasebatha(0)

        If Monasebatha.Count > 1 AndAlso My.Settings.SanyehHayCharkhshMonasebatHa > 0 Then
            timerCharkhesh.Interval = TimeSpan.FromSeconds(My.Settings.SanyehHayCharkhshMonasebatHa)
            timerCharkhesh.Start()
        End If
    End Sub

    ''' <summary>
    ''' Days left until TarikhMiladiPayanShoamreshMakoos, counted by calendar date. Nothing is
    ''' shown when the countdown is off, has no date, or its day has passed.
    ''' </summary>
    Private Sub NamayeshShomareshMakoos()
        If My.Settings.ShomareshMakoosFaal = False OrElse My.Settings.TarikhMiladiPayanShoamreshMakoos = Nothing Then Exit Sub

        Dim payan As Date = My.Settings.TarikhMiladiPayanShoamreshMakoos.Date
        Dim roozMandeh As Integer = (payan - Today).Days
        If roozMandeh < 0 Then Exit Sub

        txtbShomareshMakoos.Text = String.Format("{0} روز مانده تا {1} {2} {3}", roozMandeh, TaghvimShamsi.Shamsi.GetDayOfMonth(payan),
                                                 TaghvimShamsi.NamMahHayShamsi(TaghvimShamsi.Shamsi.GetMonth(payan) - 1), TaghvimShamsi.Shamsi.GetYear(payan))
        txtbShomareshMakoos.Visibility = Visibility.Visible
    End Sub

    Private Sub timerKhorooj_Tick(sender As Object, e As EventArgs) Handles timerKhorooj.Tick
        Khorooj()
    End Sub

    Private Sub timerCharkhesh_Tick(sender As Object, e As EventArgs) Handles timerCharkhesh.Tick
        ShomarehMonasebat = (ShomarehMonasebat + 1) Mod Monasebatha.Count
        txtbMonasebat.Text = Monasebatha(ShomarehMonasebat)
    End Sub

    Private Sub Abyat_MouseEnter(sender As Object, e As MouseEventArgs) Handles Me.MouseEnter
        timerKhorooj.Stop()
    End Sub

    Private Sub Abyat_MouseLeave(sender As Object, e As MouseEventArgs) Handles Me.MouseLeave
        If My.Settings.SaneyehKhoroojAzPanjrehAbyat > 0 Then timerKhorooj.Start()
    End Sub

    ''' <summary>
    ''' The borderless window is moved by dragging any free part of it.
    ''' </summary>
    Private Sub Abyat_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub btnBastan_Click(sender As Object, e As RoutedEventArgs) Handles btnBastan.Click
        Khorooj()
    End Sub

    Private Sub btnBeytDigar_Click(sender As Object, e As RoutedEventArgs) Handles btnBeytDigar.Click
        NamayeshBeyt()
    End Sub

    ''' <summary>
    ''' Closing by any way stops both timers, so a closed window is not kept alive by them.
    ''' </summary>
    Private Sub Abyat_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        timerKhorooj.Stop()
        timerCharkhesh.Stop()
    End Sub
End Class
