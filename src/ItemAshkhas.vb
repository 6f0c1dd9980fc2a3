' Data holder for one contact record with names, phone numbers, birth date, email, website, image
' and home and work details. Most string properties start as empty strings, while ID and
' ShomarehHa start as Nothing.
Imports System.Windows.Controls

Public Class ItemAshkhas
  Public Property ID As String
  Public Property Nam As String = ""
  Public Property Famil As String = ""
  Public Property NamMostaar As String = ""
  Public Property Mobile As String = ""
  ''' <summary>
  ''' Assigning Nothing to a Date gives its default value, Date.MinValue, not null.
  ''' </summary>
  Public Property Tavalod As Date = Nothing
  Public Property Email As String = ""
  Public Property Website As String = ""
  Public Property Aks As String = ""
  Public Property ShomarehSabetKhaneh As String = ""
  Public Property AddressKhaneh As String = ""
  Public Property CodePostiKhaneh As String = ""
  Public Property MahalKar As String = ""
  Public Property Shoghl As String = ""
  Public Property ShomarehSabetKar As String = ""
  Public Property FaxKar As String = ""
  Public Property AddressKar As String = ""
  Public Property CodePostiKar As String = ""
  ''' <summary>
  ''' This list is never created here, so callers must assign one before adding items.
  ''' </summary>
  Public Property ShomarehHa As List(Of ListBoxItem)
End Class
