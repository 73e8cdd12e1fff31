' Turns text and HTML into markup for the editor. Text is escaped into entities and numeric
' references, tab-separated text becomes table rows, a list of file paths is checked for JPEG or
' PNG images, and HTML goes through a chain of regular-expression cleanups. BuildTableText hands
' each cell to EncodeHtml and then to EncodeNonAscii, and ContainsSupportedFile asks
' HasSupportedExtension about each path. Errors become returned values or, in CleanMarkup, an
' OperationError event. SelectAll_Document reads _codeViewActive to choose between the RichTextBox
' code view and the browser document.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports StringResources

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Escapes quote, ampersand and angle brackets as named entities, and every character below 32
    ''' or above 127 as a decimal reference, leaving other characters as they are. On a runtime
    ''' error the unchanged input is returned. Example: "a&lt;b" becomes "a&amp;lt;b".
    ''' </summary>
    Private Function EncodeHtmlEntities(s As String) As String
        On Error GoTo ErrHandler
        Dim result As String = s
        Dim oc As Integer 'asc value
        Dim nc As String
        ' The loop runs from the last character to the first. A replacement that lengthens the
        ' string then only moves characters already visited, so index i still points at the next
        ' unvisited one.
        For i As Integer = Len(result) To 1 Step -1
            ' AscW gives the Unicode value, whatever the system code page: "€" becomes "&#8364;".
            oc = AscW(Mid(result, i, 1))
            Select Case oc
                ' A space is replaced by a space, so the text ends the same as before.
                Case 32
                    nc = " "
                Case 34
                    nc = "&quot;"
                Case 38
                    nc = "&amp;"
                Case 60
                    nc = "&lt;"
                Case 62
                    nc = "&gt;"
                ' Control characters such as tab and line feed also become numeric references, so
                ' "a<TAB>b" becomes "a&#9;b".
                Case Is < 32, Is > 127
                    nc = "&#" & oc & ";"
            End Select
            ' nc starts as Nothing and is reset to "" after each use. Len is therefore zero, and
            ' the string is left alone, for any character no Case matched, such as letters, digits
            ' and code 127.
            If Len(nc) Then
                result = String.Concat(result.Substring(0, i - 1), nc, Mid(result, i + 1))
                nc = ""
            End If
        Next
        Return result
ErrHandler:
        Return s
    End Function
    ''' <summary>
    ''' Turns tab-separated lines into HTML table rows only, with no enclosing table element.
    ''' Example: "a&lt;TAB&gt;b&lt;LF&gt;c" gives
    ''' "&lt;tr&gt;&lt;td&gt;a&lt;/td&gt;&lt;td&gt;b&lt;/td&gt;&lt;/tr&gt;&lt;tr&gt;&lt;td&gt;c&lt;/td&gt;&lt;/tr&gt;".
    ''' </summary>
    Private Function BuildTableText(s As String) As String
        Dim sourceInput As Char() = {ChrW(10)}
        Dim row As String
        Dim column As String
        Dim rows As List(Of List(Of String)) = New List(Of List(Of String))
        Dim lines As List(Of String) = New List(Of String)

        Try
            ' Splitting on line feed alone with RemoveEmptyEntries drops blank lines, so
            ' "a<LF><LF>b" gives two rows. A carriage return before each line feed stays at the
            ' end of that line's last cell.
            lines.AddRange(s.Split(sourceInput, StringSplitOptions.RemoveEmptyEntries))

            For Each row In lines
                rows.Add(New List(Of String)(row.Replace(ChrW(10), "").Split(vbTab)))
            Next
        Catch ex As Exception
            ' If reading the lines fails, only the error text is returned, with no rows.
            Return "<b>ERROR: " & ex.Message & " </b>"
        End Try

        Dim markup As String = ""
        Try
            For Each cells As List(Of String) In rows
                markup = markup & "<tr>"

                For Each column In cells
                    ' The cell is text: markup characters become entities, as for pasted text,
                    ' and characters above 127 numeric references.
                    markup = markup & "<td>" & EncodeNonAscii(EncodeHtml(column)) & "</td>"
                Next

                markup = markup & "</tr>"
            Next
        Catch ex As Exception
            ' A failure while building rows keeps the rows already built and appends the error
            ' text after them.
            markup = markup & "<b>ERROR: " & ex.Message & " </b>"
        End Try
        Return markup
    End Function

    ''' <summary>
    ''' Returns True when at least one entry has a supported image extension; a Nothing list or an
    ''' empty one gives False. The loop does not stop at the first match, and an entry whose check
    ''' throws counts as unsupported.
    ''' </summary>
    Private Function ContainsSupportedFile(imagesList As StringCollection) As Boolean
        If imagesList Is Nothing Then Return False
        Dim s As Boolean = False

        For Each t As String In imagesList

            Try
                If HasSupportedExtension(t) Then
                    s = True
                End If
            Catch
            End Try
        Next
        Return s
    End Function

    ''' <summary>
    ''' Accepts .jpg, .jpeg and .png only, so "scan.Png" passes while "scan.gif" or a name without
    ''' an extension does not. If the check throws, the Catch falls through to the end of the
    ''' function, which then returns False, the default Boolean.
    ''' </summary>
    Private Function HasSupportedExtension(imagefilename As String) As Boolean
        If imagefilename Is Nothing Then Return False
        Try

            ' The extension is compared in lower case, so "photo.JPG" counts too.
            Return LCase(Path.GetExtension(imagefilename)) = ".jpg" OrElse LCase(Path.GetExtension(imagefilename)) = ".jpeg" OrElse LCase(Path.GetExtension(imagefilename)) = ".png"
        Catch
        End Try
    End Function


    ''' <summary>
    ''' Runs a fixed chain of regular-expression replacements whose patterns and replacements are
    ''' read from StringLookup by number. Each replacement works on the output of the one before, so
    ''' reordering steps can change the result. The flags add or swap steps: ChkConvert_ToSpan adds
    ''' three removals, ChkSingleLineMargin adds one replacement, and ChkShrunkenFont selects one of
    ''' two alternative sets of replacements.
    ''' </summary>
    Private Function CleanMarkup(html As String, ChkConvert_ToSpan As Boolean,
                                 ChkSingleLineMargin As Boolean, ChkShrunkenFont As Boolean) As String
        On Error GoTo ErrHandler
        ' Steps passed no RegexOptions match case-sensitively, unlike most of the chain.
        html = Regex.Replace(html, StringLookup.GetString(22008), String.Empty)
        html = Regex.Replace(html, StringLookup.GetString(22042), StringLookup.GetString(3718))
        html = Regex.Replace(html, StringLookup.GetString(22076), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22126), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22182), StringLookup.GetString(22238), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22244), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22294), StringLookup.GetString(22238), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22344), StringLookup.GetString(22238), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22398), StringLookup.GetString(22238), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22466), StringLookup.GetString(22238), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22524), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22570), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22610), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22640), String.Empty, RegexOptions.IgnoreCase)
        If (ChkConvert_ToSpan) Then
            html = Regex.Replace(html, StringLookup.GetString(22666), String.Empty, RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(22700), String.Empty, RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(22732), String.Empty, RegexOptions.IgnoreCase)
        End If
        html = Regex.Replace(html, StringLookup.GetString(22782), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        If (ChkSingleLineMargin) Then
            html = Regex.Replace(html, StringLookup.GetString(22866), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        End If
        html = Regex.Replace(html, StringLookup.GetString(22938), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(22970), StringLookup.GetString(3718), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23032), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23080), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23148), StringLookup.GetString(23196), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23204), StringLookup.GetString(23196), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23252), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23286), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23318), String.Empty)
        html = Regex.Replace(html, StringLookup.GetString(23346), StringLookup.GetString(3718))
        html = Regex.Replace(html, StringLookup.GetString(23392), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23426), String.Empty, RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23538), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23614), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        html = Regex.Replace(html, StringLookup.GetString(23698), StringLookup.GetString(22852), RegexOptions.IgnoreCase)
        If (ChkShrunkenFont) Then
            html = Regex.Replace(html, StringLookup.GetString(23780), StringLookup.GetString(23812), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(23826), StringLookup.GetString(23904), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(23932), StringLookup.GetString(23904), RegexOptions.IgnoreCase)
        Else
            html = Regex.Replace(html, StringLookup.GetString(23992), StringLookup.GetString(24018), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24072), StringLookup.GetString(24098), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24152), StringLookup.GetString(24178), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24232), StringLookup.GetString(24258), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24312), StringLookup.GetString(24338), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24392), StringLookup.GetString(24418), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24472), StringLookup.GetString(24490), RegexOptions.IgnoreCase)
            html = Regex.Replace(html, StringLookup.GetString(24534), StringLookup.GetString(24582), RegexOptions.IgnoreCase)
            ' The same pattern is removed three times. Each pass sees the text left by the one
            ' before, so a match that only forms after an earlier removal is caught by a later
            ' pass.
            html = Regex.Replace(html, StringLookup.GetString(24612), String.Empty)
            html = Regex.Replace(html, StringLookup.GetString(24612), String.Empty)
            html = Regex.Replace(html, StringLookup.GetString(24612), String.Empty)
        End If

        Return html
' On any error, the OperationError event reports it under the name "CleanWordHtml". The html is
' returned as far as it was cleaned before the failing step.
ErrHandler:
        RaiseEvent OperationError(Me, New OperationErrorEventArgs("CleanWordHtml", Err.Description))
        Return html
    End Function

    ''' <summary>
    ''' Selects all content of whichever view is active: the RichTextBox in code view, otherwise the
    ''' browser document through its SelectAll command. Any error, such as the browser having no
    ''' document, ends the method silently.
    ''' </summary>
    Public Sub SelectAll_Document()
        On Error GoTo Erx
        If _codeViewActive = True Then
            RichTextBox1.SelectAll()
        Else
            Me._browser.Document.ExecCommand("SelectAll", False, False)
        End If

Erx:
    End Sub

    ''' <summary>
    ''' Keeps characters up to 127 and writes every other one as a decimal reference, leaving markup
    ''' characters alone. Nothing or an empty string gives an empty string, since Len is zero. On a
    ''' runtime error the input is returned unchanged.
    ''' </summary>
    Private Function EncodeNonAscii(s As String) As String
        On Error GoTo Erx
        'convert unicode string to ansi string
        Dim oc As Integer
        Dim i As Integer
        Dim encoded As StringBuilder = New StringBuilder
        For i = 1 To Len(s)
            ' AscW gives a UTF-16 code unit, so "é" becomes "&#233;". A character outside the
            ' basic plane is written as two references, one for each surrogate half.
            oc = AscW(Mid(s, i, 1))
            If oc > 127 Then
                encoded.Append("&#" & oc & ";")
            Else
                encoded.Append(Mid(s, i, 1))
            End If
        Next
        Return encoded.ToString
Erx:
        Return s
    End Function

End Class
End Namespace
