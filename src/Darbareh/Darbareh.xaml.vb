' Backs an about page that shows the application's version, starts an external updater executable
' in check or configure mode, opens child dialogs and help topics, and launches mail and web
' links. The updater path is built in the constructor and stored in a shared field that both
' updater handlers read, so it points next to the running executable. If the updater fails to
' start, the error is shown in a right-to-left message box. Failures to open mail or web links are
' swallowed silently.
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports SunCalendar.SubVaFuncEshteraky

Partial Public Class Darbareh
    ''' <summary>
    ''' Because this is Shared, each new instance overwrites it with the same value built from the
    ''' startup folder.
    ''' </summary>
    Private Shared updaterModulePath As String

    Public Sub New()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        updaterModulePath = Path.Combine(System.Windows.Forms.Application.StartupPath, "updater.exe")
    End Sub

    Private Sub Darbareh_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtBSunVer.Text = String.Format("{0} : {1} {2}", "تقویم خورشیدی", "نگارش", My.Application.Info.Version.ToString)
        txtbVer.Text = My.Application.Info.Version.ToString
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As RoutedEventArgs) Handles btnUpdate.Click

        Try
            ' Close only frees this handle; the updater keeps running. If updater.exe is missing
            ' or fails to start, the user is told why.
            Dim myProcess As Process = Process.Start(updaterModulePath, "/checknow")
            myProcess.Close()
        Catch ex As Exception
            MessageBox.Show("برنامه بروز رسانی اجرا نشد ." & vbCr & ex.Message, "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        End Try
    End Sub

    Private Sub btnMoarrefyBarnameh_Click(sender As Object, e As RoutedEventArgs) Handles btnMoarrefyBarnameh.Click
        Dim Moarrefy = New MoarrefyBeDoostan
        ' The page sits in the main window's Frame, so the owner is the window holding it, not
        ' its Parent.
        Moarrefy.Owner = Window.GetWindow(Me)
        Moarrefy.ShowDialog()
    End Sub

    Private Sub btnErsalBazkhord_Click(sender As Object, e As RoutedEventArgs) Handles btnErsalBazkhord.Click
        Dim Bazkhord = New ErsalBazkhord
        Bazkhord.Owner = Window.GetWindow(Me)
        Bazkhord.ShowDialog()
    End Sub

    Private Sub btnBeroozResanyKhodkar_Click(sender As Object, e As RoutedEventArgs) Handles btnBeroozResanyKhodkar.Click
        Try
            ' This uses the same updater path as the check-now handler but passes /configure. The
            ' process handle is again closed right away.
            Dim myProcess As Process = Process.Start(updaterModulePath, "/configure")
            myProcess.Close()
        Catch ex As Exception
            MessageBox.Show("برنامه بروز رسانی اجرا نشد ." & vbCr & ex.Message, "توجه", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading)
        End Try
    End Sub

    Private Sub btnTashakor_Click(sender As Object, e As RoutedEventArgs) Handles btnTashakor.Click
        ' No Owner is set here, unlike the other dialogs, so this one is not tied to the hosting
        ' window.
        Dim Tashakor = New TashakorAz
        Tashakor.ShowDialog()
    End Sub

    Private Sub Mail_Click(sender As Object, e As RoutedEventArgs) Handles Mail.Click
        Try
            ' Any exception from the shell association is ignored, so a failed click shows nothing
            ' to the user.
            Process.Start("mailto:contact@maker.example")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Site_Click(sender As Object, e As RoutedEventArgs) Handles Site.Click
        Try
            Process.Start("http://www.maker.example/")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRahnama_Click(sender As Object, e As RoutedEventArgs) Handles btnRahnama.Click
        AvardanHelp("Topic_Moarrefy.htm")
    End Sub

    Private Sub Darbareh_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' PreviewKeyDown tunnels, so F1 is seen here before child controls get it. Setting Handled
        ' stops the key going on to them.
        If e.Key = Key.F1 Then
            AvardanHelp("Topic_Moarrefy.htm")
            e.Handled = True
        End If
    End Sub

    Private Sub btnHesabKarbari_Click(sender As Object, e As RoutedEventArgs) Handles btnHesabKarbari.Click
        Try
            ' The link is read from application settings. An empty or invalid value fails without
            ' any message.
            Process.Start(My.Settings.URLHesabKarbari)
        Catch ex As Exception

        End Try
    End Sub
End Class
