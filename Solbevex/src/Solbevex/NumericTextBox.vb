Namespace Solbevex
Class NumericTextBox
    Inherits TextBox

    Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
        ' Only digits and control characters such as Backspace reach the base check. Every other
        ' character is refused.
        If Char.IsControl(charCode) Or Char.IsDigit(charCode) Then
            Return MyBase.IsInputChar(charCode)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A typed character that IsInputChar refuses is dropped before it reaches the text.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not IsInputChar(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub
End Class
End Namespace
