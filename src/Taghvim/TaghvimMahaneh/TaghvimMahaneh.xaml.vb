Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class TaghvimMahaneh
    Inherits System.Windows.Controls.UserControl

#Region "Konstaha ya Property haye Covariate"

#End Region

#Region "Tarif Property haye akhatiar"
#End Region

#Region "Event ha"

    ''' <summary>
    ''' Vaghti rooye Ruz-e dlkhah click Ashavad 
    ''' </summary>
    Public Event RoozClickShod As RoozClickShodEventHandler

    ''' <summary>
    ''' Vaghti rooye BoroBeRoozaneh click Ashavad 
    ''' </summary>
    Public Event BoroBeRoozaneh As BoroBeRoozanehEventHandler

    ''' <summary>
    ''' Raising this event, like the others, with no handler attached does nothing, because
    ''' RaiseEvent skips a Nothing delegate.
    ''' </summary>
    Public Event BoroBeTaghvimSalaneh As BoroBeTaghvimSalanehEventHandler

    ''' <summary>
    ''' Vaghti rooye YadAvari click Shavad
    ''' </summary>
    Public Event YadavariClickShod As YadavariClickShodEventHandler
#End Region

#Region "Overriden Method haye vahat Control"
#End Region

#Region "Propertyhaye Commandha"


#End Region

    ''' <summary>
    ''' With WithEvents, assigning a new object moves any Handles-clause handlers from the old
    ''' object to the new one. Reassigning one of these fields keeps its handlers, and while a field
    ''' is Nothing its handlers receive no events.
    ''' </summary>
    Friend WithEvents mnuTaghvimRoozaneh As MenuItem
    Friend WithEvents mnuTaghvimSalaneh As MenuItem
    Friend WithEvents mnuBoroBeEmrooz As MenuItem
    Friend WithEvents mnuMahGhabl As MenuItem
    Friend WithEvents mnuMahBaad As MenuItem
    Friend WithEvents grdMain As Grid
    Friend WithEvents grdControlVaHafteh As Grid
    Friend WithEvents grdVaHafteh As Grid
    Friend WithEvents btnMahGhably As Button
    Friend WithEvents tbMahVaSal As TextBlock
    Friend WithEvents btnMahBady As Button
    ''' <summary>
    ''' The 42 rectangles, like the 42 day cells below, make 6 rows of 7. A 31-day month whose first
    ''' day falls in the last column of a row needs 6 + 31 = 37 cells, so 42 is enough for every
    ''' month length and starting weekday.
    ''' </summary>
    Friend WithEvents rect0 As Rectangle
    Friend WithEvents rect1 As Rectangle
    Friend WithEvents rect2 As Rectangle
    Friend WithEvents rect3 As Rectangle
    Friend WithEvents rect4 As Rectangle
    Friend WithEvents rect5 As Rectangle
    Friend WithEvents rect6 As Rectangle
    Friend WithEvents rect7 As Rectangle
    Friend WithEvents rect8 As Rectangle
    Friend WithEvents rect9 As Rectangle
    Friend WithEvents rect10 As Rectangle
    Friend WithEvents rect11 As Rectangle
    Friend WithEvents rect12 As Rectangle
    Friend WithEvents rect13 As Rectangle
    Friend WithEvents rect14 As Rectangle
    Friend WithEvents rect15 As Rectangle
    Friend WithEvents rect16 As Rectangle
    Friend WithEvents rect17 As Rectangle
    Friend WithEvents rect18 As Rectangle
    Friend WithEvents rect19 As Rectangle
    Friend WithEvents rect20 As Rectangle
    Friend WithEvents rect21 As Rectangle
    Friend WithEvents rect22 As Rectangle
    Friend WithEvents rect23 As Rectangle
    Friend WithEvents rect24 As Rectangle
    Friend WithEvents rect25 As Rectangle
    Friend WithEvents rect26 As Rectangle
    Friend WithEvents rect27 As Rectangle
    Friend WithEvents rect28 As Rectangle
    Friend WithEvents rect29 As Rectangle
    Friend WithEvents rect30 As Rectangle
    Friend WithEvents rect31 As Rectangle
    Friend WithEvents rect32 As Rectangle
    Friend WithEvents rect33 As Rectangle
    Friend WithEvents rect34 As Rectangle
    Friend WithEvents rect35 As Rectangle
    Friend WithEvents rect36 As Rectangle
    Friend WithEvents rect37 As Rectangle
    Friend WithEvents rect38 As Rectangle
    Friend WithEvents rect39 As Rectangle
    Friend WithEvents rect40 As Rectangle
    Friend WithEvents rect41 As Rectangle
    ''' <summary>
    ''' The number at the end of each name is the only link between a cell's Grid, its four
    ''' TextBlocks and the rectangle with the same number. Code that walks the cells by index relies
    ''' on every one of these sequences running from 0 to 41 with no gaps.
    ''' </summary>
    Friend WithEvents rooz0 As Grid
    Friend WithEvents rShamsi0 As TextBlock
    Friend WithEvents rMiladi0 As TextBlock
    Friend WithEvents rHijri0 As TextBlock
    Friend WithEvents Bishtar0 As TextBlock
    Friend WithEvents rooz1 As Grid
    Friend WithEvents rShamsi1 As TextBlock
    Friend WithEvents rMiladi1 As TextBlock
    Friend WithEvents rHijri1 As TextBlock
    Friend WithEvents Bishtar1 As TextBlock
    Friend WithEvents rooz2 As Grid
    Friend WithEvents rShamsi2 As TextBlock
    Friend WithEvents rMiladi2 As TextBlock
    Friend WithEvents rHijri2 As TextBlock
    Friend WithEvents Bishtar2 As TextBlock
    Friend WithEvents rooz3 As Grid
    Friend WithEvents rShamsi3 As TextBlock
    Friend WithEvents rMiladi3 As TextBlock
    Friend WithEvents rHijri3 As TextBlock
    Friend WithEvents Bishtar3 As TextBlock
    Friend WithEvents rooz4 As Grid
    Friend WithEvents rShamsi4 As TextBlock
    Friend WithEvents rMiladi4 As TextBlock
    Friend WithEvents rHijri4 As TextBlock
    Friend WithEvents Bishtar4 As TextBlock
    Friend WithEvents rooz5 As Grid
    Friend WithEvents rShamsi5 As TextBlock
    Friend WithEvents rMiladi5 As TextBlock
    Friend WithEvents rHijri5 As TextBlock
    Friend WithEvents Bishtar5 As TextBlock
    Friend WithEvents rooz6 As Grid
    Friend WithEvents rShamsi6 As TextBlock
    Friend WithEvents rMiladi6 As TextBlock
    Friend WithEvents rHijri6 As TextBlock
    Friend WithEvents Bishtar6 As TextBlock
    Friend WithEvents rooz7 As Grid
    Friend WithEvents rShamsi7 As TextBlock
    Friend WithEvents rMiladi7 As TextBlock
    Friend WithEvents rHijri7 As TextBlock
    Friend WithEvents Bishtar7 As TextBlock
    Friend WithEvents rooz8 As Grid
    Friend WithEvents rShamsi8 As TextBlock
    Friend WithEvents rMiladi8 As TextBlock
    Friend WithEvents rHijri8 As TextBlock
    Friend WithEvents Bishtar8 As TextBlock
    Friend WithEvents rooz9 As Grid
    Friend WithEvents rShamsi9 As TextBlock
    Friend WithEvents rMiladi9 As TextBlock
    Friend WithEvents rHijri9 As TextBlock
    Friend WithEvents Bishtar9 As TextBlock
    Friend WithEvents rooz10 As Grid
    Friend WithEvents rShamsi10 As TextBlock
    Friend WithEvents rMiladi10 As TextBlock
    Friend WithEvents rHijri10 As TextBlock
    Friend WithEvents Bishtar10 As TextBlock
    Friend WithEvents rooz11 As Grid
    Friend WithEvents rShamsi11 As TextBlock
    Friend WithEvents rMiladi11 As TextBlock
    Friend WithEvents rHijri11 As TextBlock
    Friend WithEvents Bishtar11 As TextBlock
    Friend WithEvents rooz12 As Grid
    Friend WithEvents rShamsi12 As TextBlock
    Friend WithEvents rMiladi12 As TextBlock
    Friend WithEvents rHijri12 As TextBlock
    Friend WithEvents Bishtar12 As TextBlock
    Friend WithEvents rooz13 As Grid
    Friend WithEvents rShamsi29 As TextBlock
    Friend WithEvents rMiladi29 As TextBlock
    Friend WithEvents rHijri29 As TextBlock
    Friend WithEvents Bishtar29 As TextBlock
    Friend WithEvents rooz30 As Grid
    Friend WithEvents rShamsi30 As TextBlock
    Friend WithEvents rMiladi30 As TextBlock
    Friend WithEvents rHijri30 As TextBlock
    Friend WithEvents Bishtar30 As TextBlock
    Friend WithEvents rooz31 As Grid
    Friend WithEvents rShamsi31 As TextBlock
    Friend WithEvents rMiladi31 As TextBlock
    Friend WithEvents rHijri31 As TextBlock
    Friend WithEvents Bishtar31 As TextBlock
    Friend WithEvents rooz32 As Grid
    Friend WithEvents rShamsi32 As TextBlock
    Friend WithEvents rMiladi32 As TextBlock
    Friend WithEvents rHijri32 As TextBlock
    Friend WithEvents Bishtar32 As TextBlock
    Friend WithEvents rooz33 As Grid
    Friend WithEvents rShamsi33 As TextBlock
    Friend WithEvents rMiladi33 As TextBlock
    Friend WithEvents rHijri33 As TextBlock
    Friend WithEvents Bishtar33 As TextBlock
    Friend WithEvents rooz34 As Grid
    Friend WithEvents rShamsi34 As TextBlock
    Friend WithEvents rMiladi34 As TextBlock
    Friend WithEvents rHijri34 As TextBlock
    Friend WithEvents Bishtar34 As TextBlock
    Friend WithEvents rooz35 As Grid
    Friend WithEvents rShamsi35 As TextBlock
    Friend WithEvents rMiladi35 As TextBlock
    Friend WithEvents rHijri35 As TextBlock
    Friend WithEvents Bishtar35 As TextBlock
    Friend WithEvents rooz36 As Grid
    Friend WithEvents rShamsi36 As TextBlock
    Friend WithEvents rMiladi36 As TextBlock
    Friend WithEvents rHijri36 As TextBlock
    Friend WithEvents Bishtar36 As TextBlock
    Friend WithEvents rooz37 As Grid
    Friend WithEvents rShamsi37 As TextBlock
    Friend WithEvents rMiladi37 As TextBlock
    Friend WithEvents rHijri37 As TextBlock
    Friend WithEvents Bishtar37 As TextBlock
    Friend WithEvents rooz38 As Grid
    Friend WithEvents rShamsi38 As TextBlock
    Friend WithEvents rMiladi38 As TextBlock
    Friend WithEvents rHijri38 As TextBlock
    Friend WithEvents Bishtar38 As TextBlock
    Friend WithEvents rooz39 As Grid
    Friend WithEvents rShamsi39 As TextBlock
    Friend WithEvents rMiladi39 As TextBlock
    Friend WithEvents rHijri39 As TextBlock
    Friend WithEvents Bishtar39 As TextBlock
    Friend WithEvents rooz40 As Grid
    Friend WithEvents rShamsi40 As TextBlock
    Friend WithEvents rMiladi40 As TextBlock
    Friend WithEvents rHijri40 As TextBlock
    Friend WithEvents Bishtar40 As TextBlock
    Friend WithEvents rooz41 As Grid
    Friend WithEvents rShamsi41 As TextBlock
    Friend WithEvents rMiladi41 As TextBlock
    Friend WithEvents rHijri41 As TextBlock
    Friend WithEvents Bishtar41 As TextBlock
    Friend WithEvents Wiki As Popup
    Friend WithEvents grdWiki As Grid
    Friend WithEvents imgWiki As Image
    Friend WithEvents txtbBishtar As TextBlock
    Friend WithEvents txtbBastan As TextBlock
    Friend WithEvents fdrWiki As FlowDocumentReader

End Class
