Public Class TavabeGooCal

    ''' <summary>
    ''' The SByte base keeps every member within -128 to 127.
    ''' </summary>
    Public Enum VazeyatYadaravriGoogle As SByte
        HamahangSaziNashodeh = 127
        PakNashodeh = -127
        ErsalShodeh = 32
    End Enum
End Class
