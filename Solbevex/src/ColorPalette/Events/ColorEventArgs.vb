' Carries a colour with its event and keeps a hex text form in step: SetColor stores the colour
' and writes "#RRGGBB", each channel as two uppercase hex digits, so red gives "#FF0000".
Namespace ColorPalette.Events
    Friend Class ColorEventArgs : Inherits EventArgs

        Friend _hexColor As String

        Private _color As Color

        Friend Function GetColor() As Color
            Return Me._color
        End Function

        Friend Sub SetColor(color As Color)
            Me._color = color

            Dim builder As New System.Text.StringBuilder()
            builder.AppendFormat("#", New Object() {})
            builder.Append(BitConverter.ToString({color.R}))
            builder.Append(BitConverter.ToString({color.G}))
            builder.Append(BitConverter.ToString({color.B}))
            Me._hexColor = builder.ToString()
        End Sub
    End Class
End Namespace
