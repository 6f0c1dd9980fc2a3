Imports System.IO
Imports System.Windows.Documents

''' <summary>
''' Reading of the books in .\KetabKhaneh\. A book's file name is its NamLatin, the name kept in
''' KetabHayEntekhaby. Each file holds one Info (NamLatin, NamFarsi) and Items whose Matn is a
''' XamlPackage in base64, the same text the tray balloon loads.
''' </summary>
Module TavabeKetab
    Public Const NamespaceKetab As String = "{http://tempuri.org/Ketab.xsd}"

    ''' <summary>
    ''' The Matn of every Item, in file order.
    ''' </summary>
    Function MatnHayKetab(ByVal xmlDocKetab As XDocument) As List(Of String)
        Return (From elm In xmlDocKetab.Descendants(NamespaceKetab & "Item") Select elm.@Matn).ToList
    End Function

    ''' <summary>
    ''' The attribute axis on a sequence gives the NamFarsi of the first Info only.
    ''' </summary>
    Function NamFarsiKetab(ByVal xmlDocKetab As XDocument) As String
        Return xmlDocKetab.Descendants(NamespaceKetab & "Info").@NamFarsi
    End Function

    ''' <summary>
    ''' Loads one Matn into a new FlowDocument through a TextRange, as the tray balloon does.
    ''' </summary>
    Function BargozariMatn(ByVal matn As String) As FlowDocument
        Dim flowDoc As New FlowDocument
        Using valueasstream As MemoryStream = SubVaFuncEshteraky.StringtoMS(matn)
            Dim textRange As New TextRange(flowDoc.ContentStart, flowDoc.ContentEnd)
            textRange.Load(valueasstream, System.Windows.DataFormats.XamlPackage)
        End Using
        Return flowDoc
    End Function
End Module
