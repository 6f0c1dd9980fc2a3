Imports System.IO
Imports System.Windows
Imports System.Windows.Documents

''' <summary>
''' Shows a whole book: its NamFarsi on top, then every Item's Onvan followed by its Matn.
''' </summary>
Public Class MoroorKetab
    Public Event BoroBeKetabKhaneh()

    Private _Ketab As String

    ''' <summary>
    ''' The book's NamLatin, passed as the navigation's ExtraData. Setting it loads the book, because
    ''' the main window sets it right after navigation, before the page is shown.
    ''' </summary>
    Public Property Ketab As String
        Get
            Return _Ketab
        End Get
        Set(value As String)
            _Ketab = value
            NamayeshKetab()
        End Set
    End Property

    ''' <summary>
    ''' Each Matn is loaded into a FlowDocument of its own, whose blocks are then moved into the
    ''' book's document; a block can belong to one document only.
    ''' </summary>
    Private Sub NamayeshKetab()
        Dim masir As String = ".\KetabKhaneh\" & _Ketab & ".xml"
        If File.Exists(masir) = False Then
            txtbNamKetab.Text = _Ketab
            fdrKetab.Document = Nothing
            Exit Sub
        End If

        Dim xmlDocKetab As XDocument = XDocument.Load(masir)
        txtbNamKetab.Text = TavabeKetab.NamFarsiKetab(xmlDocKetab)

        Dim flowDocKetab As New FlowDocument
        flowDocKetab.FlowDirection = FlowDirection.RightToLeft
        flowDocKetab.TextAlignment = TextAlignment.Center
        flowDocKetab.PagePadding = New Thickness(12)

        For Each elm In xmlDocKetab.Descendants(TavabeKetab.NamespaceKetab & "Item")
            If Not String.IsNullOrEmpty(elm.@Onvan) Then
                Dim pOnvan As New Paragraph(New Run(elm.@Onvan))
                pOnvan.FontWeight = FontWeights.Bold
                pOnvan.Margin = New Thickness(0, 16, 0, 4)
                flowDocKetab.Blocks.Add(pOnvan)
            End If

            Dim flowDocMatn As FlowDocument = TavabeKetab.BargozariMatn(elm.@Matn)
            For Each b As Block In flowDocMatn.Blocks.ToList
                flowDocMatn.Blocks.Remove(b)
                flowDocKetab.Blocks.Add(b)
            Next
        Next

        fdrKetab.Document = flowDocKetab
        xmlDocKetab = Nothing
    End Sub

    Private Sub btnBazgasht_Click(sender As Object, e As RoutedEventArgs) Handles btnBazgasht.Click
        RaiseEvent BoroBeKetabKhaneh()
    End Sub
End Class
