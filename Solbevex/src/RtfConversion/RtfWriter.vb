' Turns HTML text into RTF by first laying the markup out as indented lines, one per block-level
' tag, and then passing the result to RtfHighlighter for colouring and the RTF header.
' ConvertHtmlToRtf walks the text one character at a time, calls ReadTag at each "<" to read a
' whole tag and move the position onto its ">", and calls FlushLine to emit the pending line. The
' indent character is module state set at the start of each conversion and read by FlushLine.
Namespace RtfConversion

    Friend Module RtfWriter

        Private indentChar As String

        Private Function EscapeUnicode(ByVal text As String, ByVal decoder As HtmlEntityMap.HtmlEntityDecoder) As String

            Try

                Dim builder As New System.Text.StringBuilder

                For Each ch As String In text
                    If AscW(ch) > 127 Or AscW(ch) = 92 Then
                        builder.Append(decoder.ResolveEntity("\u" + Hex(AscW(ch)).PadLeft(4, "0") + "?"))
                    Else
                        builder.Append(ch)
                    End If
                Next

                Return builder.ToString
            Catch : End Try

            Return text
        End Function

        Friend Function ConvertHtmlToRtf(ByVal html As String,
                                         Optional ByVal indent As Integer = 1,
                                         Optional ByVal separateBlocks As Boolean = False,
                                         Optional ByVal useDashes As Boolean = False,
                                         Optional ByRef decoder As HtmlEntityMap.HtmlEntityDecoder = Nothing,
                                         Optional ByVal encodeUnicode As Boolean = True) As String

            ' A failing statement is skipped and execution continues with the next one, so a bad
            ' step yields partial output rather than an exception.
            On Error Resume Next

            Dim builder As New System.Text.StringBuilder(html.Length + 1000)
            Dim position As Long
            Dim line As String = Nothing
            Dim tag As String = Nothing
            Dim tagName As String = Nothing
            Dim current As String = Nothing

            If useDashes Then
                indentChar = "-"
            Else
                indentChar = " "
            End If

            ' Line breaks collapse into single spaces so that only block tags decide where output
            ' lines break.
            html = System.Text.RegularExpressions.Regex.Replace(html, "[\r\n]+", " ")
            html = html.TrimStart(" ")

            If encodeUnicode Then html = EscapeUnicode(html, decoder)

            position = 1

            Dim isOpening As Boolean
            Dim lineBreak As Boolean
            Dim indentLevel As Integer
            Dim highlighter As RtfHighlighting.RtfHighlighter

            Do While position <= Len(html)
                current = Mid(html, position, 1)
                If current = "<" Then
                    ReadTag(html, position, tag, tagName, isOpening)
                    ' Case-insensitive substring test, so "<TABLE>" or "<ul>" match. Opening block
                    ' tags get a line of their own one level deeper; closing tags drop a level
                    ' first. Example with indent 1: "<ul><li>a</li></ul>" becomes "<ul>", "
                    ' <li>a</li>" and "</ul>" on three lines.
                    If InStr(1, "<Table><Tr><Tbody><Ul><Ol>", tagName, CompareMethod.Text) > 0 Then
                        If isOpening Then
                            FlushLine(builder, line, indentLevel)
                            indentLevel = indentLevel + indent
                            line = line + tag
                            FlushLine(builder, line, indentLevel, separateBlocks)
                        Else
                            indentLevel = indentLevel - indent
                            FlushLine(builder, line, indentLevel)
                            line = line + tag
                            FlushLine(builder, line, indentLevel)
                        End If
                    ElseIf InStr(1, "<Tr><Li><Td>", tagName, CompareMethod.Text) > 0 And isOpening Then
                        FlushLine(builder, line, indentLevel)
                        line = line + tag
                    Else
                        line = line + tag
                    End If
                ElseIf current = "" Then
                    lineBreak = True
                    line = line + current
                Else
                    line = line + current
                End If
                If lineBreak Then
                    FlushLine(builder, line, indentLevel)
                    lineBreak = False
                End If
                position = position + 1
            Loop

            FlushLine(builder, line, indentLevel)

            highlighter = New RtfHighlighting.RtfHighlighter
            Return highlighter.Process(builder.ToString)
        End Function

        ''' <summary>
        ''' Appends the pending line and a CRLF to builder unless the line holds nothing but indent
        ''' characters, then resets line to level copies of the indent character. Because every
        ''' indent character is stripped before the test, a line made only of spaces (or dashes with
        ''' useDashes) is dropped; with separate, a blank line precedes it.
        ''' </summary>
        Private Sub FlushLine(ByRef builder As System.Text.StringBuilder,
                              ByRef line As String,
                              ByRef level As Integer,
                              Optional ByVal separate As Boolean = False)

            On Error Resume Next

            If line IsNot Nothing Then
                Dim content As String = line.Replace(indentChar, Nothing)
                If Not content = "" AndAlso Len(content) > 0 Then
                    If separate Then
                        builder.Append(vbCrLf + line)
                    Else
                        builder.Append(line)
                    End If
                    If Not Right(line, 2) = vbCrLf Then builder.Append(vbCrLf)
                End If
                line = New String(indentChar, level)
            End If

        End Sub

        ''' <summary>
        ''' Sets tag to the whole text between "&lt;" and the next "&gt;", and tagName to the part
        ''' before the first space, both wrapped in angle brackets. Position is left on the "&gt;", or
        ''' past the end of the text when no "&gt;" follows; such a tag keeps its text as it was.
        ''' For example, "&lt;td class=x&gt;" gives tagName "&lt;td&gt;".
        ''' </summary>
        Private Sub ReadTag(ByRef html As String,
                            ByRef position As Integer,
                            ByRef tag As String,
                            ByRef tagName As String,
                            ByRef isOpening As Boolean)

            On Error Resume Next

            ' Only the four-character comment opener is consumed, leaving position on its last
            ' "-"; the comment body and "-->" are then copied by the caller as ordinary text.
            If Mid(html, position, 4) = "<!--" Then

                tagName = "<!--"
                tag = tagName
                position = position + 3
                isOpening = True

            Else

                Dim found As Long = InStr(position, html, ">")
                ' A "<" with no ">" after it takes the rest of the text as its tag.
                If found = 0 Then found = Len(html) + 1
                tag = Mid(html, position + 1, found - position - 1)
                position = found
                found = InStr(1, tag, " ")

                If found > 0 Then
                    tagName = Left(tag, found - 1)
                Else
                    tagName = tag
                End If

                ' A leading "/" marks a closing tag; "</TD>" gives tagName "<TD>" with isOpening
                ' False.
                If Left(tagName, 1) = "/" Then
                    tagName = Right(tagName, Len(tagName) - 1)
                    isOpening = False
                Else
                    isOpening = True
                End If

                tagName = "<" + tagName + ">"
                tag = "<" + tag + Mid(html, position, 1)
            End If

        End Sub
    End Module

End Namespace
