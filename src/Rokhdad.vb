Public Class Rokhdad
    Inherits List(Of ItemRokhdad)
End Class

Public Class ItemRokhdad
    Public Property NamFileXMLRokhdad As String
    Public Property ID As String
    Public Property Onvan As String
    Public Property Aks As String = Nothing

    ''' <summary>
    ''' Leaves Aks as Nothing; neither constructor sets NamFileXMLRokhdad, so it stays Nothing until
    ''' assigned.
    ''' </summary>
    Sub New(ByVal ID As String, ByVal Onvan As String)
        Me.ID = ID
        Me.Onvan = Onvan
    End Sub


    Sub New(ByVal ID As String, ByVal Onvan As String, ByVal Aks As String)
        Me.ID = ID
        Me.Onvan = Onvan
        Me.Aks = Aks
    End Sub
End Class
