Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Xml.Linq

''' <summary>
''' The event browser: lists the selected packs' events (My.Settings.RokhdadhyEntekhaby) of one
''' Shamsi month, day by day, and shows the chosen one's title, picture, text and further reading.
''' </summary>
Partial Public Class MoroorgarRokhdad

    ''' <summary>
    ''' The Shamsi year and month listed; they start at the current month.
    ''' </summary>
    Private Sal As Integer = TaghvimShamsi.SalJary
    Private Mah As Integer = TaghvimShamsi.MahJary

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        NamayeshMah()
    End Sub

    ''' <summary>
    ''' Fills the list with every day's events of the shown month, each titled with its Shamsi day
    ''' and month (e.g. "1 فروردین - عید نوروز"); Hijri and Gregorian events appear on the Shamsi
    ''' day they fall on this year.
    ''' </summary>
    Private Sub NamayeshMah()
        txtbMah.Text = String.Format("{0} {1}", TaghvimShamsi.NamMahHayShamsi(Mah - 1), Sal)
        Dim mNamayesh As New NamayeshRokhdad
        For r As Integer = 1 To TaghvimShamsi.Shamsi.GetDaysInMonth(Sal, Mah)
            For Each mRokhdad As ItemRokhdad In Rokhdad.RokhdadhayRooz(My.Settings.RokhdadhyEntekhaby, DateConvertor.ShamsiToMiladi(Sal, Mah, r))
                mNamayesh.Add(New ItemNamyeshRokhdad(String.Format("{0} {1} - {2}", r, TaghvimShamsi.NamMahHayShamsi(Mah - 1), mRokhdad.Onvan),
                                                     mRokhdad.NamFileXMLRokhdad & ":" & mRokhdad.ID, NamayeshRokhdad.KhandanAks(mRokhdad.Aks)))
            Next
        Next
        lstRokhdadha.ItemsSource = mNamayesh
        ' Selecting the first event shows it; an empty month clears the text side instead.
        If mNamayesh.Count > 0 Then
            lstRokhdadha.SelectedIndex = 0
        Else
            NamayeshRokhdadEntekhaby(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Shows the event the list item's Tag ("pack:ID") names; Nothing clears the text side.
    ''' </summary>
    Private Sub NamayeshRokhdadEntekhaby(ByVal mItem As ItemNamyeshRokhdad)
        Dim elm As XElement = Nothing
        If mItem IsNot Nothing Then elm = Rokhdad.YaftanItem(mItem.Tag)
        If elm Is Nothing Then
            txtbOnvan.Text = "هیچ رخدادی در این ماه ثبت نشده است ."
            imgAks.Source = Nothing
            fdrMatn.Document = Nothing
            txtbBishtar.Visibility = Visibility.Collapsed
            Exit Sub
        End If

        txtbOnvan.Text = elm.@Onvan
        imgAks.Source = mItem.Aks
        Dim mMatn As New FlowDocument(New Paragraph(New Run(elm.@Matn)))
        mMatn.FlowDirection = FlowDirection.RightToLeft
        fdrMatn.Document = mMatn
        txtbBishtar.Tag = elm.@Link
        If String.IsNullOrEmpty(elm.@Link) Then
            txtbBishtar.Visibility = Visibility.Collapsed
        Else
            txtbBishtar.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub lstRokhdadha_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles lstRokhdadha.SelectionChanged
        ' A new month's list raises this with no selection before the first item is selected.
        If lstRokhdadha.SelectedItem IsNot Nothing Then NamayeshRokhdadEntekhaby(CType(lstRokhdadha.SelectedItem, ItemNamyeshRokhdad))
    End Sub

    Private Sub btnMahGhabl_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnMahGhabl.Click
        ' The month before month 1 is month 12 of the year before.
        Mah -= 1
        If Mah = 0 Then
            Mah = 12
            Sal -= 1
        End If
        NamayeshMah()
    End Sub

    Private Sub btnMahBad_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnMahBad.Click
        Mah += 1
        If Mah = 13 Then
            Mah = 1
            Sal += 1
        End If
        NamayeshMah()
    End Sub

    Private Sub btnMahJary_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnMahJary.Click
        Sal = TaghvimShamsi.SalJary
        Mah = TaghvimShamsi.MahJary
        NamayeshMah()
    End Sub

    Private Sub txtbBishtar_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles txtbBishtar.MouseDown
        Process.Start(CStr(txtbBishtar.Tag))
    End Sub

    Private Sub txtbBishtar_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBishtar.MouseEnter
        txtbBishtar.TextDecorations = TextDecorations.Underline
    End Sub

    Private Sub txtbBishtar_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtbBishtar.MouseLeave
        txtbBishtar.TextDecorations = Nothing
    End Sub
End Class
