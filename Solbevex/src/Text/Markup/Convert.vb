' Lays out a string of HTML-like markup as indented lines and hands the result to a
' MarkupProcessor. ConvertMarkup can first escape non-ASCII characters and backslashes through
' Latin_Convert. It then walks the text one character at a time, using StartEndColor to read each
' tag and PrintText to flush the pending run of text into the output. Inline formatting tags open
' and close an indent level of Col units, "&" ends the current line, and every other tag is copied
' as it stands. The indent unit lives in the module field HtmlTab, which ConvertMarkup sets and
' PrintText reads.
Imports System.Text.RegularExpressions

Namespace Text.Markup
Module MarkupText

    ''' <summary>
    ''' Indent unit for the current conversion: "&amp;nbsp;" when HtmlInline is set, otherwise a
    ''' tab.
    ''' </summary>
    Private HtmlTab As String


    Private Function Latin_Convert(s As String, o As IEscapeFormatter) As String

        Dim sb As New System.Text.StringBuilder()
        Dim ch As String

        'modified to catch error
        Try
            For idx As Integer = 1 To s.Length
                ch = Mid(s, idx, 1)
                If AscW(ch) > 127 Or AscW(ch) = &H5C Then     ' backslash
                    sb.Append(o.Escape("\u" + Hex(AscW(ch)).PadLeft(4, "0"c) + "\"))
                Else
                    sb.Append(ch)
                End If
            Next

            Return sb.ToString()
        Catch
            ' On any exception, including a Nothing formatter when an escape is needed, the whole
            ' input comes back unconverted rather than partly escaped.
            Return s
        End Try


    End Function

    ''' <summary>
    ''' With Col 1 and tab indent, "a&lt;b&gt;x&lt;/b&gt;" is laid out as the lines "a",
    ''' "&lt;b&gt;", tab+"x" and "&lt;/b&gt;", each ending in CrLf, before MarkupProcessor runs;
    ''' patch adds a line break before the run flushed after an opening inline tag.
    ''' </summary>
    Friend Function ConvertMarkup(ByVal txt As String, Optional Col As Integer = 1,
                              Optional patch As Boolean = False, Optional HtmlInline As Boolean = False,
                              Optional ByRef Status As IEscapeFormatter = Nothing,
                              Optional ByVal doLatin As Boolean = True) As String

        On Error Resume Next
        Dim LastColor As String
        Dim FoundBraces As Long
        Dim StrRet As String = vbNullString
        Dim CodeTxt As String
        Dim Colorized As String
        Dim StartTagHtml As String
        Dim startFound As Boolean
        Dim FlushLine As Boolean
        Dim TabAdd As Integer

        'enhanced to force inline HTML for Inline mode
        If HtmlInline Then
            HtmlTab = "&nbsp;"  ' spaces
        Else
            HtmlTab = vbTab     ' tabs
        End If

        ' Remove spaces at the front by default
        txt = Regex.Replace(txt, "^[ ]{1,}", "")

        ' TrimStart of string by default
        txt = txt.TrimStart(" "c)

        ' replace non-latin text with html #s
        If doLatin Then
            txt = Latin_Convert(txt, Status)
        End If

        ' A 1-based cursor that matches Mid; StartEndColor moves it onto a tag's last character,
        ' and the step at the bottom of the loop moves past it.
        FoundBraces = 1L

        While FoundBraces <= Len(txt)
            CodeTxt = Mid(txt, CInt(FoundBraces), 1)



            Select Case CodeTxt
                Case "<"
                    ' get collaring tag
                    StartEndColor(txt, FoundBraces, StartTagHtml, LastColor, startFound)
                    ' The bracketed name is searched for inside this list, so "<b>" or "<span>"
                    ' count as inline tags, while "<div>" or "<p>" fall to the final branch.
                    If InStr(1, "<em><font><strong><i><u><b><small><span>", LastColor, vbTextCompare) > 0 Then
                        ' An opening tag flushes the preceding text, prints the tag at the old
                        ' indent and then indents what follows; a closing tag drops the indent
                        ' first, so both the tag and the text after it print one level out.
                        If startFound Then
                            ' print local text
                            PrintText(Colorized, StrRet, TabAdd)
                            TabAdd += Col
                            StrRet += StartTagHtml
                            PrintText(Colorized, StrRet, TabAdd, patch)
                        Else
                            TabAdd -= Col
                            ' print local text
                            PrintText(Colorized, StrRet, TabAdd)
                            StrRet += StartTagHtml
                            ' print local text
                            PrintText(Colorized, StrRet, TabAdd)
                        End If
                    ElseIf InStr(1, "", LastColor, vbTextCompare) > 0 And startFound Then
                        ' print local text
                        PrintText(Colorized, StrRet, TabAdd)
                        StrRet += StartTagHtml
                    Else
                        StrRet += StartTagHtml
                    End If
                ' The "&" stays at the end of the current line, and that line is flushed right
                ' after it.
                Case "&"
                    FlushLine = True
                    StrRet += CodeTxt
                Case Else
                    StrRet += CodeTxt
            End Select

            If FlushLine Then
                PrintText(Colorized, StrRet, TabAdd)
                FlushLine = False
            End If

            FoundBraces += 1L

        End While

        ' Flushes whatever text follows the last tag or "&".
        PrintText(Colorized, StrRet, TabAdd)

        Dim Fmt As MarkupProcessor

        Fmt = New MarkupProcessor
        Colorized = Fmt.Process(Colorized)

        Return Colorized

    End Function


    '#############################################################################
    '
    '  Print Text, trimming spaces or CrLf
    '
    '
    '#############################################################################
    Private Sub PrintText(ByRef Colorized As String, ByRef Source As String, ByRef TabAdd As Integer, Optional patch As Boolean = False)

        On Error Resume Next
        'Stop printing in one line of only spaces or CrLf
        Dim RetCharacter As String

        ' Indent units are stripped only to test whether the run has content; the run itself is
        ' written with its indent.
        RetCharacter = Replace(Source, HtmlTab, vbNullString)


        ' A run that is empty, or exactly one CrLf once indents are stripped, is dropped, so
        ' indentation-only lines never appear.
        If RetCharacter <> vbCrLf AndAlso Len(RetCharacter) > 0 Then
            'Trim spaces and CrLf and add just one CrLf
            If patch Then
                Colorized = Colorized & vbCrLf & Source
            Else
                Colorized = Colorized & Source
            End If
            ' A CrLf is added only when the run does not already end in one.
            If Right(Source, 2) <> vbCrLf Then
                Colorized = Colorized & vbCrLf
            End If
        End If

        ' Source restarts as the indent prefix for the next run, sized by TabAdd.
        Source = New String(HtmlTab, TabAdd)

    End Sub

    '#############################################################################
    '
    '  Find Start \ End Tag
    '
    '
    '#############################################################################
    Private Sub StartEndColor(ByRef RetTxt As String, ByRef i As Integer, ByRef StartTagHtml As String, ByRef LastColor As String, ByRef startFound As Boolean)

        On Error Resume Next

        ' For a comment opener, both outputs are "<!--" and i lands on its last "-"; the comment
        ' body and "-->" are then read as ordinary text.
        If Mid(RetTxt, i, 4) = "<!--" Then
            LastColor = "<!--"
            StartTagHtml = LastColor
            i += 3
            startFound = True
        Else
            Dim j As Long
            j = InStr(i, RetTxt, ">")
            ' A "<" with no ">" after it takes the rest of the text as its tag.
            If j = 0 Then j = Len(RetTxt) + 1
            StartTagHtml = Mid(RetTxt, i + 1, j - i - 1)
            i = j
            ' Only a tab ends the tag name: "<font\tsize=2>" gives "<font>", but "<font size=2>"
            ' keeps its whole text as the name.
            j = InStr(1, StartTagHtml, vbTab)
            If j > 0 Then
                LastColor = Left(StartTagHtml, j - 1)
            Else
                LastColor = StartTagHtml
            End If
            ' A leading "/" marks a closing tag: "</b>" gives LastColor "<b>" with startFound
            ' False and StartTagHtml "</b>".
            If Left(LastColor, 1) = "/" Then
                LastColor = Right(LastColor, Len(LastColor) - 1)
                startFound = False
            Else
                startFound = True
            End If
            ' Both values are returned wrapped in angle brackets again; a tag with no ">" keeps
            ' its text as it was.
            LastColor = "<" + LastColor + ">"
            StartTagHtml = "<" + StartTagHtml + Mid(RetTxt, i, 1)
        End If

    End Sub

End Module
End Namespace


Module OsInfo

    ''' <summary>
    ''' Only two names are ever returned: major version 10, or 6 with a minor version above 1, gives
    ''' "Windows 10", and anything else, including 6.1, gives "Windows 8".
    ''' </summary>
    Friend Function GetWindowsVersionName() As String

        Dim os As OperatingSystem = Environment.OSVersion

        Dim ReturnedOS As String = "Windows 8"

        Select Case os.Version.Major

            Case 6

                If os.Version.Minor > 1 Then
                    ReturnedOS = "Windows 10"
                End If

            Case 10

                ReturnedOS = "Windows 10"

            Case Else

                ReturnedOS = "Windows 8"

        End Select

        Return ReturnedOS

    End Function

End Module
