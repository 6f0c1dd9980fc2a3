' Declares four delegate types for this user control's handlers, passing an Integer and Byte, an
' Integer, a Date or a Guid.
Imports System.Windows.Controls

Partial Public Class TaghvimRoozaneh
    Inherits UserControl

    Public Delegate Sub BoroBeTaghvimMahanehEventHandler(ByVal s As Integer, ByVal m As Byte)
    Public Delegate Sub BoroBeTaghvimSalanehEventHandler(ByVal s As Integer)
    Public Delegate Sub RoozClickShodEventHandler(ByVal d As Date)
    Public Delegate Sub YadavariClickShodEventHandler(ByVal ID As Guid)
End Class
