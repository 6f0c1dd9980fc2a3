Imports System.Xml.Linq
Imports <xmlns="http://tempuri.org/Rokhdadha.xsd">

Public Class Rokhdad
    Inherits List(Of ItemRokhdad)

    ''' <summary>
    ''' Collects the Items of the named packs (.\Rokhdadha\&lt;NamLatin&gt;.xml) that fall on mDate,
    ''' pack by pack and within a pack Shamsi, then Hijri, then Gregorian, as the calendars list
    ''' them. Mah and Rooz are read in the calendar NoveTaghvim names (0 Shamsi, 1 Hijri, 2
    ''' Gregorian) and recur every year. A missing pack throws, as in the calendars.
    ''' </summary>
    Public Shared Function RokhdadhayRooz(ByVal Bastehha As IEnumerable, ByVal mDate As Date) As Rokhdad
        ' Index NoveTaghvim: the month and day of mDate in each calendar kind.
        Dim mah(2), rooz(2) As Integer
        mah(0) = TaghvimShamsi.Shamsi.GetMonth(mDate) : rooz(0) = TaghvimShamsi.Shamsi.GetDayOfMonth(mDate)
        Using mGhamary As New Ghamary
            mah(1) = mGhamary.GetMonth(mDate) : rooz(1) = mGhamary.GetDayOfMonth(mDate)
        End Using
        mah(2) = mDate.Month : rooz(2) = mDate.Day
        Return RokhdadhayRooz(Bastehha, mah, rooz)
    End Function

    ''' <summary>
    ''' The same search for a day already given as its month and day in each calendar kind, indexed
    ''' by NoveTaghvim: mah(0)/rooz(0) Shamsi, mah(1)/rooz(1) Hijri, mah(2)/rooz(2) Gregorian.
    ''' </summary>
    Public Shared Function RokhdadhayRooz(ByVal Bastehha As IEnumerable, ByVal mah() As Integer, ByVal rooz() As Integer) As Rokhdad
        Dim natijeh As New Rokhdad
        For Each NamLatin As String In Bastehha
            Dim xDoc As XDocument = XDocument.Load(".\Rokhdadha\" & NamLatin & ".xml")
            For nove As Integer = 0 To 2
                Dim n As Integer = nove
                For Each elm As XElement In From e In xDoc...<Item>
                                            Where CInt(e.@NoveTaghvim) = n AndAlso CInt(e.@Mah) = mah(n) AndAlso CInt(e.@Rooz) = rooz(n)
                    Dim mItem As New ItemRokhdad(elm.@ID, elm.@Onvan, elm.@Aks)
                    mItem.NamFileXMLRokhdad = NamLatin
                    mItem.NoveTaghvim = n
                    natijeh.Add(mItem)
                Next
            Next
        Next
        Return natijeh
    End Function

    ''' <summary>
    ''' Finds the Item an event button's Tag names, "pack:ID" (e.g. "MeliMazhabiJahany:12").
    ''' Returns Nothing when the pack holds no such ID; a missing pack throws.
    ''' </summary>
    Public Shared Function YaftanItem(ByVal tag As String) As XElement
        Dim s() As String = Split(tag, ":")
        Dim xDoc As XDocument = XDocument.Load(".\Rokhdadha\" & s(0) & ".xml")
        Return (From elm In xDoc...<Item> Where elm.@ID = s(1)).FirstOrDefault
    End Function
End Class

Public Class ItemRokhdad
    Public Property NamFileXMLRokhdad As String
    Public Property ID As String
    Public Property Onvan As String
    Public Property Aks As String = Nothing
    ''' <summary>The calendar its Mah and Rooz are read in: 0 Shamsi, 1 Hijri, 2 Gregorian.</summary>
    Public Property NoveTaghvim As Integer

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
