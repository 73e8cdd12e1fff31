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
End Class
End Namespace
