' Keeps a browser-hosted HTML editor's toolbar in step with the current selection and acts on
' double-clicks in the document. RefreshToolbarState reads the engine's command state for the
' selection, writes it into the toolbar controls and a SelectionStatus, then publishes that
' status. The double-click handler raises the control's mouse and interaction events before
' choosing an image, link or range action for the element under the pointer. The insertion helpers
' paste markup into the current selection range and find the new element again by a temporary id.
' Small tag-list and string helpers support these paths.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Raised for the whole body of RefreshToolbarState while toolbar controls are being written,
    ''' and lowered before the selection status is published.
    ''' </summary>
    Private _suppressEvents As Boolean

    ''' <summary>
    ''' Raised from the double-click handler with the kind "MouseUp" and the modifier keys; a
    ''' handler that sets Cancel stops the image, link or range action that would follow.
    ''' </summary>
    Public Event CancellableUserInteraction As CancellableUserInteractionEventHandler

    <SecurityCritical()>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Sub SelectEditorRange(Optional ByVal e As String = "word")
        ' Any failing statement is skipped and execution continues, so the release steps at the
        ' end still run.
        On Error Resume Next

        Dim range As mshtml.IHTMLTxtRange
        Dim crange As mshtml.IHTMLControlRange

        Select Case CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)). _
                        selection.type
            Case "None", "Text"
                range = CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)). _
                        selection.createRange()
                If range IsNot Nothing Then
                    ' The unit name comes from the caller, "word" by default and "content" from
                    ' the double-click handler; the range grows outward from the caret to that
                    ' unit.
                    range.expand(e)
                    ' When the expanded range sits inside a link, its end is pulled back one
                    ' character before the selection is applied.
                    If CObj(range).parentElement IsNot Nothing AndAlso
                        CObj(range).parentElement.tagName = "A" Then
                            range.moveEnd("character", -1)
                    End If
                    range.select()
                    _browser.Document.Body.Focus()
                End If

            Case "Control"
                ' A control selection such as an image is selected again as it stands, without
                ' expanding.
                crange = CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)). _
                    selection.createRange()
                crange.select()
        End Select

        ' Only the range kind that was created is non-Nothing, so each COM reference is released
        ' at most once.
        If range IsNot Nothing Then
            Marshal.ReleaseComObject(range)
        End If
        If crange IsNot Nothing Then
            Marshal.ReleaseComObject(crange)
        End If
    End Sub

    <SecurityCritical()>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Sub HandleDocumentDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Cancelled As Boolean
        Dim SelectW As HtmlElement
        Dim Mousekeys As EditorKeys
        Dim objmouse As Object

        ' The current window event carries the pointer position and modifier keys for this
        ' double-click.
        objmouse = _browser.GetWindowEvent()

        If _isReadOnly Then
            objmouse.Cancelbubble = False

        Else
            ' If reading any modifier key fails, the whole key state is reset so the events get an
            ' empty value.
            Try
                Mousekeys.Keycode = 0
                Mousekeys.Shift = objmouse.shiftKey
                Mousekeys.Control = objmouse.ctrlKey
                Mousekeys.Alt = objmouse.altKey
            Catch
                Mousekeys = Nothing
            End Try

            ' The control's own MouseDoubleClick is raised first, at the cursor position reported
            ' by the browser host.
            MyBase.OnMouseDoubleClick(
                New MouseEventArgs(CType(CInt(objmouse.Button),
                MouseButtons), 0, _browser.GetCursorPosition().X,
                _browser.GetCursorPosition().Y, 0))

            RaiseEvent UserInteraction(Me,
               New UserInteractionEventsArgs("MouseUp"))

            ' The args start uncancelled; only a handler of CancellableUserInteraction can set
            ' Cancel.
            Dim args As New CancellableUserInteractionEventsArgs(
                 "MouseUp", Cancelled, Mousekeys)
            RaiseEvent CancellableUserInteraction(Me, args)

            Try
                If args.Cancel Then
                    objmouse.CancelBubble = False
                    If objmouse IsNot Nothing Then
                        Try
                            Marshal.ReleaseComObject(objmouse)
                        Catch
                        End Try
                    End If

                    Exit Sub
                End If

                ' The element is found from the event's client coordinates, which are relative to
                ' the document window.
                SelectW = _browser.Document.GetElementFromPoint(
                                New Point(CInt(objmouse.ClientX),
                                          CInt(objmouse.ClientY)))

                If SelectW Is Nothing Then Exit Sub

                ' Images open the image editor, and the document is marked dirty only when that
                ' editor reports a change.
                If SelectW.TagName.ToLower = "img" Then
                    If EditImage(SelectW) Then
                        IsDirty = True
                    End If

                ElseIf FindLinkAncestor("A") IsNot Nothing Then

                    ' A link whose href is empty or whitespace once trimmed is removed; any other
                    ' link is edited.
                    If NormalizeAttributeValue(FindLinkAncestor("A").GetAttribute("href")) <> "" Then
                        Insert_Link()
                    Else
                        Remove_Link()
                    End If
                Else
                    ' Any other element selects the surrounding content range.
                    SelectEditorRange("content")
                End If
            Catch
            End Try
        End If
        If objmouse IsNot Nothing Then
            Try
                Marshal.ReleaseComObject(objmouse)
            Catch
            End Try
        End If
    End Sub

    <SecurityCritical()>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Sub RefreshToolbarState()
        On Error Resume Next

        Dim ActiveFrame As mshtml.IHTMLDocument2
        Dim Status As SelectionStatus
        Dim value As String

        ' Raised before the controls are written; because errors resume at the next statement, the
        ' reset near the end is still reached.
        _suppressEvents = True

        ' With no current element, the first child of the body is taken; with focus in the
        ' control, the caret goes before a tag that has no closing tag and just inside the start
        ' tag of any other.
        If _currentElement Is Nothing Then
            If _browser.Document.Body.Children.Count > 0 Then
                _currentElement = _browser.Document.Body.Children(0)
                If ContainsFocus Then
                    _currentElement.ScrollIntoView(True)
                    _currentElement.Focus()

                    If NoClosingTag(_currentElement.TagName) Then
                        MoveCursorToElement(_currentElement, _
                          HTMLEditControl.ELEM_ADJ.ELEM_ADJ_BeforeBegin)
                    Else
                        MoveCursorToElement(_currentElement, _
                           HTMLEditControl.ELEM_ADJ.ELEM_ADJ_AfterBegin)
                    End If
                End If

            End If
        End If

        ActiveFrame = CType(_browser.Document.DomDocument, _
                            mshtml.IHTMLDocument2)
        ' A disabled command or a DBNull value, as for a mixed selection, leaves the font name
        ' empty.
        If ActiveFrame.queryCommandEnabled("FontName") = True Then
            If ActiveFrame.queryCommandValue("FontName") _
                IsNot DBNull.Value Then

                FontToolStripComboBox.Text = _
                   CType(ActiveFrame.queryCommandValue("FontName"), String)

                Status.Fontname = FontToolStripComboBox.Text
            Else
                Status.Fontname = ""
            End If
        Else
            Status.Fontname = ""

        End If

        If ActiveFrame.queryCommandEnabled("FontSize") = True Then
            If ActiveFrame.queryCommandValue("FontSize") _
                IsNot DBNull.Value Then


                FontSizeComboBox.Text = CType(ActiveFrame.queryCommandValue("FontSize"), String)

            Else
                FontSizeComboBox.Text = ""

            End If
        Else
            FontSizeComboBox.Text = ""

        End If

        Status.Fontsize = FontSizeComboBox.Text

        ' The engine returns a Boolean; VB converts True to -1, so -1 * -1 = 1 is Checked and
        ' False gives 0, Unchecked.
        tsbBold.CheckState = (CInt(ActiveFrame.queryCommandValue("bold")) * -1)
        tsbUnderline.CheckState = (CInt(ActiveFrame.queryCommandValue("Underline")) * -1)
        tsbItalic.CheckState = (CInt(ActiveFrame.queryCommandValue("Italic")) * -1)
        tsbStrikeout.CheckState = (CInt(ActiveFrame.queryCommandValue("StrikeThrough")) * -1)
        tsbSuperscript.CheckState = (CInt(ActiveFrame.queryCommandValue("Superscript")) * -1)
        tsbSubscript.CheckState = (CInt(ActiveFrame.queryCommandValue("Subscript")) * -1)

        ' The status flags are read back from the buttons, so CheckState 1 maps to True and 0 to
        ' False.
        Status.IsBold = CBool(tsbBold.CheckState)
        Status.IsUnderline = CBool(tsbUnderline.CheckState)
        Status.IsItalic = CBool(tsbItalic.CheckState)
        Status.IsStrikeout = CBool(tsbStrikeout.CheckState)
        Status.IsSuperscript = CBool(tsbSuperscript.CheckState)
        Status.IsSubScript = CBool(tsbSubscript.CheckState)

        Dim result As Integer
        If ActiveFrame.queryCommandEnabled("backColor") Then
            If ActiveFrame.queryCommandValue("backColor") IsNot System.
                        DBNull.Value Then

                ' A numeric value is taken as a Win32 color whose low byte is red, so 255 becomes
                ' red; other text, such as "#ff0000", goes through the HTML color parser.
                If Integer.TryParse(ActiveFrame.queryCommandValue(
                    "backColor"), result) Then

                    Status.BackColor = _
                        FromWin32(Integer.Parse(ActiveFrame.
                                   queryCommandValue("backColor")))

                Else ' Assume HTML color value
                    Status.BackColor = _
                          System.Drawing.ColorTranslator.FromHtml(
                             ActiveFrame.queryCommandValue("backColor"))
                End If
            Else
                Status.BackColor = Nothing
            End If
        Else
            Status.BackColor = Nothing
        End If

        If ActiveFrame.queryCommandEnabled("foreColor") Then
            If ActiveFrame.queryCommandValue("foreColor") IsNot System.
                            DBNull.Value Then

                If Integer.TryParse(ActiveFrame.queryCommandValue(
                                "foreColor"), result) Then

                    Status.ForeColor = _
                        FromWin32(Integer.Parse(ActiveFrame.
                                   queryCommandValue("foreColor")))

                Else ' Assume HTML color value
                    Status.ForeColor = _
                          System.Drawing.ColorTranslator.FromHtml(
                             ActiveFrame.queryCommandValue("foreColor"))
                End If

            Else
                Status.ForeColor = Nothing
            End If
        Else
            Status.ForeColor = Nothing
        End If

        value = GetSelectionElementKind()
        Status.FormatBlockType = value

        ' A heading kind such as "Element: H3" shows as the box's "<H3>". An empty kind is shown as
        ' a paragraph.
        If value Like "Element: H#" Then
            FormatSelectionCombo.SelectedItem = "<" & value.Substring(9) & ">"
        ElseIf value = "" Or value = "Normal" Then
            FormatSelectionCombo.SelectedItem = "<P>"
        Else
            FormatSelectionCombo.SelectedItem = value
        End If

        ' Paste is offered for clipboard text, HTML or an image, or for a file-drop list holding a
        ' supported file.
        tsbPaste.Enabled = Clipboard.ContainsText OrElse HtmlClipboard.ClipboardHtml.ContainsHtml() OrElse Clipboard.ContainsImage OrElse
         (Clipboard.ContainsData(DataFormats.FileDrop) AndAlso ContainsSupportedFile(Clipboard.GetFileDropList()))

        ' No selection disables copy and cut, a control selection enables both, and a text
        ' selection depends on the range text being non-Nothing.
        If CObj(ActiveFrame).selection.type = "None" Then
            tsbCopy.Enabled = False
            tsbCut.Enabled = False
        ElseIf CObj(ActiveFrame).selection.type = "Control" Then
            tsbCopy.Enabled = True
            tsbCut.Enabled = True
        Else
            If CObj(ActiveFrame).selection.createRange().text IsNot Nothing Then
                tsbCopy.Enabled = True
                tsbCut.Enabled = True
            Else
                tsbCopy.Enabled = False
                tsbCut.Enabled = False
            End If
        End If

        Status.CanPaste = tsbPaste.Enabled
        Status.CanCopy = tsbCopy.Enabled
        Status.CanCut = tsbCut.Enabled

        ' Undo and Redo are enabled unless the engine's command text equals exactly "Can't Undo"
        ' or "Can't Redo".
        tsbUndo.Enabled = Not (ActiveFrame.queryCommandText("Undo") = "Can't Undo")
        tsbRedo.Enabled = Not (ActiveFrame.queryCommandText("Redo") = "Can't Redo")

        Status.CanUndo = tsbUndo.Enabled
        Status.CanRedo = tsbRedo.Enabled

        ' A text or empty selection enables every font and format tool; a control selection
        ' disables all of them and is reported as "Control".
        If CObj(CType(_browser.Document.DomDocument, _
                    mshtml.IHTMLDocument2)).selection.type = "Text" Or _
            CObj(CType(_browser.Document.DomDocument, _
                    mshtml.IHTMLDocument2)).selection.type = "None" Then

            Status.SelectionType = "Text"

            With Me
                FontToolStripComboBox.Enabled = True
                FontSizeComboBox.Enabled = True
                FormatSelectionCombo.Enabled = True

                tsbBold.Enabled = True
                tsbUnderline.Enabled = True
                tsbItalic.Enabled = True

                tsbStrikeout.Enabled = True

                tsbSuperscript.Enabled = True
                tsbSubscript.Enabled = True

                tsbBackColor.Enabled = True
                tsbForeColor.Enabled = True

            End With
        Else
            Status.SelectionType = "Control"

            With Me
                FontToolStripComboBox.Enabled = False
                FontSizeComboBox.Enabled = False
                FormatSelectionCombo.Enabled = False

                tsbBold.Enabled = False
                tsbUnderline.Enabled = False
                tsbItalic.Enabled = False

                tsbStrikeout.Enabled = False

                tsbSuperscript.Enabled = False
                tsbSubscript.Enabled = False

                tsbBackColor.Enabled = False
                tsbForeColor.Enabled = False

            End With

        End If

        _suppressEvents = False

        ' The status is published only after every toolbar control has been written, followed by
        ' the DOM tool refresh.
        UpdateSelectionInfo(Status)

        UpdateToolDom()

    End Sub
    Private Const ev_KeyDown As String = "KeyDown"
    Private Const USER_PREVIEWCLICK As String = "PreviewClick"

    ''' <summary>
    ''' Inserts an element at the selection and returns it: a tag name ("img") gives an empty
    ''' element, markup ("&lt;SPAN&gt;&lt;B&gt;&amp;nbsp;&lt;/B&gt;&lt;/SPAN&gt;") its outer element.
    ''' </summary>
    Private Function InsertHTMLElement(ByVal tagOrHtml As String) As HtmlElement
        ' The GUID in "N" format is 32 hex digits, giving a one-off id that the pasted element can
        ' be found by.
        Dim id As String = "ins" & Guid.NewGuid().ToString("N")
        Dim markup As String
        If tagOrHtml.StartsWith("<") Then
            Dim close As Integer = tagOrHtml.IndexOf(">"c)
            ' The id goes just before the first ">", so it lands on the outer element: "<SPAN><B>"
            ' becomes "<SPAN id=ins…><B>".
            markup = tagOrHtml.Substring(0, close) & " id=" & id & tagOrHtml.Substring(close)
        ElseIf NoClosingTag(tagOrHtml) Then
            markup = "<" & tagOrHtml & " id=" & id & ">"
        Else
            markup = "<" & tagOrHtml & " id=" & id & "></" & tagOrHtml & ">"
        End If
        ' The text range of the current selection receives the markup, replacing any selected
        ' text.
        Dim range As mshtml.IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.createRange(), mshtml.IHTMLTxtRange)
        range.pasteHTML(markup)
        Dim element As HtmlElement = _browser.Document.GetElementById(id)
        ' The temporary id is cleared once the element is found, so no id stays in the document.
        element.Id = Nothing
        Return element
    End Function

    ''' <summary>
    ''' Inserts a table of empty cells at the selection and returns it.
    ''' </summary>
    Private Function InsertTable(ByVal rows As Integer, ByVal columns As Integer) As HtmlElement
        ' Each cell holds a non-breaking space; 2 rows by 3 columns gives two TR elements of three
        ' TD each, and zero rows gives an empty table.
        Dim builder As New System.Text.StringBuilder("<TABLE border=1>")
        For r As Integer = 1 To rows
            builder.Append("<TR>")
            For c As Integer = 1 To columns
                builder.Append("<TD>&nbsp;</TD>")
            Next
            builder.Append("</TR>")
        Next
        builder.Append("</TABLE>")
        Return InsertHTMLElement(builder.ToString())
    End Function

    ''' <summary>
    ''' Wraps the range in the new element through the engine's markup services.
    ''' </summary>
    Private Sub InsertMarkupElement(ByVal element As HtmlElement, ByVal document As mshtml.IHTMLDocument2, ByVal range As mshtml.IHTMLTxtRange)
        Dim services As mshtml.IMarkupServices = CType(document, mshtml.IMarkupServices)
        Dim pStart As mshtml.IMarkupPointer = Nothing, pEnd As mshtml.IMarkupPointer = Nothing
        ' Two markup pointers are set at the start and end of the range, and InsertElement places
        ' the element so it encloses everything between them.
        services.CreateMarkupPointer(pStart)
        services.CreateMarkupPointer(pEnd)
        services.MovePointersToRange(range, pStart, pEnd)
        services.InsertElement(CType(element.DomElement, mshtml.IHTMLElement), pStart, pEnd)
        ' Both pointers are released once the element is in place.
        Marshal.ReleaseComObject(pStart)
        Marshal.ReleaseComObject(pEnd)
    End Sub

    ''' <summary>
    ''' Sets one property in an inline style ("name:value;name:value").
    ''' </summary>
    Private Function SetStyleProperty(ByVal style As String, ByVal name As String, ByVal value As String) As String
        ' The style text is parsed into key/value pairs, the pair is written, and the store's raw
        ' text is returned.
        Dim store As New CookieStrings.KeyValueStore(style)
        store.SetKey(name, value)
        Return store.GetRawValue()
    End Function

    Private Function RemoveStyleProperty(ByVal style As String, ByVal name As String) As String
        Dim store As New CookieStrings.KeyValueStore(style)
        store.RemoveKey(name)
        Return store.GetRawValue()
    End Function

    Private Function NormalizeAttributeValue(ByVal value As String) As String
        ' Nothing becomes an empty string, and surrounding whitespace is trimmed.
        Return If(value, "").Trim()
    End Function

    ''' <summary>
    ''' An empty target is removed rather than written as an empty attribute.
    ''' </summary>
    Private Function TargetOrNothing(ByVal target As String) As String
        ' Whitespace-only counts as empty, so "  " gives Nothing, while " _blank" is returned
        ' untrimmed.
        If NormalizeAttributeValue(target) = "" Then Return Nothing
        Return target
    End Function

    Private Function MakeRelativeImagePath(ByVal path As String) As String
        ' The path is made relative to the editor's base URL.
        Return New HTML_BaseElement With {.BaseURL = _baseUrl}.MakeRelativeUrl(path)
    End Function

    Private Function FromWin32(ByVal win32Color As Integer) As Color
        Return ColorTranslator.FromWin32(win32Color)
    End Function

    Private Function NoClosingTag(ByVal tagName As String) As Boolean
        ' The comparison lower-cases the tag, so "IMG" and "img" both count as having no closing
        ' tag.
        Return Array.IndexOf(New String() {"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param"}, tagName.ToLower) >= 0
    End Function

    Private Function IsInlineTag(ByVal tagName As String) As Boolean
        Return Array.IndexOf(New String() {"a", "abbr", "b", "big", "br", "cite", "code", "em", "font", "i", "img", "input", "label", "s", "small", "span", "strike", "strong", "sub", "sup", "u"}, tagName.ToLower) >= 0
    End Function

    Private Function IsSimpleBlockTag(ByVal tagName As String) As Boolean
        Return Array.IndexOf(New String() {"p", "div", "h1", "h2", "h3", "h4", "h5", "h6", "pre", "address", "blockquote"}, tagName.ToLower) >= 0
    End Function

    Private Function IsTableElement(ByVal tagName As String) As Boolean
        Return Array.IndexOf(New String() {"table", "caption", "thead", "tbody", "tfoot", "tr", "td", "th"}, tagName.ToLower) >= 0
    End Function

    Private Sub OnBrowserGotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles RichTextBox1.GotFocus
        ' Focus arriving clears the focus-left flag.
        _focusLeft = False
    End Sub

    ''' <summary>
    ''' Once the editing document has loaded, a link clicked in it does not navigate away.
    ''' </summary>
    Private Sub OnBrowserNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
        ' The first navigation, which loads the editing document, passes; every later navigation
        ' is cancelled.
        If _navigatedOnce Then e.Cancel = True
    End Sub

End Class
End Namespace
