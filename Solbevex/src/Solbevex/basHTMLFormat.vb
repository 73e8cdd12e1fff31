Option Explicit On

Namespace Solbevex
Module basHTMLFormat
    ''' <summary>
    ''' Set at the start of each format call and read by htmPutline.
    ''' </summary>
    Dim sPrefix As String

    Const cIndentTag = "<TABLE><TR><TD><TBODY><THEAD><TFOOT><DIV><P><SPAN>" & _
    "<CENTER><SCRIPT><IFRAME><UL><OL><DL><OBJECT><MAP><AREA>" & _
    "<BLOCKQUOTE>"

    Const cNewlineTag = "<LI><DT><DD><PARAM><EMBED><IMG><!--"

    Const RTF_HTMLTAG As String = "\plain\f0\fs20\cf2\highlight9 "
    Const RTF_Standard As String = "\plain\f0\fs20\cf0\highlight9 "


    Public Function htmFormatSource(ByVal sHTMText As String,
                                    Optional IndentSize As Integer = 1,
                                    Optional IndentDoubleLine As Boolean = False,
                                    Optional UseTabIndent As Boolean = False) As String
        ' Comments   : Format HTML text.
        ' Parameters : sHTMText - HTML text to be formatted.

        On Error Resume Next

        Dim sResult As String
        Dim lPos As Long
        Dim sLine As String
        Dim sElement As String
        Dim sTag As String
        Dim sChar As String
        Dim bIsNewLine As Boolean
        Dim bOpenTag As Boolean
        Dim nStackLevel As Integer
        Dim clsHTML As Solbevex.CodeColor


        If UseTabIndent Then
            sPrefix = ControlChars.Tab
        Else
            sPrefix = " "
        End If

        lPos = 1
        ':  Loop through the HTML text
        Do While lPos <= Len(sHTMText)
            sChar = Mid(sHTMText, lPos, 1)

            If sChar = "<" Then
                ':  If we found the beginning of an element,
                ':  retrieve the whole element and its tag
                htmGetElement(sHTMText, lPos, sElement, sTag, bOpenTag)
                '------------------------------------------------
                ':  Take care of indent tags.
                If InStr(1, cIndentTag, sTag) > 0 Then
                    ':  Move text stack down to next line.
                    If bOpenTag Then
                        htmPutline(sResult, sLine, nStackLevel, False)
                        ' Raise the level after the old line is flushed but before this tag's line
                        ' is flushed. The opening tag stays at the parent's indent and the lines
                        ' after it start one step deeper.
                        nStackLevel = nStackLevel + IndentSize
                        sLine = sLine & sElement
                        htmPutline(sResult, sLine, nStackLevel, IndentDoubleLine)
                    Else
                        ' Lower the level before flushing. The closing tag's line then starts at
                        ' the outer indent, matching its opening tag.
                        nStackLevel = nStackLevel - IndentSize
                        htmPutline(sResult, sLine, nStackLevel, False)
                        ':  Add the element to the stack.
                        sLine = sLine & sElement
                        htmPutline(sResult, sLine, nStackLevel, False)

                    End If
                Else
                    ':  Take care of newline tags
                    If InStr(1, cNewlineTag, sTag) > 0 And _
                    bOpenTag Then
                        ':  The following elements will all move text
                        ':  stack to a new line before adding the element
                        ':  to the stack.
                        htmPutline(sResult, sLine, nStackLevel, False)
                        sLine = sLine & sElement
                    Else
                        ':  Add the element to the stack.
                        sLine = sLine & sElement
                    End If
                End If
            Else
                ':  If we found the beginning of a text line,
                ':  flag it as new line. The new line will be put on
                ':  the text stack when we have the end of the line.
                If sChar = Chr(10) Then
                    ':      If we find a new line in the source make a new line on the result.
                    bIsNewLine = True
                    ' The LF is kept in the line. A CR before it was already appended as ordinary
                    ' text.
                    sLine = sLine & sChar
                Else
                    sLine = sLine & sChar
                End If
            End If

            ':  Flush the text stack if we encounter a new line flag.
            If bIsNewLine Then
                htmPutline(sResult, sLine, nStackLevel, False)
                bIsNewLine = False
            End If

            lPos = lPos + 1
        Loop

        ':  Flush the remaining text stack
        htmPutline(sResult, sLine, nStackLevel, False)

        ':  Highlight any code.
        clsHTML = New Solbevex.CodeColor()
        sResult = clsHTML.Process(sResult)
        clsHTML = Nothing

        Return sResult

    End Function

    Private Sub htmPutline(ByRef sText As String, _
                           ByRef sLine As String, _
                           ByRef nPrefix As Integer, _
                           Optional DoubleLine As Boolean = False)
        ' Comments   : Put the current line to the result HTML text
        '              and initialize the text stack.
        ' Parameters : sText    - resulting HTML text.
        '              sLine    - text stack
        '              nPrefix  - number of indent spaces    

        On Error Resume Next

        Dim sTemp As String

        ':  Exclude empty line
        sTemp = Replace(sLine, sPrefix, Nothing)

        ' A line holding only indent characters, only CRLF, or nothing is dropped. The stack is
        ' still reset below.
        If sTemp <> vbCrLf And Len(sTemp) > 0 Then
            If DoubleLine Then
                sText = sText & vbCrLf & sLine
            Else
                sText = sText & sLine
            End If
            ' Avoid a second line break when the source line already ended in CRLF.
            If Right(sLine, 2) <> vbCrLf Then
                sText = sText & vbCrLf
            End If
        End If

        ' nPrefix already includes IndentSize, so it is used directly as the count. For example,
        ' IndentSize 2 at depth 2 gives 4 prefix characters.
        sLine = New String(sPrefix, nPrefix)

    End Sub

    Private Sub htmGetElement(ByRef sHTMText As String, _
                              ByRef lStart As Integer, _
                              ByRef sElement As String, _
                              ByRef sTag As String, _
                              ByRef bOpenTag As Boolean)
        ' Comments   : Retrieve the first element (and its tag) 
        '              beoginning from lStart. lStart will return as
        '              the ending position of the element.

        On Error Resume Next

        Dim lEnd As Long
        Dim lPos As Long

        If Mid(sHTMText, lStart, 4) = "<!--" Then
            ':  Found comment line
            sTag = "<!--" : sElement = sTag
            ' Leave lStart on the last character of "<!--" so the caller's increment resumes after
            ' it. The comment body and its "-->" are then copied as plain text.
            lStart = lStart + 3 : bOpenTag = True
        Else
            ':  Look for the end of the element
            lEnd = InStr(lStart, sHTMText, ">")

            If lEnd = 0 Then
                ':  No closing bracket: keep the rest of the text as it is
                sElement = Mid(sHTMText, lStart)
                sTag = "<>"
                bOpenTag = True
                ' Place lStart at the end so the caller's loop stops after its next increment.
                lStart = Len(sHTMText)
                Exit Sub
            End If

            ':  Retrieve the whole element from the html text
            sElement = Mid(sHTMText, lStart + 1, lEnd - lStart - 1)
            ':  Return the ending position
            lStart = lEnd

            ':  Find first space in the element
            lPos = InStr(1, sElement, " ")

            ':  Retrieve element tag from the whole element.
            If lPos > 0 Then
                sTag = Left(sElement, lPos - 1)
            Else
                sTag = sElement
            End If

            If Left(sTag, 1) = "/" Then
                ' Drop the "/" so a closing tag matches the same list entry as its opening tag.
                sTag = Right(sTag, Len(sTag) - 1)
                bOpenTag = False
            Else
                bOpenTag = True
            End If

            ' Wrap the tag in brackets so InStr on the lists matches whole tags only, so "<P>"
            ' does not match "<PARAM>".
            sTag = "<" & sTag & ">"
            sElement = "<" & sElement & ">"

            ':  Attention!!! Do not use MsgBox, it is modal and will
            ':                strean the output.  
            Debug.Print("sTag: " & sTag)
            Debug.Print("sElement: " & sElement)
        End If

    End Sub

End Module
End Namespace
