Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Threading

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

    ''' <summary>
    ''' Every command is enabled only when the routed source is a Control; Execute(Nothing, Me)
    ''' always qualifies.
    ''' </summary>
    Private Sub CanExecuteFarman(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = TypeOf e.Source Is Control
    End Sub

    Private Sub ExecutedBoroBeEmrooz(sender As Object, e As ExecutedRoutedEventArgs)
        AmadehSaziRoozha()
    End Sub

    ''' <summary>
    ''' Stepping back stops at month 1 of 1300 and stepping forward at month 12 of 1499, the years
    ''' the other views draw; at a limit nothing is refreshed.
    ''' </summary>
    Private Sub ExecutedMahGhabl(sender As Object, e As ExecutedRoutedEventArgs)
        If Me.MahEntekhaby > 1 Then
            AmadehSaziRoozha(Me.SalEntekhaby, Me.MahEntekhaby - 1)
        ElseIf Me.SalEntekhaby > TaghvimShamsi.KaranPaeinSalShamsi Then
            AmadehSaziRoozha(Me.SalEntekhaby - 1, 12)
        End If
    End Sub

    Private Sub ExecutedMahBaad(sender As Object, e As ExecutedRoutedEventArgs)
        If Me.MahEntekhaby < 12 Then
            AmadehSaziRoozha(Me.SalEntekhaby, Me.MahEntekhaby + 1)
        ElseIf Me.SalEntekhaby < TaghvimShamsi.KaranBalaSalShamsi Then
            AmadehSaziRoozha(Me.SalEntekhaby + 1, 1)
        End If
    End Sub

    ''' <summary>
    ''' For today's month the daily view opens on today; for any other month on its day 1.
    ''' </summary>
    Private Sub ExecutedTaghvimRoozaneh(sender As Object, e As ExecutedRoutedEventArgs)
        If Me.SalEntekhaby = TaghvimShamsi.SalJary AndAlso Me.MahEntekhaby = TaghvimShamsi.MahJary Then
            RaiseEvent BoroBeRoozaneh(Today)
        Else
            RaiseEvent BoroBeRoozaneh(DateConvertor.ShamsiToMiladi(Me.SalEntekhaby, Me.MahEntekhaby, 1))
        End If
    End Sub

    Private Sub ExecutedTaghvimSalaneh(sender As Object, e As ExecutedRoutedEventArgs)
        RaiseEvent BoroBeTaghvimSalaneh(Me.SalEntekhaby)
    End Sub

#End Region

#Region "Event haye Control"

    ''' <summary>
    ''' Takes keyboard focus (MainWindow asks for btnMahBady) so the gestures and keys work without
    ''' a click.
    ''' </summary>
    Private Sub TaghvimMahaneh_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.btnMahBady.Focus()
    End Sub

    ''' <summary>
    ''' A click on a day's number strip (roozN or one of its TextBlocks) opens that day in the day
    ''' view; a double click on the rest of the cell (rectN) starts a new reminder on that day. Both
    ''' hold the cell's date in Tag. The buttons in the cells handle their own clicks.
    ''' </summary>
    Private Sub TaghvimMahaneh_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.ChangedButton <> MouseButton.Left Then Exit Sub
        Dim el As System.Windows.FrameworkElement = TryCast(e.OriginalSource, System.Windows.FrameworkElement)
        If TypeOf el Is TextBlock AndAlso TypeOf el.Parent Is Grid Then el = CType(el.Parent, Grid)
        If el Is Nothing OrElse el.Tag Is Nothing Then Exit Sub
        If el.Name.StartsWith("rooz") Then
            RaiseEvent BoroBeRoozaneh(CDate(el.Tag))
        ElseIf el.Name.StartsWith("rect") AndAlso e.ClickCount = 2 Then
            RaiseEvent RoozClickShod(CDate(el.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Scrolling down (negative Delta) moves to the next month and scrolling up to the previous
    ''' one, as the year view steps years.
    ''' </summary>
    Private Sub TaghvimMahaneh_MouseWheel(sender As Object, e As MouseWheelEventArgs) Handles Me.MouseWheel
        If e.Delta < 1 Then
            MahBaad.Execute(Nothing, Me)
        ElseIf e.Delta > 1 Then
            MahGhabl.Execute(Nothing, Me)
        End If
    End Sub

    ''' <summary>
    ''' Without modifiers, PageUp and Right (the previous month lies to the right in this right to
    ''' left view) step back, PageDown and Left step forward, and Home goes to today. The Ctrl
    ''' gestures are left to the commands.
    ''' </summary>
    Private Sub TaghvimMahaneh_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If Keyboard.Modifiers <> ModifierKeys.None Then Exit Sub
        Select Case e.Key
            Case Key.PageUp, Key.Right
                MahGhabl.Execute(Nothing, Me)
                e.Handled = True
            Case Key.PageDown, Key.Left
                MahBaad.Execute(Nothing, Me)
                e.Handled = True
            Case Key.Home
                BoroBeEmrooz.Execute(Nothing, Me)
                e.Handled = True
        End Select
    End Sub

    Private Sub btnMahGhably_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnMahGhably.Click
        MahGhabl.Execute(Nothing, Me)
    End Sub

    Private Sub btnMahBady_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnMahBady.Click
        MahBaad.Execute(Nothing, Me)
    End Sub

#End Region

End Class
