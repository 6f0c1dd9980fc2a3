' A WPF dialog that edits a list of recurring holidays, each a day and month in one of three
' calendars: solar Hijri, lunar Hijri or Gregorian. The holidays are stored in three string
' collections in the application settings, with entries written as "day/monthNumber". On opening,
' those entries are turned into rows of the shared list dt, which the grid shows. The add and
' delete buttons change dt and call Items.Refresh. OK clears all three settings collections,
' rebuilds them from dt and saves them.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class TatyliHa
    Inherits Window

    ''' <summary>
    ''' The grid's data source. A plain List raises no change notifications, so every change to it
    ''' is followed by dtTatyli.Items.Refresh.
    ''' </summary>
    Dim dt As New List(Of ItemTatyliHa)
#Region "Taba be taxir darhamande Ha"
    ''' <summary>
    ''' The month combo holds the solar names first, then the lunar names, then the Gregorian names.
    ''' btnAfzoodan_Click relies on that order by reading SelectedIndex ranges. The day combo offers
    ''' 1 to 31 for every month.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        For Each item In TaghvimShamsi.NamMahHayShamsi
            cmbMah.Items.Add(item)
        Next
        For Each item In DateConvertor.NamMahHayHijri
            cmbMah.Items.Add(item)
        Next
        For Each item In DateConvertor.NamMahHayMiladi
            cmbMah.Items.Add(item)
        Next
        For I As Integer = 1 To 31
            cmbRooz.Items.Add(I)

        Next
        ' Only the Gregorian collection is created here when missing. A missing solar or lunar
        ' collection makes its loop in GerftanTatyliHa throw, and the Catch there absorbs it.
        If IsNothing(My.Settings.TarikhTatyliMiladi) Then
            My.Settings.TarikhTatyliMiladi = New System.Collections.Specialized.StringCollection
        End If
        GerftanTatyliHa()
    End Sub

    ''' <summary>
    ''' Each calendar is loaded in its own Try. A bad entry stops the rest of that calendar's
    ''' entries, but rows already added and the other calendars are kept.
    ''' </summary>
    Private Sub GerftanTatyliHa()
        Dim TatylItem As ItemTatyliHa
        Try
            For Each name As String In My.Settings.TarikhTatyliShamsi
                Dim sp() As String = Split(name, "/")
                TatylItem = New ItemTatyliHa
                With TatylItem
                    .Rooz = sp(0)
                    ' The stored month is 1-based. For example, "15/3" gives Rooz "15" and the
                    ' third solar month name; the string "3" is converted to a number for the
                    ' subtraction.
                    .Mah = TaghvimShamsi.NamMahHayShamsi(sp(1) - 1)
                    .NoveTaghvim = "هجری خورشیدی"
                End With
                sp = Nothing
                dt.Add(TatylItem)
            Next
        Catch ex As Exception

        End Try
        Try
            For Each name As String In My.Settings.TarikhTatyliHijri
                Dim sp() As String = Split(name, "/")
                TatylItem = New ItemTatyliHa
                With TatylItem
                    .Rooz = sp(0)
                    .Mah = DateConvertor.NamMahHayHijri(sp(1) - 1)
                    .NoveTaghvim = "هجری قمری"
                End With
                sp = Nothing
                dt.Add(TatylItem)
            Next
        Catch ex As Exception

        End Try
        Try
            For Each name As String In My.Settings.TarikhTatyliMiladi
                Dim sp() As String = Split(name, "/")
                TatylItem = New ItemTatyliHa
                With TatylItem
                    .Rooz = sp(0)
                    .Mah = DateConvertor.NamMahHayMiladi(sp(1) - 1)
                    .NoveTaghvim = "میلادی"
                End With
                sp = Nothing
                dt.Add(TatylItem)
            Next
        Catch ex As Exception

        End Try
        dtTatyli.DataContext = dt
    End Sub
    ''' <summary>
    ''' Each collection is cleared and rebuilt from dt, so deletions made in the grid reach the
    ''' settings.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Me.DialogResult = True
        Dim NamMahHa As String()
        Try
            My.Settings.TarikhTatyliHijri.Clear()
        Catch ex As Exception

        End Try
        Try
            My.Settings.TarikhTatyliMiladi.Clear()
        Catch ex As Exception

        End Try
        Try
            My.Settings.TarikhTatyliShamsi.Clear()
        Catch ex As Exception

        End Try
        For Each item In dt
            Select Case item.NoveTaghvim
                Case "هجری خورشیدی"
                    NamMahHa = TaghvimShamsi.NamMahHayShamsi
                    ' The month name is turned back into a 1-based number by its position in the
                    ' name array, matching the format GerftanTatyliHa reads. A name that is not
                    ' found gives IndexOf -1, so the number written is 0.
                    My.Settings.TarikhTatyliShamsi.Add(String.Format("{0}/{1}", item.Rooz, NamMahHa.ToList.IndexOf(item.Mah) + 1))

                Case "هجری قمری"
                    NamMahHa = DateConvertor.NamMahHayHijri
                    My.Settings.TarikhTatyliHijri.Add(String.Format("{0}/{1}", item.Rooz, NamMahHa.ToList.IndexOf(item.Mah) + 1))
                Case "میلادی"
                    NamMahHa = DateConvertor.NamMahHayMiladi
                    My.Settings.TarikhTatyliMiladi.Add(String.Format("{0}/{1}", item.Rooz, NamMahHa.ToList.IndexOf(item.Mah) + 1))

            End Select

        Next
        ' Saving happens only here, so the settings file is written only when OK is pressed.
        My.Settings.Save()
        NamMahHa = Nothing
    End Sub

    Private Sub btnLaghv_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnLaghv.Click
        Me.DialogResult = False
    End Sub
#End Region


    ''' <summary>
    ''' When no row is selected, IndexOf(Nothing) returns -1 and RemoveAt throws. The empty Catch
    ''' absorbs this, so nothing changes.
    ''' </summary>
    Private Sub btnHazf_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnHazf.Click
        Try
            Dim dg = New ItemTatyliHa
            dg = dtTatyli.SelectedItem
            dt.RemoveAt(dt.IndexOf(dg))
            dtTatyli.Items.Refresh()
            dg = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnAfzoodan_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAfzoodan.Click
        If cmbMah.SelectedIndex < 0 Then Return
        If cmbRooz.SelectedIndex < 0 Then Return
        Dim inew = New ItemTatyliHa
        inew.Mah = cmbMah.Text
        inew.Rooz = cmbRooz.Text
        Dim f As String() = Nothing
        Dim isAdded As Boolean = False
        ' The calendar comes from the combo position: indexes 0 to 11 are solar and 12 to 23 are
        ' lunar. For example, SelectedIndex 14 takes the lunar branch, and if the lunar names are
        ' distinct its month number is 3.
        If cmbMah.SelectedIndex <= 11 Then
            inew.NoveTaghvim = "هجری خورشیدی"
            f = TaghvimShamsi.NamMahHayShamsi
            ' Duplicates are checked twice. Find looks for a row with the same calendar, month and
            ' day, and the settings collection is checked for the same "day/month" string. The
            ' item is added only if both checks miss.
            Dim g = dt.Find(Function(t) t.Mah = inew.Mah AndAlso t.NoveTaghvim = inew.NoveTaghvim AndAlso t.Rooz = inew.Rooz)
            If g Is Nothing Then
                Try
                    isAdded = My.Settings.TarikhTatyliShamsi IsNot Nothing AndAlso My.Settings.TarikhTatyliShamsi.Contains(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                    If isAdded = False Then
                        If IsNothing(My.Settings.TarikhTatyliShamsi) Then
                            My.Settings.TarikhTatyliShamsi = New System.Collections.Specialized.StringCollection
                        End If
                        ' The new entry goes into the in-memory settings collection at once, and
                        ' the row is also added to dt. OK later rebuilds that collection from dt
                        ' anyway.
                        My.Settings.TarikhTatyliShamsi.Add(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                        dt.Add(inew)
                        dtTatyli.Items.Refresh()
                    End If

                Catch ex As Exception

                End Try
            End If
        ElseIf cmbMah.SelectedIndex <= 23 Then
            inew.NoveTaghvim = "هجری قمری"
            f = DateConvertor.NamMahHayHijri
            Dim g = dt.Find(Function(t) t.Mah = inew.Mah AndAlso t.NoveTaghvim = inew.NoveTaghvim AndAlso t.Rooz = inew.Rooz)
            If g Is Nothing Then
                Try
                    isAdded = My.Settings.TarikhTatyliHijri IsNot Nothing AndAlso My.Settings.TarikhTatyliHijri.Contains(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                    If isAdded = False Then
                        If IsNothing(My.Settings.TarikhTatyliHijri) Then
                            My.Settings.TarikhTatyliHijri = New System.Collections.Specialized.StringCollection
                        End If
                        My.Settings.TarikhTatyliHijri.Add(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                        dt.Add(inew)
                        dtTatyli.Items.Refresh()
                    End If

                Catch ex As Exception

                End Try
            End If
        Else
            f = DateConvertor.NamMahHayMiladi
            inew.NoveTaghvim = "میلادی"
            Dim g = dt.Find(Function(t) t.Mah = inew.Mah AndAlso t.NoveTaghvim = inew.NoveTaghvim AndAlso t.Rooz = inew.Rooz)
            If g Is Nothing Then
                Try
                    isAdded = My.Settings.TarikhTatyliMiladi IsNot Nothing AndAlso My.Settings.TarikhTatyliMiladi.Contains(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                    If isAdded = False Then
                        If IsNothing(My.Settings.TarikhTatyliMiladi) Then
                            My.Settings.TarikhTatyliMiladi = New System.Collections.Specialized.StringCollection
                        End If
                        My.Settings.TarikhTatyliMiladi.Add(String.Format("{0}/{1}", cmbRooz.Text, f.ToList.IndexOf(cmbMah.Text) + 1))
                        dt.Add(inew)
                        dtTatyli.Items.Refresh()
                    End If

                Catch ex As Exception

                End Try
            End If
        End If
        f = Nothing
        isAdded = False
        inew = Nothing
    End Sub
End Class

''' <summary>
''' One grid row. NoveTaghvim holds the calendar label, which OK matches exactly. Rooz and Mah hold
''' the day and the month name as text.
''' </summary>
Public Class ItemTatyliHa
    Public Property NoveTaghvim As String
    Public Property Rooz As String
    Public Property Mah As String
End Class
