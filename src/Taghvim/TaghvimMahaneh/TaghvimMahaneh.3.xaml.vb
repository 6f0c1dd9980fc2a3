Imports System.Windows.Threading

Partial Public Class TaghvimMahaneh
    Inherits System.Windows.Controls.UserControl

End Class
