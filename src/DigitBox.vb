Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' A TextBox that takes typed digits only. Text set from code, such as a placeholder, is kept as
''' it is; the pages' own key and text handlers still run on it.
''' </summary>
Public Class DigitBox
    Inherits TextBox

    ''' <summary>
    ''' True for the keys that move, edit or leave the box rather than type into it.
    ''' </summary>
    Public Function IsActionKey(ByVal k As Key) As Boolean
        Select Case k
            Case Key.Back, Key.Delete, Key.Tab, Key.Enter, Key.Escape,
                 Key.Left, Key.Right, Key.Up, Key.Down, Key.Home, Key.End
                Return True
        End Select
        Return False
    End Function

    Protected Overrides Sub OnPreviewTextInput(ByVal e As TextCompositionEventArgs)
        If Not e.Text.All(AddressOf Char.IsDigit) Then e.Handled = True
        MyBase.OnPreviewTextInput(e)
    End Sub

    ''' <summary>
    ''' Space never reaches PreviewTextInput in a TextBox, so it is refused here.
    ''' </summary>
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As KeyEventArgs)
        If e.Key = Key.Space Then e.Handled = True
        MyBase.OnPreviewKeyDown(e)
    End Sub

    ''' <summary>
    ''' Digits typed on the Persian layout are kept as Latin digits, which MobileMotabar and the
    ''' number checks read; the pages' TextChanged handlers then see the converted text.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As TextChangedEventArgs)
        Dim latin As String = AdadFaToLatin(Text)
        If latin <> Text Then
            Dim c As Integer = CaretIndex
            Text = latin
            CaretIndex = c
            Exit Sub
        End If
        MyBase.OnTextChanged(e)
    End Sub
End Class
