Imports MarkupEditing

' The code view's parts: the formatter, the highlighter and the source box.
Public Class CodeViewTests

    Private Shared Function Shown(ByVal rtf As String) As String()
        Using box As New RichTextBox()
            box.Rtf = rtf
            Return box.Lines
        End Using
    End Function

    <Fact>
    Public Sub FormatterIndentsContainersAndLinesUpTheirClosingTags()
        ' The formatter puts each container tag (table, tr, ul) on its own line, indented one
        ' space per level of nesting, and lines up its closing tag at the same depth. Cells and
        ' list items that hold text stay on one line with their closing tag. Blank lines are
        ' filtered out, so only the visible text is compared.
        Dim lines = Shown(RtfConversion.RtfWriter.ConvertHtmlToRtf("<table><tr><td>a</td></tr></table><ul><li>x</li></ul><!-- c -->"))
        Assert.Equal({"<table>", " <tr>", "  <td>a</td>", " </tr>", "</table>", "<ul>", " <li>x</li>", "</ul>", "<!-- c -->"}, lines.Where(Function(l) l <> ""))
        ' A "<" with no ">" after it stays as it was typed.
        Assert.Equal({"a < b"}, Shown(RtfConversion.RtfWriter.ConvertHtmlToRtf("a < b")).Where(Function(l) l <> ""))
    End Sub

    <Fact>
    Public Sub HighlighterColoursEachClassAndKeepsTheTextExactly()
        Dim source = "<p class=""a"">{x}\y</p><!-- c -->"
        ' The colour table comes first: entry 1 is blue and entry 2 is red. \cf1 marks brackets,
        ' the equals sign and quotes, \cf2 marks attribute names, \cf4 marks comments, and \cf0
        ' switches back to the default colour after each run.
        Dim rtf = New RtfHighlighting.RtfHighlighter().Process(source)
        Assert.StartsWith("{\rtf1\ansi{\colortbl ;\red0\green0\blue255;\red255\green0\blue0;", rtf)
        Assert.Contains("\cf1 <\cf0 p \cf2 class\cf1 =\cf0 \cf1 ""\cf0 a\cf1 ""\cf0 \cf1 >\cf0 ", rtf)
        Assert.Contains("\cf4 <!-- c -->\cf0 ", rtf)
        ' The braces and the backslash in the source have to survive into the RTF as literal text,
        ' so reading the RTF back gives exactly the one source line.
        Assert.Equal({source}, Shown(rtf))
    End Sub

    <Theory>
    <InlineData(6, "Hello ")>
    <InlineData(15, "b class=""x""")>
    Public Sub DoubleClickSelectsTheTextRunOrTheTagUnderTheCaret(ByVal caret As Integer, ByVal selected As String)
        ' The form is shown so that the box gets a window handle. WndProc is protected, so
        ' reflection passes the message to it directly. With caret 6 (inside "Hello "), the whole
        ' text run between tags is selected. With caret 15 (inside the b tag's attribute), the
        ' tag's contents between its brackets are selected.
        Using form As New Form(), box As New MarkupRichTextBox()
            form.Controls.Add(box)
            form.Show()
            box.Text = "<p>Hello <b class=""x"">bold</b></p>"
            box.SelectionStart = caret
            Dim m = Message.Create(box.Handle, 515, IntPtr.Zero, IntPtr.Zero)
            GetType(MarkupRichTextBox).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {m})
            Assert.Equal(selected, box.SelectedText)
        End Using
    End Sub

End Class
