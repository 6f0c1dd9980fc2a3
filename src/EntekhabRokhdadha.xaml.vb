' Lists the XML files in a Rokhdadha folder in a grid, lets the user tick some, and saves the
' ticked Latin names to user settings. AmadehSazi runs once from the constructor: it reads each
' file's Info attributes into EntekhabRokhdadItem objects and binds that list to the grid. OK
' rebuilds the saved selection from each item's check flag and closes the dialog; cancel closes it
' without saving.
Imports System.Xml
Imports System.Xml.Linq
Imports System.Collections.Generic
Imports System
Imports System.Windows
Imports System.Collections.ObjectModel
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents

Public Class EntekhabRokhdadHa
    ''' <summary>
    ''' Shared by AmadehSazi, which fills it, and btnOK_Click, which reads the check flags the grid
    ''' has edited.
    ''' </summary>
    Private dt = New List(Of EntekhabRokhdadItem)

    Public Sub New()
        InitializeComponent()
        AmadehSazi()
    End Sub

    Private Sub AmadehSazi()
        ' This relative path resolves against the working folder, which the start sets to the
        ' program's folder, and subfolders are not searched.
        Dim fa As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(".\Rokhdadha\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
        If fa Is Nothing Or fa.Count < 1 Then
            dt.Clear()
        Else
            ' When no files are found, the list simply stays empty.
            dt.Clear()
            For Each file As String In fa
                Dim xDoc As XDocument = XDocument.Load(file)
                Dim selectedXElements = From selectedXElement In xDoc.Descendants("{http://tempuri.org/Rokhdadha.xsd}Info")
                                        Select selectedXElement
                Dim nov As String = "دارد"
                ' The Nove attribute picks which of two labels goes into the item's wiki field.
                If selectedXElements.@Nove = 0 Then nov = "ندارد"

                ' Attributes come from the first matching Info element, and the box starts ticked
                ' when the saved selection already holds that NamLatin.
                dt.Add(New EntekhabRokhdadItem(selectedXElements.@NamLatin, My.Settings.RokhdadhyEntekhaby.Contains(selectedXElements.@NamLatin), selectedXElements.@NamFarsi, nov, selectedXElements.@Tozihat, selectedXElements.@Sazandeh, selectedXElements.@Email, selectedXElements.@Website))
                nov = Nothing
                selectedXElements = Nothing
                xDoc = Nothing
            Next
        End If
        fa = Nothing

        dtRokhdadHa.DataContext = dt
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        ' The selection is cleared first so that names the user unticked are dropped.
        My.Settings.RokhdadhyEntekhaby.Clear()

        For Each ri As EntekhabRokhdadItem In dt
            If ri.check Then My.Settings.RokhdadhyEntekhaby.Add(ri.namLatin)
        Next
        My.Settings.Save()

        DialogResult = True
    End Sub

    Private Sub btnLaghv_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLaghv.Click
        DialogResult = False
    End Sub

    Private Sub DG_Hyperlink_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim hyperlink = TryCast(e.OriginalSource, Hyperlink)
            ' If the source is not a Hyperlink, TryCast gives Nothing, and the resulting exception
            ' is swallowed below.
            System.Diagnostics.Process.Start(hyperlink.NavigateUri.AbsoluteUri)
        Catch ex As Exception
            'Normally do not do this inside a try/catch
        End Try
    End Sub
End Class

Public Class EntekhabRokhdadItem
    Public Property check() As Boolean
    Public Property namLatin() As String
    Public Property onvan() As String
    Public Property wiki() As String
    Public Property tozihat() As String
    Public Property email() As String
    Public Property site() As String
    Public Property sazandeh() As String

    ''' <summary>
    ''' Parameter order differs from property order: s is sazandeh, e is email and si is site.
    ''' </summary>
    Public Sub New(ByVal n As String, ByVal ch As Boolean, ByVal o As String, ByVal w As String, ByVal t As String, ByVal s As String, ByVal e As String, ByVal si As String)
        check = ch
        namLatin = n
        onvan = o
        wiki = w
        tozihat = t
        email = e
        sazandeh = s
        site = si
    End Sub
End Class
