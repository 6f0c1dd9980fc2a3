''' <summary>
''' Holds a list of items, each identified by IDYadavari, and offers two linear passes over them:
''' one joins every ID into a pipe-terminated string, and one checks whether a given ID is present.
''' PayamHaItem carries one item's values, all set through its constructor.
''' </summary>
Public Class PayamHa
    Inherits List(Of PayamHaItem)

    'Shekl namayeshe liste ba ID ha ke dakhele dic hast
    Public Overrides Function ToString() As String
        ' Starting from Nothing gives Nothing for an empty list; otherwise each ID gets a trailing
        ' "|", so IDs "a" and "b" give "a|b|".
        Dim Str As String = Nothing
        For c As Int32 = 0 To Count - 1
            Str &= Me(c).IDYadavari & "|"
        Next
        Return Str
    End Function

    Function AyaHast(ByVal ID As String) As Boolean
        Dim Ok As Boolean = False
        For c As Int32 = 0 To Count - 1
            ' Stops at the first match, so duplicate IDs do not change the result.
            If ID = Me(c).IDYadavari Then Ok = True : Exit For
        Next
        Return Ok
    End Function
End Class
Public Class PayamHaItem
    Public Property IDYadavari As String
    Public Property Koja As String = Nothing
    Public Property TarikhShoro As Date
    Public Property TarikhPayan As Date
    Public Property Tekrar As Byte
    Public Property Zoodtar As Byte
    Public Property Onvan As String
    Public Property Matn As String
    Public Property SMS As String = Nothing
    Public Property GooCal As String = Nothing   'ID-e gooCal ro mizarim KEY - VALUE
    Public Property Sync As Boolean

    ''' <summary>
    ''' The arguments take Sync before GooCal, unlike the property order, so callers must pass them
    ''' in this order.
    ''' </summary>
    Public Sub New(ByVal ID As String, ByVal Koja As String, _
                   ByVal TarikhShoro As Date, ByVal TarikhPayan As Date, _
                   ByVal Tekrar As Byte, ByVal Zoodtar As Byte, _
                   ByVal Onvan As String, ByVal Matn As String, ByVal SMS As String, ByVal Sync As Boolean, ByVal GooCal As String)

        Me.IDYadavari = ID
        Me.Koja = Koja

        Me.TarikhShoro = TarikhShoro
        Me.TarikhPayan = TarikhPayan

        Me.Tekrar = Tekrar
        Me.Zoodtar = Zoodtar

        Me.Onvan = Onvan
        Me.Matn = Matn
        Me.SMS = SMS
        Me.Sync = Sync
        Me.GooCal = GooCal

    End Sub

End Class
