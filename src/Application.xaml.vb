Imports System.Windows

Partial Public Class Application
    Private Sub Application_Exit(ByVal sender As Object, ByVal e As System.Windows.ExitEventArgs) Handles Me.Exit

    End Sub

    Private Sub Application_SessionEnding(ByVal sender As Object, ByVal e As System.Windows.SessionEndingCancelEventArgs) Handles Me.SessionEnding

    End Sub

    'Single instance Application restriction.
    Private Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs) Handles Me.Startup
        ' The data folders (.\Rokhdadha, .\KetabKhaneh, .\Azan, ...) are read relative to the working
        ' folder, so it is set to the program's own folder whatever shortcut started it.
        Environment.CurrentDirectory = System.Windows.Forms.Application.StartupPath
        Dim p As Process
        p = Process.GetCurrentProcess
        ' The count includes this process, so above one means another process with the same name
        ' is running, even one started from a different path.
        If Process.GetProcessesByName(p.ProcessName).Count > 1 Then
            Application.Current.Shutdown()
        Else

        End If

    End Sub

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()> _
        Get
            ' Each read builds a new AssemblyInfo from the executing assembly.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
