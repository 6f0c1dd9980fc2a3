' Acts as the navigation hub for a single frame. Toggle and button handlers, and handlers for
' events raised by the hosted pages, call _mainFrame.Navigate with a relative page URI and
' sometimes a value. When navigation finishes, _mainFrame_Navigated matches the new page by a
' substring of its ToString, hands that value (e.ExtraData) to the page's setup member, subscribes
' to the page's events and checks the matching toggle. Checking a toggle raises its Checked
' handler, which navigates again, so SabtPayam.Tag is used as a flag to suppress that for one page
' pair. F1 opens a help topic chosen by the same substring test.
Imports System.Windows
Imports System.Windows.Input
Imports SubVaFuncEshteraky

Public Class MainWindow

    ''' <summary>
    ''' Runs after every completed navigation. Each branch tests Contains on the page's type name,
    ''' so branch order decides which page matches when one name contains another.
    ''' </summary>
    Private Sub _mainFrame_Navigated(sender As System.Object, e As System.Windows.Navigation.NavigationEventArgs) Handles _mainFrame.Navigated

        ' The toggle is shown while either setting is True. When both are False it is unchecked
        ' before being collapsed, so it is never left checked while hidden.
        If My.Settings.NiazBeHamgamSazi Or My.Settings.NiazBeHamgamSaziGoogleCalendar Then
            HamahangSazi.Visibility = Visibility.Visible
        Else
            HamahangSazi.IsChecked = False
            HamahangSazi.Visibility = Visibility.Collapsed
        End If

        ' ExtraData is Nothing when a toggle or button navigated without a value, so the page is
        ' set up for Now. Otherwise it is the Date passed by BoroBeRoozaneh or
        ' BoroBeRoozanehAzSalaneh.
        If e.Content.ToString.Contains("TaghvimRoozaneh") Then
            If IsNothing(e.ExtraData) Then
                CType(e.Content, TaghvimRoozaneh).AmadehSazi(Now)
            Else
                CType(e.Content, TaghvimRoozaneh).AmadehSazi(e.ExtraData)
            End If
            ' Handlers are added to the page instance that was just loaded, so this page's
            ' requests come back here as new Navigate calls.
            AddHandler CType(e.Content, TaghvimRoozaneh).BoroBeTaghvimMahaneh, AddressOf BoroBeTaghvimMahaneh
            AddHandler CType(e.Content, TaghvimRoozaneh).BoroBeTaghvimSalaneh, AddressOf BoroBeSalanehAzRoozaneh
            AddHandler CType(e.Content, TaghvimRoozaneh).YadavariClickShod, AddressOf DarkhastVirayeshYadavari
            AddHandler CType(e.Content, TaghvimRoozaneh).RoozClickShod, AddressOf DarkhastIjadYadavari

            CType(e.Content, TaghvimRoozaneh).btnBaady.Focus()

            SafhehAsli.IsChecked = True

        ElseIf e.Content.ToString.Contains("TaghvimMahaneh") Then
            ' With no ExtraData, the page gets -1 for all three arguments.
            If IsNothing(e.ExtraData) Then
                CType(e.Content, TaghvimMahaneh).AmadehSaziRoozha(-1, -1, -1)
            Else
                ' ExtraData is the "first:second" string built by BoroBeTaghvimMahaneh*. For
                ' example, 7 and 3 arrive as "7:3", split into "7" and "3", and are passed with 1
                ' as the third argument. The strings are converted implicitly to the parameter
                ' types.
                Dim a() As String = Split(e.ExtraData, ":")
                CType(e.Content, TaghvimMahaneh).AmadehSaziRoozha(a(0), a(1), 1)
            End If
            CType(e.Content, TaghvimMahaneh).Margin = New Thickness(-2, 0, 0, 0)
            AddHandler CType(e.Content, TaghvimMahaneh).BoroBeRoozaneh, AddressOf BoroBeRoozaneh
            AddHandler CType(e.Content, TaghvimMahaneh).BoroBeTaghvimSalaneh, AddressOf BoroBeSalanehAzMahaneh
            AddHandler CType(e.Content, TaghvimMahaneh).YadavariClickShod, AddressOf DarkhastVirayeshYadavari
            AddHandler CType(e.Content, TaghvimMahaneh).RoozClickShod, AddressOf DarkhastIjadYadavari

            CType(e.Content, TaghvimMahaneh).btnMahBady.Focus()

            SafhehAsli.IsChecked = True

        ElseIf e.Content.ToString.Contains("TaghvimSalaneh") Then
            ' ExtraData, when present, is the Integer passed by BoroBeSalanehAzMahaneh or
            ' BoroBeSalanehAzRoozaneh.
            If IsNothing(e.ExtraData) Then
                CType(e.Content, TaghvimSalaneh).SalEntekhaby = TaghvimShamsi.SalJary
            Else
                CType(e.Content, TaghvimSalaneh).SalEntekhaby = e.ExtraData
            End If

            AddHandler CType(e.Content, TaghvimSalaneh).BoroBeRoozaneh, AddressOf BoroBeRoozanehAzSalaneh
            AddHandler CType(e.Content, TaghvimSalaneh).BoroBeTaghvimMahaneh, AddressOf BoroBeTaghvimMahanehAzSalaneh

            CType(e.Content, TaghvimSalaneh).btnSalBady.Focus()

            SafhehAsli.IsChecked = True

        ElseIf e.Content.ToString.Contains("SabtBarnamehKari") Then
            ' The type of ExtraData selects the mode. A Date comes from DarkhastIjadYadavari and
            ' calls IjadYadavariJadid. Anything else, such as the Guid from
            ' DarkhastVirayeshYadavari, calls VirayeshYadavari. Nothing leaves the page as loaded.
            If IsNothing(e.ExtraData) Then
            Else
                If TypeOf (e.ExtraData) Is Date Then
                    CType(e.Content, SabtBarnamehKari).IjadYadavariJadid(e.ExtraData)
                Else
                    CType(e.Content, SabtBarnamehKari).VirayeshYadavari(e.ExtraData)
                End If
            End If
            AddHandler CType(e.Content, SabtBarnamehKari).BoroBeModireyatYadavri, AddressOf BoroBeModireyatYadavri

            ' As below: the page is already shown, so the check must not navigate to a blank form.
            SabtPayam.Tag = "SabtBarnamehKari"
            SabtPayam.IsChecked = True
            ' Tag is cleared right after, so that a later user check of SabtPayam navigates as
            ' usual.
            SabtPayam.Tag = Nothing

        ElseIf e.Content.ToString.Contains("ModireyatYadavariHa") Then
            AddHandler CType(e.Content, ModireyatYadavariHa).BazgashtBeSabtPayamHa, AddressOf BoroBeSabtYadavari
            AddHandler CType(e.Content, ModireyatYadavariHa).DarkhastVirayeshYadavari, AddressOf DarkhastVirayeshYadavari

            ' SabtPayam_Checked navigates only while Tag is Nothing. Setting Tag first keeps this
            ' page from being replaced by SabtBarnamehKari when the toggle becomes checked.
            SabtPayam.Tag = "ModireyatYadavariHa"
            SabtPayam.IsChecked = True
            SabtPayam.Tag = Nothing

        ElseIf e.Content.ToString.Contains("KetabKhaneh") Then
            If IsNothing(e.ExtraData) Then
            Else
            End If
            AddHandler CType(e.Content, KetabKhaneh).BoroBeMoroorKetab, AddressOf BoroBeMoroorKetab
            KetabKhaneh.IsChecked = True

        ElseIf e.Content.ToString.Contains("MoroorKetab") Then
            If IsNothing(e.ExtraData) Then
            Else
                ' ExtraData here is the string passed by BoroBeMoroorKetab.
                CType(e.Content, MoroorKetab).Ketab = e.ExtraData
            End If
            AddHandler CType(e.Content, MoroorKetab).BoroBeKetabKhaneh, AddressOf BoroBeKetabKhaneh

            CType(e.Content, MoroorKetab).fdrKetab.Focus()
            KetabKhaneh.IsChecked = True

        ElseIf e.Content.ToString.Contains("Daftar_e_Telephone") Then
            If IsNothing(e.ExtraData) Then
            Else
            End If
            DaftarTelephone.IsChecked = True

        ElseIf e.Content.ToString.Contains("Abzar") Then
            If IsNothing(e.ExtraData) Then
            Else
            End If
            Abzar.IsChecked = True

        ElseIf e.Content.ToString.Contains("Tanzimat") Then
            If IsNothing(e.ExtraData) Then
            Else
            End If
            Tanzimat.IsChecked = True

        ElseIf e.Content.ToString.Contains("Darbareh") Then
            If IsNothing(e.ExtraData) Then
            Else
            End If
            Darbareh.IsChecked = True

        End If

        ' Called after every navigation, including pages that matched no branch.
        TaghirZaban(True)

    End Sub

    ''' <summary>
    ''' Each helper below is a page-event handler. Its second Navigate argument reaches
    ''' _mainFrame_Navigated as e.ExtraData.
    ''' </summary>
    Private Sub BoroBeRoozanehAzSalaneh(mDate As Date)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimRoozaneh\TaghvimRoozaneh.xaml", UriKind.RelativeOrAbsolute), mDate)
    End Sub

    ''' <summary>
    ''' The parameters are untyped, and &amp; joins them into the "first:second" form that the
    ''' TaghvimMahaneh branch splits on ':'.
    ''' </summary>
    Private Sub BoroBeTaghvimMahanehAzSalaneh(SalEntekhaby, MahEntekhaby)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimMahaneh\TaghvimMahaneh.xaml", UriKind.RelativeOrAbsolute), SalEntekhaby & ":" & MahEntekhaby)
    End Sub


    Private Sub BoroBeRoozaneh(mDate As Date)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimRoozaneh\TaghvimRoozaneh.xaml", UriKind.RelativeOrAbsolute), mDate)
    End Sub

    Private Sub BoroBeSalanehAzMahaneh(s As Integer)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimSalaneh\TaghvimSalaneh.xaml", UriKind.RelativeOrAbsolute), s)
    End Sub


    Private Sub BoroBeTaghvimMahaneh(SalEntekhaby, MahEntekhaby)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimMahaneh\TaghvimMahaneh.xaml", UriKind.RelativeOrAbsolute), SalEntekhaby & ":" & MahEntekhaby)
    End Sub

    Private Sub BoroBeSalanehAzRoozaneh(s As Integer)
        _mainFrame.Navigate(New Uri("Taghvim\TaghvimSalaneh\TaghvimSalaneh.xaml", UriKind.RelativeOrAbsolute), s)
    End Sub

    ''' <summary>
    ''' Both requests target the same page. The Guid from this method or the Date from the next one
    ''' picks edit or create in _mainFrame_Navigated.
    ''' </summary>
    Private Sub DarkhastVirayeshYadavari(ID As Guid)
        _mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.RelativeOrAbsolute), ID)
    End Sub
    Private Sub DarkhastIjadYadavari(mDate As Date)
        _mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.RelativeOrAbsolute), mDate)
    End Sub

    Private Sub BoroBeMoroorKetab(NamLatin As String)
        _mainFrame.Navigate(New Uri("KetabKhaneh\MoroorKetab.xaml", UriKind.RelativeOrAbsolute), NamLatin)
    End Sub
    ''' <summary>
    ''' No value is passed, so the KetabKhaneh branch gets no ExtraData.
    ''' </summary>
    Private Sub BoroBeKetabKhaneh()
        _mainFrame.Navigate(New Uri("KetabKhaneh\KetabKhaneh.xaml", UriKind.RelativeOrAbsolute))
    End Sub
    Private Sub BoroBeSabtYadavari()
        _mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.Relative))
    End Sub

    Private Sub BoroBeModireyatYadavri()
        _mainFrame.Navigate(New Uri("Yadavariha\ModireyatYadavariHa.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Handles Click rather than Checked, so it navigates on every press, even when the toggle is
    ''' already checked. Any setting value other than "TaghvimMahaneh" opens TaghvimRoozaneh.
    ''' </summary>
    Private Sub SafhehAsli_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles SafhehAsli.Click
        If My.Settings.TaghvimPishFrazKhaneh = "TaghvimMahaneh" Then
            _mainFrame.Navigate(New Uri("Taghvim\TaghvimMahaneh\TaghvimMahaneh.xaml", UriKind.Relative))
        Else
            _mainFrame.Navigate(New Uri("Taghvim\TaghvimRoozaneh\TaghvimRoozaneh.xaml", UriKind.Relative))
        End If
    End Sub

    ''' <summary>
    ''' Checked fires only when IsChecked changes to True, so this navigates only when the toggle
    ''' was previously unchecked.
    ''' </summary>
    Private Sub KetabKhaneh_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles KetabKhaneh.Checked
        _mainFrame.Navigate(New Uri("KetabKhaneh\KetabKhaneh.xaml", UriKind.Relative))
    End Sub
    ''' <summary>
    ''' Covers the case Checked cannot: the toggle is already checked because MoroorKetab is shown
    ''' (its branch checks KetabKhaneh), and a press returns to the list page.
    ''' </summary>
    Private Sub KetabKhaneh_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles KetabKhaneh.Click
        If _mainFrame.Content.ToString.Contains("MoroorKetab") Then
            _mainFrame.Navigate(New Uri("KetabKhaneh\KetabKhaneh.xaml", UriKind.Relative))
        End If
    End Sub

    Private Sub DaftarTelephone_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles DaftarTelephone.Checked
        _mainFrame.Navigate(New Uri("DaftarTelephone\Daftar-e-Telephone.xaml", UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Skips navigating when _mainFrame_Navigated set Tag before checking the toggle for a page
    ''' that is already shown.
    ''' </summary>
    Private Sub SabtPayam_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles SabtPayam.Checked
        If IsNothing(SabtPayam.Tag) Then
            _mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.Relative))
        End If
    End Sub
    ''' <summary>
    ''' As with KetabKhaneh_Click, a press while ModireyatYadavariHa is shown (SabtPayam already
    ''' checked) goes back to SabtBarnamehKari.
    ''' </summary>
    Private Sub SabtPayam_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles SabtPayam.Click
        If _mainFrame.Content.ToString.Contains("ModireyatYadavariHa") Then
            _mainFrame.Navigate(New Uri("Yadavariha\SabtBarnamehKari.xaml", UriKind.Relative))
        End If
    End Sub

    Private Sub Abzar_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Abzar.Checked
        _mainFrame.Navigate(New Uri("Abzar\Abzar.xaml", UriKind.Relative))
    End Sub

    Private Sub Tanzimat_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Tanzimat.Checked
        _mainFrame.Navigate(New Uri("Tanzimat\Tanzimat.xaml", UriKind.Relative))
    End Sub
    ''' <summary>
    ''' Handles Click, so every press navigates again, even when Darbareh is already checked.
    ''' </summary>
    Private Sub Darbareh_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Darbareh.Click
        _mainFrame.Navigate(New Uri("Darbareh\Darbareh.xaml", UriKind.RelativeOrAbsolute))
    End Sub

    ''' <summary>
    ''' Returns early when any open window's ToString contains "HamahangSaziSMS", so a second dialog
    ''' is not opened.
    ''' </summary>
    Private Sub HamahangSazi_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles HamahangSazi.Checked
        For Each pnjere As Window In System.Windows.Application.Current.Windows
            If pnjere.ToString.Contains("HamahangSaziSMS") Then
                Exit Sub
            End If
        Next
        Dim a As New HamahangSaziSMS
        a.Owner = Parent
        ' ShowDialog returns a nullable Boolean, and only True clears and saves NiazBeHamgamSazi.
        ' The toggle can reappear on the next navigation if NiazBeHamgamSaziGoogleCalendar is
        ' still True.
        If a.ShowDialog = True Then
            My.Settings.NiazBeHamgamSazi = False
            My.Settings.Save()
            HamahangSazi.Visibility = Visibility.Collapsed
        End If
        ' Unchecked whatever the result, so a later click raises Checked and reopens the dialog.
        HamahangSazi.IsChecked = False

    End Sub

    ''' <summary>
    ''' Handled at the preview stage on the frame, so F1 is seen before the hosted page's own
    ''' handlers.
    ''' </summary>
    Private Sub _mainFrame_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles _mainFrame.PreviewKeyDown
        If e.Key = Key.F1 Then
            ' The topic comes from the same substring test as _mainFrame_Navigated. Pages with no
            ' branch here, such as Abzar and Darbareh, open no help.
            If _mainFrame.Content.ToString.Contains("TaghvimMahaneh") Then
                AvardanHelp("Topic_TaghvimMahaneh.htm")
            ElseIf _mainFrame.Content.ToString.Contains("TaghvimRoozaneh") Then
                AvardanHelp("Topic_TaghvimRoozaneh.htm")
            ElseIf _mainFrame.Content.ToString.Contains("TaghvimSalaneh") Then
                AvardanHelp("Topic_TaghvimSalaneh.htm")
            ElseIf _mainFrame.Content.ToString.Contains("SabtBarnamehKari") Then
                AvardanHelp("Topic_SabtYadavri.htm")
            ElseIf _mainFrame.Content.ToString.Contains("ModireyatYadavariHa") Then
                AvardanHelp("Topic_ModireyatYadavri.htm")
            ElseIf _mainFrame.Content.ToString.Contains("KetabKhaneh") Then
                AvardanHelp("Topic_KetabKhaneh.htm")
            ElseIf _mainFrame.Content.ToString.Contains("MoroorKetab") Then
                AvardanHelp("Topic_MororKetab.htm")
            ElseIf _mainFrame.Content.ToString.Contains("Daftar_e_Telephone") Then
                AvardanHelp("Topic_DaftarTelephone.htm")
            ElseIf _mainFrame.Content.ToString.Contains("Tanzimat") Then
                AvardanHelp("Topic_Tanzimat.htm")
            End If
        End If
    End Sub


End Class
