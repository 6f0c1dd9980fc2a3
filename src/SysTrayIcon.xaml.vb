' When the window loads, it calls Mem.FlushMemory, stores a new TaskTray in a shared field, and
' then hides itself.
Imports System.Windows

''' <summary>
''' Interaction logic for SysTrayIcon.xaml
''' </summary>
Partial Public Class sysTrayIcon
    Private Shared _taskTray As TaskTray

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub sysTrayIcon_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        Mem.FlushMemory()

        _taskTray = New TaskTray()
        Me.Visibility = Windows.Visibility.Hidden
    End Sub
End Class
