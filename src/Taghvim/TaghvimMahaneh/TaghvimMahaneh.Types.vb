' Shared types for the month calendar control: Date, Integer and Guid delegate signatures, a
' Byte-backed repeat enum, a Date comparer, and two plain field holders with line-per-field
' ToString output.
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Xml.Linq
Partial Public Class TaghvimMahaneh
    Inherits UserControl

#Region "Roozaneh"
    Public Delegate Sub BoroBeRoozanehEventHandler(mDate As Date)
#End Region
#Region "Taghvim Salaneh Click"
    Public Delegate Sub BoroBeTaghvimSalanehEventHandler(s As Integer)
#End Region
#Region "Roozaneh was clicked"
    Public Delegate Sub RoozClickShodEventHandler(d As Date)
#End Region
#Region "Yadavari Click"
    Public Delegate Sub YadavariClickShodEventHandler(ID As Guid)
#End Region
#Region "Tekrar Yadavari"
    ''' <summary>
    ''' A reminder's Tekrar values, in the order SabtBarnamehKari writes them (the items of its
    ''' cmbTekrar): none, daily, weekly, monthly, yearly.
    ''' </summary>
    Public Enum TekrarYadavariEnum As Byte
        ''' <summary>
        ''' Values are stored as Byte, so they run from 0 through 4 in the order listed.
        ''' </summary>
        BedoonTekrar = 0
        HarRooz = 1
        HarHaftehYekBar = 2
        Harmah = 3
        HarSal = 4
    End Enum
#End Region
End Class
Public Class MoghayesehZaman
    Implements IComparer(Of DateTime)

    ''' <summary>
    ''' Orders dates by DateTime.Compare, giving a negative value when x is earlier, zero when both
    ''' are equal and a positive value when x is later.
    ''' </summary>
    Public Function Compare(x As Date, y As Date) As Integer Implements System.Collections.Generic.IComparer(Of Date).Compare
        Return DateTime.Compare(x, y)
    End Function
End Class

Public Class InfoTaghvimRoozaneh
    ''' <summary>
    ''' Copies each argument into the public field of the same name; DaghigheShoro and Vazeyat are
    ''' Byte, limiting them to 0 through 255.
    ''' </summary>
    Public Sub New(_ID As String, _Onvan As String, _DaghigheShoro As Byte, _RadifShoro As Integer, _TosehRadif As Integer, _Vazeyat As Byte)
        ID = _ID
        Onvan = _Onvan
        DaghigheShoro = _DaghigheShoro
        RadifShoro = _RadifShoro
        TosehRadif = _TosehRadif
        Vazeyat = _Vazeyat
    End Sub
    Public Onvan As String
    Public ID As String
    Public DaghigheShoro As Byte
    Public RadifShoro As Integer
    Public TosehRadif As Integer
    Public Vazeyat As Byte
    Public Overrides Function ToString() As String
        ' Joins the fields with vbCr, ending with a trailing vbCr; ID "a" and Onvan "b" begin the
        ' text as "a", "b", then "5Daghighey:" with its value.
        Return ID & vbCr & Onvan & vbCr & "5Daghighey:" & DaghigheShoro & vbCr & "RadifShoro:" & RadifShoro & vbCr & "Toseh:" & TosehRadif & vbCr & "Vazeyat:" & Vazeyat & vbCr
    End Function
End Class
Public Class InfoRadifhaDarTaghvimRoozaneh
    Public ShomarehRadif As Integer
    Public TedadYadavari As Integer
    Public MotaselBeGhably As Boolean
    Public MotaselBeBaady As Boolean

    ''' <summary>
    ''' Optional arguments default to zero and False, so New(3) gives ShomarehRadif 3, TedadYadavari
    ''' 0 and both flags False.
    ''' </summary>
    Public Sub New(_ShomarehRadif As Integer, Optional _TedadYadavari As Integer = 0, Optional _MotaselBeGhably As Boolean = False, Optional _MotaselBeBaady As Boolean = False)
        ShomarehRadif = _ShomarehRadif
        TedadYadavari = _TedadYadavari
        MotaselBeGhably = _MotaselBeGhably
        MotaselBeBaady = _MotaselBeBaady
    End Sub
    Public Overrides Function ToString() As String
        ' Writes each labelled field followed by vbCr, so every field ends up on its own line.
        Return "ShomarehRadif:" & ShomarehRadif & vbCr & "TedadYadavari:" & TedadYadavari & vbCr & "MotaselBeGhably:" & MotaselBeGhably & vbCr & "MotaselBeBaady:" & MotaselBeBaady & vbCr
    End Function
End Class
