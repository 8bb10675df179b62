Namespace NnsTextBox
    ''' <summary>入力できる長さを Shift_JIS のバイト数（MaxByte、0 は制限なし）で決める TextBox</summary>
    Public Class NnsTextBox
        Inherits TextBox

        Public MaxByte As Integer
        Private Shared Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)

            If MaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                ' Measures the text as it would stand with the selection replaced by the key, so
                ' with 9 bytes held and MaxByte 10 a two-byte full-width character is refused;
                ' control keys such as Backspace always pass.
                If Shift_JIS.GetByteCount(Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar) > MaxByte Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)

        End Sub
    End Class
End Namespace
