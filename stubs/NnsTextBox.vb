' Stand-in for the third-party NnsTextBox: a TextBox limited to a number of Shift_JIS bytes.
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
        Public Property MaxByteLength As Integer
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If MaxByteLength > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim s = Text.Remove(SelectionStart, SelectionLength) & e.KeyChar
                If Encoding.GetEncoding("Shift_JIS").GetByteCount(s) > MaxByteLength Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
