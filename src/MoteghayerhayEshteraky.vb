''' <summary>
''' The repeat kinds of a reminder, in the item order of cmbTekrar in SabtBarnamehKari.xaml.
''' </summary>
Public Enum NoveTekrarPayam As Byte
    BedoonTekrar = 0
    HarRooz = 1
    HarHafteh = 2
    HarMah = 3
    HarSal = 4
End Enum

Public Class MoteghayerhayEshteraky
    ''' <summary>
    ''' The lead times of a reminder, in the item order of cmbYadavari in SabtBarnamehKari.xaml.
    ''' </summary>
    Public Enum Yadavari As Byte
        Nakon = 0
        PanjD = 1
        PanzdahD = 2
        SeiD = 3
        YekSaat = 4
        HijdahSaat = 5
        YekRooz = 6
        YekHafteh = 7
    End Enum
End Class
