Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Partial Public Class PrintPreview
    Inherits System.Windows.Window

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads and writes the viewer's own document, so assigning it shows the content in the window.
    ''' </summary>
    Public Property Document As FlowDocument
        Get
            Return _viewer.Document
        End Get
        Set(value As FlowDocument)
            _viewer.Document = value
        End Set
    End Property

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPrint.Click
        ' Printing goes through the viewer, so it prints whatever Document currently holds.
        _viewer.Print()
    End Sub
End Class
