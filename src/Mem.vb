Imports System.Runtime.InteropServices

''' <summary>
''' Frees what the tray program no longer holds and hands its working set back to Windows.
''' </summary>
Public Module Mem
    <DllImport("kernel32.dll")>
    Private Function SetProcessWorkingSetSize(ByVal process As IntPtr, ByVal minimumSize As IntPtr, ByVal maximumSize As IntPtr) As Boolean
    End Function

    Public Sub FlushMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            SetProcessWorkingSetSize(Process.GetCurrentProcess.Handle, New IntPtr(-1), New IntPtr(-1))
        End If
    End Sub
End Module
