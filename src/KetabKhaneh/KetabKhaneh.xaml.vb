Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The shelf: one row for every book in .\KetabKhaneh\. The check box adds the book to
''' KetabHayEntekhaby or removes it, and the button opens the book.
''' </summary>
Public Class KetabKhaneh
    Public Event BoroBeMoroorKetab(ByVal NamLatin As String)

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GerftanKetabHa()
    End Sub

    ''' <summary>
    ''' The file name is the NamLatin; the row shows the Info's NamFarsi. A book that cannot be read
    ''' is left off the shelf.
    ''' </summary>
    Private Sub GerftanKetabHa()
        stpKetabHa.Children.Clear()

        If Directory.Exists(".\KetabKhaneh\") = False Then Exit Sub

        For Each f In Directory.GetFiles(".\KetabKhaneh\", "*.xml")
            Dim NamLatin As String = Path.GetFileNameWithoutExtension(f)
            Dim NamFarsi As String

            Try
                NamFarsi = TavabeKetab.NamFarsiKetab(XDocument.Load(f))
            Catch ex As Exception
                Continue For
            End Try

            Dim chEntekhab As New CheckBox
            chEntekhab.Tag = NamLatin
            chEntekhab.VerticalAlignment = VerticalAlignment.Center
            chEntekhab.IsChecked = My.Settings.KetabHayEntekhaby IsNot Nothing AndAlso My.Settings.KetabHayEntekhaby.Contains(NamLatin)
            AddHandler chEntekhab.Click, AddressOf chEntekhab_Click

            Dim txtbNam As New TextBlock
            txtbNam.Text = If(String.IsNullOrEmpty(NamFarsi), NamLatin, NamFarsi)
            txtbNam.VerticalAlignment = VerticalAlignment.Center
            txtbNam.Margin = New Thickness(6, 0, 6, 0)
            txtbNam.MinWidth = 220

            Dim btnMoroor As New Button
            btnMoroor.Content = "مرور کتاب"
            btnMoroor.Tag = NamLatin
            btnMoroor.Padding = New Thickness(6, 2, 6, 2)
            AddHandler btnMoroor.Click, AddressOf btnMoroor_Click

            Dim stpRadif As New StackPanel
            stpRadif.Orientation = Orientation.Horizontal
            stpRadif.Margin = New Thickness(2)
            stpRadif.Children.Add(chEntekhab)
            stpRadif.Children.Add(txtbNam)
            stpRadif.Children.Add(btnMoroor)

            stpKetabHa.Children.Add(stpRadif)
        Next
    End Sub

    ''' <summary>
    ''' The choice is saved at once. The tray balloon and the book desk read the list afresh each
    ''' time they show an excerpt.
    ''' </summary>
    Private Sub chEntekhab_Click(sender As Object, e As RoutedEventArgs)
        Dim NamLatin As String = CStr(CType(sender, CheckBox).Tag)

        If My.Settings.KetabHayEntekhaby Is Nothing Then
            My.Settings.KetabHayEntekhaby = New Specialized.StringCollection
        End If

        If CType(sender, CheckBox).IsChecked = True Then
            If My.Settings.KetabHayEntekhaby.Contains(NamLatin) = False Then My.Settings.KetabHayEntekhaby.Add(NamLatin)
        Else
            My.Settings.KetabHayEntekhaby.Remove(NamLatin)
        End If

        My.Settings.Save()
    End Sub

    Private Sub btnMoroor_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent BoroBeMoroorKetab(CStr(CType(sender, Button).Tag))
    End Sub
End Class
