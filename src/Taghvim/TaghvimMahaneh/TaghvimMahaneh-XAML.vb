Imports System.Data.SqlClient
Imports Kamera
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class TaghvimMahaneh
    Inherits UserControl

    ''' <summary>
    ''' The number at the end of each name is the day. It is the only thing tying a roozN cell to
    ''' its rShamsiN, rMiladiN, rHijriN and BishtarN fields, so a renamed or added day must keep the
    ''' same suffix on all five.
    ''' </summary>
    Friend WithEvents rShamsi13 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi13 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri13 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar13 As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' Each day's fields come in the same order: the Grid cell first, then its three date
    ''' TextBlocks, then the Bishtar marker.
    ''' </summary>
    Friend WithEvents rooz14 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi14 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi14 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri14 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar14 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz15 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi15 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi15 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri15 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar15 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz16 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi16 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi16 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri16 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar16 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz17 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi17 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi17 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri17 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar17 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz18 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi18 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi18 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri18 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar18 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz19 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi19 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi19 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri19 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar19 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz20 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi20 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi20 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri20 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar20 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz21 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi21 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi21 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri21 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar21 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz22 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi22 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi22 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri22 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar22 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz23 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi23 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi23 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri23 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar23 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz24 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi24 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi24 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri24 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar24 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz25 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi25 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi25 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri25 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar25 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz26 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi26 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi26 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri26 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar26 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz27 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi27 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi27 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri27 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar27 As System.Windows.Controls.TextBlock
    Friend WithEvents rooz28 As System.Windows.Controls.Grid
    Friend WithEvents rShamsi28 As System.Windows.Controls.TextBlock
    Friend WithEvents rMiladi28 As System.Windows.Controls.TextBlock
    Friend WithEvents rHijri28 As System.Windows.Controls.TextBlock
    Friend WithEvents Bishtar28 As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' Assigning Nothing to a WithEvents field detaches its Handles handlers. No event from the old
    ''' cell reaches them after that.
    ''' </summary>
    Friend WithEvents rooz29 As System.Windows.Controls.Grid

End Class
