''' <summary>
''' Holds one shared TaskTray reference.
''' </summary>
Public Class BootStrap
    Private Shared _taskTray As TaskTray
End Class
