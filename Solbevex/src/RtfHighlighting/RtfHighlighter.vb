' Produces colour-coded RTF from markup text. The two Friend Process overloads turn six colours
' into a colour-table string and hand it to the private shared Process, which calls WriteHeader to
' write the header with that table and then walks the remaining characters. Three flags track
' whether the walk is inside a comment, an element or a quoted value, and each markup character
' emits a \cf switch selecting a table entry: 1 element, 2 attribute, 4 (built from the chars
' argument) comments, 5 value separators, 0 the default colour.
Namespace RtfHighlighting

    ''' <summary>
    ''' Walks RTF text and colours markup characters by class (element, attribute, chars, value) with
    ''' the colour table's \cf switches, escaping non-ASCII characters, backslashes and braces.
    ''' </summary>
    Friend NotInheritable Class RtfHighlighter
#Region " Public Methods "

        ''' <summary>
        ''' One-character buffer reused by EscapeChar to measure a character's UTF-8 length without
        ''' allocating an array per character.
        ''' </summary>
        Private Shared ReadOnly CharBuffer As Char()

        Shared Sub New()
            CharBuffer = New Char(0) {}
        End Sub

        ''' <summary>
        ''' Uses a colour table of blue elements, red attributes, green comments and purple values.
        ''' </summary>
        Friend Function Process(ByVal text As String) As String
            Return RtfHighlighter.Process(text, BuildColorTable(Color.Blue, Color.Red, Color.Green, Color.Green, Color.Purple, Color.Black))
        End Function

        Friend Function Process(ByVal text As String, ByVal element As Color, ByVal attribute As Color, ByVal comment As Color, ByVal chars As Color, ByVal values As Color, ByVal style As Color) As String
            ' Resolves to the private shared overload because the second argument is the
            ' colour-table string.
            Return Process(text, BuildColorTable(element, attribute, comment, chars, values, style))
        End Function

#End Region

#Region " Private Methods "

        Private Shared Function Process(ByVal text As String, ByVal colorScheme As String) As String

            On Error Resume Next

            If text Is Nothing Then
                Return Nothing
            End If

            Dim result As New System.Text.StringBuilder(text.Length * 2)
            Dim stateInTag As Boolean
            ' WriteHeader returns the index where walking starts and sets stateInTag False only
            ' when it opened a new RTF group; in that mode newlines become \par, braces are
            ' escaped and a closing brace is added at the end.
            Dim lastPos As Integer = WriteHeader(result, text, colorScheme, stateInTag)
            Dim stateInComment As Boolean = False
            Dim stateInElement As Boolean = False
            Dim stateInValue As Boolean = False

            While lastPos < text.Length
                Dim c As Char = text(lastPos)
                ' Lookahead character, or NUL at the end of the text.
                Dim p As Char = If((text.Length > lastPos + 1), text(lastPos + 1), ChrW(0))

                If Not stateInComment AndAlso c = "<"c Then

                    ' "<!--" switches to entry 4 until a ">" preceded by "--" ends the comment.
                    If text.Length > lastPos + 3 AndAlso p = "!"c AndAlso text(lastPos + 2) = "-"c AndAlso text(lastPos + 3) = "-"c Then
                        result.Append("\cf4 ").Append(c)
                        stateInComment = True
                    Else
                        ' Brackets and a closing "/" take entry 1, then \cf0 returns the tag name
                        ' to the default colour.
                        result.Append("\cf1 ").Append(c)

                        If p = "/"c Then
                            result.Append(p)
                            lastPos += 1
                        End If
                        result.Append("\cf0 ")
                        stateInElement = True
                    End If
                ElseIf c = ">"c Then
                    If stateInComment AndAlso text(lastPos - 1) = "-"c AndAlso text(lastPos - 2) = "-"c Then
                        result.Append(c).Append("\cf0 ")
                        stateInComment = False
                    ElseIf Not stateInComment Then
                        result.Append("\cf1 ").Append(c).Append("\cf0 ")
                        stateInElement = False
                        stateInValue = False
                    Else
                        result.Append("\cf4 ").Append(c)
                    End If
                ElseIf stateInElement AndAlso Not stateInComment AndAlso c = "/"c AndAlso p = ">"c Then
                    result.Append("\cf1 ").Append(c).Append(p).Append("\cf0 ")
                    stateInElement = False
                    lastPos += 1
                ElseIf stateInElement AndAlso Not stateInComment AndAlso Not stateInValue AndAlso c = " "c Then
                    result.Append(c).Append("\cf2 ")
                ElseIf stateInElement AndAlso Not stateInComment AndAlso c = "="c Then
                    result.Append("\cf1 ").Append(c).Append("\cf0 ")
                ElseIf stateInElement AndAlso Not stateInComment AndAlso stateInValue AndAlso c = ":"c Then
                    result.Append("\cf5 ").Append(c).Append("\cf0 ")
                ElseIf stateInElement AndAlso Not stateInComment AndAlso stateInValue AndAlso c = ";"c Then
                    result.Append("\cf5 ").Append(c).Append("\cf0 ")
                ElseIf stateInElement AndAlso Not stateInComment AndAlso (c = """"c OrElse c = "'"c) Then
                    result.Append("\cf1 ").Append(c).Append("\cf0 ")
                    stateInValue = Not stateInValue
                ElseIf Not stateInTag AndAlso c = vbLf Then
                    result.Append("\par").Append(c)
                ElseIf Not stateInTag AndAlso (c = "{"c OrElse c = "}"c) Then
                    result.Append("\"c).Append(c)
                ElseIf Not stateInTag Then
                    result.Append(EscapeChar(c))
                Else
                    result.Append(EscapeChar(c))
                End If

                lastPos += 1
            End While

            If Not stateInTag Then result.Append("}"c)

            Return result.ToString()
        End Function

        Private Shared Function EscapeChar(ByVal c As Char) As String

            On Error Resume Next

            If c = "\"c Then Return "\\"
            CharBuffer(0) = c

            If System.Text.Encoding.UTF8.GetByteCount(CharBuffer, 0, 1) > 1 Then
                Return "\u" + CStr(System.Convert.ToUInt32(c)) + "?"
            End If

            Return c
        End Function

        ''' <summary>
        ''' Copies everything before the first "\par" unchanged, then inserts the colour table.
        ''' </summary>
        Private Shared Function WriteHeader(ByVal result As System.Text.StringBuilder, ByVal text As String, ByVal colorScheme As String, ByRef stateInTag As Boolean) As Integer
            stateInTag = True
            ' When the text already contains "\par", everything before it is copied, the colour
            ' table is inserted, and walking resumes at the first "}" after it, so text between
            ' "\par" and that brace is not copied.
            Dim lastPos As Integer = text.IndexOf("\par", System.StringComparison.OrdinalIgnoreCase)

            If lastPos <> -1 Then
                result.Append(text, 0, lastPos)
                result.Append("{\colortbl ;").Append(colorScheme).Append("}")
                lastPos = text.IndexOf("}"c, lastPos)
            Else
                lastPos = text.IndexOf("\par ", System.StringComparison.OrdinalIgnoreCase)

                If lastPos <> -1 Then
                    lastPos += "\par ".Length
                    result.Append(text, 0, lastPos)

                    While text(lastPos) <> "\"c AndAlso text(lastPos) <> "{"c AndAlso text(lastPos) <> "}"c
                        result.Append(text(lastPos))
                        lastPos += 1
                    End While
                Else
                    ' Without any "\par" the text is treated as plain content, and the
                    ' "{\rtf1\ansi" group opened here is closed at the end of Process.
                    lastPos = 0
                    result.Append("{\rtf1\ansi")
                    stateInTag = False
                End If

                result.Append("{\colortbl ;").Append(colorScheme).Append("}")
            End If

            Return lastPos
        End Function

        ''' <summary>
        ''' Example: Color.Red gives "\red255\green0\blue0;".
        ''' </summary>
        Private Shared Function BuildColorTable(ByVal element As Color, ByVal attribute As Color, ByVal comment As Color, ByVal chars As Color, ByVal values As Color, ByVal style As Color) As String
            ' Entries are written in argument order, so element becomes \cf1 through style as
            ' \cf6; the ";" written before them in WriteHeader makes an empty entry 0.
            Dim result As New System.Text.StringBuilder(("Black").Length)
            AppendColor(result, element)
            AppendColor(result, attribute)
            AppendColor(result, comment)
            AppendColor(result, chars)
            AppendColor(result, values)
            AppendColor(result, style)

            Return result.ToString()
        End Function

        Private Shared Sub AppendColor(ByVal colors As System.Text.StringBuilder, ByVal color As Color)
            colors.Append("\red").Append(color.R).Append("\green").Append(color.G).Append("\blue").Append(color.B).Append(";"c)
        End Sub

#End Region

    End Class


End Namespace
