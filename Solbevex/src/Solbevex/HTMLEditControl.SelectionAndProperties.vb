' Handles selection inspection, undo grouping, the property-grid and breadcrumb refresh, and the
' control's public settings for an HTML editor built on a WebBrowser. UpdateSelectionInfo and
' UpdateToolDom both start from _currentElement and walk up its ancestors. UpdateSelectionInfo
' flags enclosing tables and links and raises CurrentSelectionInfoUpdated. UpdateToolDom wraps the
' element for PropertyGrid1 and rebuilds the toolDOM path of tags. Setters either store a field or
' also push the value into the document, toolbar or menus at once. DocumentHTML and InCodeView
' share _codeViewActive to decide whether the HTML lives in RichTextBox1 or in the browser
' document.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports Solbevex.mshtml

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Raised only by UpdateSelectionInfo, after its ancestor walk, and only when it was given a
    ''' SelectionStatus.
    ''' </summary>
    Public Event CurrentSelectionInfoUpdated As CurrentSelectionInfoUpdatedEventHandler

    ''' <summary>
    ''' Handed to every property-grid wrapper that UpdateToolDom creates.
    ''' </summary>
    Private _baseUrl As String
    ''' <summary>
    ''' When True, UpdateToolDom rewrites a link's target attribute through TargetOrNothing before
    ''' showing the link in the grid.
    ''' </summary>
    Private _convertUrls As Boolean
    ''' <summary>
    ''' UpdateToolDom fills PropertyGrid1 only while this is True; the tag path is rebuilt either
    ''' way.
    ''' </summary>
    Private _editingEnabled As Boolean = True

    ''' <summary>
    ''' Names the kind of element that holds the text selection, such as a heading, link or list.
    ''' The name comes from the tag of the selected range's parent element.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Function GetSelectionElementKind() As String
        ' oRange stays Nothing for a control selection, so the release below is then skipped.
        Dim oRange As IHTMLTxtRange
        Dim strRetval As String = Nothing
        Dim sParent As String

        Try
            ' A "Control" selection has no text range, and the result then stays Nothing.
            If CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.type <> "Control" Then
                oRange = CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange
                ' The tag is upper-cased so the Case labels match. For a caret inside an h3 whose
                ' engine reports "H3", the result is "Element: H3".
                sParent = oRange.parentElement.tagName.ToUpper
                Select Case sParent
                    Case "H1", "H2", "H3", "H4", "H5", "H6", "HR"
                        strRetval = "Element: " + oRange.parentElement.tagName.Replace("<", "")
                    Case "A"
                        strRetval = "Hyperlink"
                    Case "LI"
                        strRetval = "List Item"
                    Case "OL"
                        strRetval = "Ordered List"
                    Case "UL"
                        strRetval = "Unordered List"
                    Case Else
                        ' Every other tag, P, DIV and TD among them, falls here.
                        strRetval = "Unknown Selection"
                End Select
            End If

            If oRange IsNot Nothing Then
                Marshal.ReleaseComObject(oRange)
            End If

            Return strRetval
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gives a background colour to the caret's element or to the selected text by placing it in a
    ''' div. IsCaretAtEdge chooses the case: the whole _currentElement, or only the selected range.
    ''' A control selection changes nothing.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Function ApplyStyleToSelection(ByVal newBGColor As String) As Boolean
        Dim oRange As IHTMLTxtRange
        If CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.type <> "Control" Then
            If IsCaretAtEdge() Then
                Dim sel As HtmlElement
                ' An existing div only has its style updated through SetStyleProperty, so no
                ' second wrapper is nested inside it.
                If _currentElement.TagName.ToLower = "div" Then
                    sel = _currentElement
                    sel.Style = SetStyleProperty(sel.Style, "BACKGROUND-COLOR", newBGColor)
                Else
                    ' Other elements keep their own tag, and their content moves into a new div
                    ' that becomes the first child. For example, <p>text</p> becomes <p><div
                    ' style="BACKGROUND-COLOR:...">text</div></p>.
                    sel = _browser.Document.CreateElement("div")
                    sel.InnerHtml = _currentElement.InnerHtml
                    sel.Style = "BACKGROUND-COLOR:" + newBGColor
                    ' The element must be emptied before the insert; emptying it afterwards would
                    ' erase the new div too.
                    _currentElement.InnerHtml = Nothing
                    _currentElement.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterBegin, sel)
                End If
            Else
                oRange = CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange
                ' htmlText is read late-bound and holds the range's markup with its tags, which
                ' the new div then receives.
                Dim html As String = CObj(oRange).htmlText
                Dim dest As HtmlElement = InsertHTMLElement("div")
                dest.InnerHtml = html
                ' The whole style is replaced, and newBGColor goes in as given: "#FFFF00" gives
                ' "BACKGROUND-COLOR:#FFFF00".
                dest.Style = "BACKGROUND-COLOR:" + newBGColor
            End If
        End If

        If oRange IsNot Nothing Then
            Marshal.ReleaseComObject(oRange)
        End If
        ' The result is False on every path.
        Return False
    End Function

    ''' <summary>
    ''' Opens an MSHTML undo unit so that the edits made up to EndUndoUnit undo as one step; the two
    ''' must be called in that order. Failures are ignored, so without a document the edits simply
    ''' stay ungrouped.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Sub BeginUndoUnit()
        Try
            ' The label ends with the current time in the culture's short time format.
            _browser.Document.ExecCommand("ms-beginUndoUnit", False, "CL_DOC_EDIT" + DateTime.Now.ToShortTimeString)
        Catch
        End Try
    End Sub

    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Sub EndUndoUnit()
        Try
            _browser.Document.ExecCommand("ms-endUndoUnit", False, "CL_DOC_EDIT")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the property grid and the breadcrumb of tags for _currentElement. Each tag gets
    ''' its own wrapper class, and every wrapper receives BaseURL before HTMLElement. The breadcrumb
    ''' lists the element and its ancestors up to, but not including, html; the innermost item comes
    ''' first and is bold. Each item's Tag keeps the element it stands for.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Sub UpdateToolDom()
        ' Without a current element nothing changes, not even the breadcrumb.
        If _currentElement IsNot Nothing Then
            Dim sel As HtmlElement
            Dim newDesc As ToolStripItem
            Dim i As Integer

            If _editingEnabled Then
                Try
                    Select Case _currentElement.TagName.ToLower
                        Case "img"
                            Dim tmGDI As Solbevex.HTML_Img = New HTML_Img
                            tmGDI.BaseURL = _baseUrl
                            tmGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmGDI
                        Case "p"
                            Dim tmPGDI As Solbevex.HTML_P = New HTML_P
                            tmPGDI.BaseURL = _baseUrl
                            tmPGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmPGDI
                        Case "div"
                            Dim tmDGDI As Solbevex.HTML_DIV = New HTML_DIV
                            tmDGDI.BaseURL = _baseUrl
                            tmDGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmDGDI
                        Case "table"
                            Dim tmTGDI As Solbevex.HTML_TABLE = New HTML_TABLE
                            tmTGDI.BaseURL = _baseUrl
                            tmTGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmTGDI
                        Case "tr"
                            Dim tmTRGDI As Solbevex.HTML_TR = New HTML_TR
                            tmTRGDI.BaseURL = _baseUrl
                            tmTRGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmTRGDI
                        Case "td"
                            Dim tmTDGDI As Solbevex.HTML_TD = New HTML_TD
                            tmTDGDI.BaseURL = _baseUrl
                            tmTDGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmTDGDI
                        Case "a"
                            Dim tmAGDI As Solbevex.HtmlAnchor = New HtmlAnchor
                            tmAGDI.BaseURL = _baseUrl
                            If _convertUrls Then
                                ' This rewrites the live document, so merely selecting a link can
                                ' change its markup.
                                _currentElement.SetAttribute("target", TargetOrNothing(CStr(_currentElement.DomElement.getAttribute("target", 0))))
                            End If
                            tmAGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmAGDI
                        Case "h1", "h2", "h3", "h4", "h5", "h6"
                            Dim tmpHGDI As Solbevex.HTML_Heading = New HTML_Heading
                            tmpHGDI.BaseURL = _baseUrl
                            tmpHGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = tmpHGDI
                        Case Else
                            ' Tags without a case of their own, span or li for example, get the
                            ' generic wrapper.
                            Dim bGDI As Solbevex.HTML_BaseElement = New HTML_BaseElement
                            bGDI.BaseURL = _baseUrl
                            bGDI.HTMLElement = _currentElement
                            PropertyGrid1.SelectedObject = bGDI
                    End Select
                Catch
                    ' After any failure the grid is left empty instead of showing the previous
                    ' element.
                    PropertyGrid1.SelectedObject = Nothing
                End Try
            End If

            ' cancella tutti i menu presenti
            For i = toolDOM.Items.Count - 1 To 0 Step -1
                ' Disposing an item removes it from toolDOM.Items, so the loop runs backward to
                ' keep the remaining indexes valid; Clear then drops whatever is left.
                toolDOM.Items(i).Dispose()
            Next
            toolDOM.Items.Clear()
            Me.SuspendLayout()

            ' When the body itself is current, the path stays empty.
            If _currentElement.TagName.ToLower <> "body" Then
                If _currentElement IsNot Nothing Then
                    sel = _currentElement

                    Try
                        ' A td gives the items <td>, <tr>, ... up to <body>, since only html stops
                        ' the walk.
                        While sel.TagName.ToLower <> "html"
                            Try
                                newDesc = toolDOM.Items.Add("<" + sel.TagName.ToLower + ">")
                                newDesc.Tag = sel
                                sel = sel.Parent

                                If toolDOM.Items.Count = 1 Then
                                    newDesc.Font = New System.Drawing.Font(toolDOM.Font, FontStyle.Bold)
                                End If

                                ' An element without a parent ends the walk instead of being
                                ' dereferenced.
                                If sel Is Nothing Then
                                    Exit While
                                End If
                            Catch
                                ' An error ends the walk but keeps the items already added.
                                Exit While
                            End Try
                        End While
                    Catch ex As Exception
                    End Try
                End If

            End If

            Me.ResumeLayout()
            toolDOM.Refresh()
        End If
    End Sub

#Region "Web Browser Event Raiser"

    ''' <summary>
    ''' Marks e when a table, row, cell or link encloses _currentElement, and enables tsbRemoveLink
    ''' only inside a link. The walk stops at the first html or body ancestor, or where Parent is
    ''' Nothing. On Error GoTo L4 ends the sub silently on any error, with the event not raised.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
    Private Sub UpdateSelectionInfo(Optional ByVal e As SelectionStatus = Nothing)
        On Error GoTo L4
        ' The first call without a current element only picks a start element and returns, without
        ' walking or raising the event.
        If _currentElement Is Nothing Then
            ' The count converts to Boolean, so any non-zero count picks the body's first child.
            If _browser.Document.Body.Children.Count Then
                _currentElement = _browser.Document.Body.FirstChild
            Else
                _currentElement = _browser.Document.Body
            End If
            Exit Sub
        End If

        Dim HtmEl As HtmlElement = _currentElement
        ' The button is disabled first and is enabled again only if an a ancestor turns up, so
        ' moving out of a link disables it.
        tsbRemoveLink.Enabled = False

        While Not HtmEl.TagName Like "html" And Not HtmEl.TagName Like "body"
            Select Case LCase(HtmEl.TagName)
                Case "table", "tr", "td"
                    If Not e.Equals(Nothing) Then e.IsTableParent = True
                Case "a"
                    If Not e.Equals(Nothing) Then e.IsHyperlinkParent = True
                    tsbRemoveLink.Enabled = True
            End Select
            If HtmEl.Parent Is Nothing Then Exit While
            HtmEl = HtmEl.Parent
        End While

        ' The event is raised only when a status was passed in.
        If Not e.Equals(Nothing) Then
            RaiseEvent CurrentSelectionInfoUpdated(Me, New SelectionInfoUpdatedEventArgs(e))
        End If
L4:
    End Sub

    Private Sub OnConfigurationError(ByVal errorText As Object, ByVal errorDetails As Object)
        ' Both values go through CStr before the event args are built.
        RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(CStr(errorText), CStr(errorDetails)))
    End Sub

#End Region

#Region "Properties"
    Private _isDirty As Boolean
    ''' <summary>
    ''' Kept so that ApplyCSSText can apply the sheet again after DocumentHTML rewrites the
    ''' document.
    ''' </summary>
    Private _cssText As String

    ''' <summary>
    ''' Set by every edit; the host clears it after saving.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property

    ''' <summary>
    ''' It is only read when UpdateToolDom next builds a wrapper, so a wrapper already in the grid
    ''' keeps the old value.
    ''' </summary>
    Public Property BaseURL() As String
        Get
            Return _baseUrl
        End Get
        Set(ByVal value As String)
            _baseUrl = value
        End Set
    End Property

    Public Property CleanMSWordHTMLOnPaste() As Boolean
        Get
            Return _cleanPastedHtml
        End Get
        Set(ByVal value As Boolean)
            _cleanPastedHtml = value
        End Set
    End Property

    ''' <summary>
    ''' A style sheet added to the document; kept until the document exists.
    ''' </summary>
    Public Property CSSText() As String
        Get
            Return _cssText
        End Get
        Set(ByVal value As String)
            _cssText = value
            ApplyCSSText()
        End Set
    End Property

    Private Sub ApplyCSSText()
        ' In VB, Nothing compares equal to "", so clearing CSSText adds nothing, but it also
        ' leaves earlier sheets in place.
        If _cssText = "" OrElse _browser Is Nothing OrElse _browser.Document Is Nothing Then Exit Sub
        Try
            ' Each successful call creates a new style sheet, so setting CSSText twice on one
            ' document adds two sheets.
            CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).createStyleSheet().cssText = _cssText
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The document's HTML: the code-view text while code view shows, else the browser's document,
    ''' or the stored HTML while there is no document yet.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property DocumentHTML() As String
        Get
            If _codeViewActive Then Return RichTextBox1.Text
            If _browser IsNot Nothing AndAlso _browser.Document IsNot Nothing AndAlso _browser.Document.Body IsNot Nothing Then
                ' Body.Parent is the html element, so the markup returned runs from <html> to
                ' </html>.
                Return _browser.Document.Body.Parent.OuterHtml
            End If
            Return _initialHtml
        End Get
        Set(ByVal value As String)
            ' Stored first, so the value is kept even when it cannot be written yet.
            _initialHtml = value
            If _codeViewActive Then
                ShowCodeView(value)
            ElseIf _browser IsNot Nothing AndAlso _browser.Document IsNot Nothing AndAlso _navigatedOnce Then
                Try
                    Dim doc As Object = _browser.Document.DomDocument
                    ' open, write and close replace the whole document, which drops the sheet that
                    ' ApplyCSSText added, so it is added again.
                    doc.open()
                    doc.write(value)
                    doc.close()
                    ApplyCSSText()
                Catch ex As Exception
                    ' Failures are reported through OperationError with the property's name
                    ' instead of propagating.
                    RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(DocumentHTML), ex.Message))
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' The font names the font box offers; Nothing keeps its list, at first the installed font
    ''' families.
    ''' </summary>
    Public Property FontsList() As String()
        Get
            Return FontToolStripComboBox.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray()
        End Get
        Set(ByVal value As String())
            ' Nothing is ignored, while an empty array empties the list.
            If value Is Nothing Then Exit Property
            FontToolStripComboBox.Items.Clear()
            FontToolStripComboBox.Items.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' Names of toolbar items to hide.
    ''' </summary>
    Public Property HiddenButtons() As String
        Get
            Return _hiddenToolbarItems
        End Get
        Set(ByVal value As String)
            _hiddenToolbarItems = value
            ' The visibility is applied to the toolbar at once.
            ApplyToolbarVisibility()
        End Set
    End Property

    ''' <summary>
    ''' The folder that inserted and pasted images are copied into.
    ''' </summary>
    Public Property ImageStorageLocation() As String
        Get
            Return _basePath
        End Get
        Set(ByVal value As String)
            _basePath = value
        End Set
    End Property

    ''' <summary>
    ''' Switches between design view and code view.
    ''' </summary>
    Public Property InCodeView() As Boolean
        Get
            Return _codeViewActive
        End Get
        Set(ByVal value As Boolean)
            ' Setting the current value does nothing, so no view is rebuilt and the document is
            ' not rewritten.
            If value = _codeViewActive Then Exit Property
            If value Then
                ' The HTML must be read before the flag is set; afterwards DocumentHTML would
                ' return the code box's text instead.
                Dim html As String = DocumentHTML
                _codeViewActive = True
                ShowCodeView(html)
                RichTextBox1.BringToFront()
                tsbShowCode.Text = ShowDesignText
                tsbShowCode.ToolTipText = SavedEndMarker
            Else
                Dim html As String = RichTextBox1.Text
                ' The flag is cleared before the write so that the DocumentHTML setter writes into
                ' the browser instead of redrawing the code view.
                _codeViewActive = False
                DocumentHTML = html
                If _browser IsNot Nothing Then _browser.BringToFront()
                tsbShowCode.Text = StartMarker
                tsbShowCode.ToolTipText = SavedStartMarker
            End If
            ' In code view only the buttons that work on the source text stay enabled.
            For Each item As ToolStripItem In ToolStrip1.Items
                If Not (item Is tsbShowCode OrElse item Is tsbCut OrElse item Is tsbCopy OrElse item Is tsbPaste OrElse item Is tsbUndo OrElse item Is tsbRedo OrElse item Is tsbPrint OrElse item Is tsbInsertSymbol) Then
                    ' Entering code view disables every other item, and leaving it enables them
                    ' all again.
                    item.Enabled = Not value
                End If
            Next
        End Set
    End Property

    Private Sub ShowCodeView(ByVal html As String)
        ' The highlighter escapes backslashes and other characters for RTF itself, so the text goes
        ' to it as it is.
        RichTextBox1.Rtf = RtfConversion.RtfWriter.ConvertHtmlToRtf(If(html, ""), decoder:=_toolbarMenu, encodeUnicode:=False)
    End Sub

    ''' <summary>
    ''' A language file: captions and tooltips of the toolbar, the context menus and the dialogs.
    ''' </summary>
    Public Property LanguageFile() As String
        Get
            Return _dialogCaption
        End Get
        Set(ByVal value As String)
            ' Stored even when empty; an empty name loads nothing and leaves the current captions
            ' in place.
            _dialogCaption = value
            If value = "" Then Exit Property
            Dim loader As New ToolbarConfig.MenuConfigLoader
            ' Loader errors surface through this control's ConfigurationError event.
            AddHandler loader.ErrorOccurred, Sub(errSource As String, errDesc As String) RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(errSource, errDesc))
            ' The same file is applied to the editor and to both context menus.
            loader.ApplyConfigToEditor(value, Me)
            loader.ApplyConfigToContextMenu(value, ContextWYSIWYG)
            loader.ApplyConfigToContextMenu(value, ContextDom)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ToolStripItems() As ToolStripItemCollection
        Get
            ' This is the toolbar's live collection, so callers can add, remove or hide items
            ' directly.
            Return ToolStrip1.Items
        End Get
    End Property

    Public Property ToolstripImageScalingSize() As Size
        Get
            Return ToolStrip1.ImageScalingSize
        End Get
        Set(ByVal value As Size)
            ToolStrip1.ImageScalingSize = value
        End Set
    End Property

    ''' <summary>
    ''' Starts new blocks as paragraphs rather than the engine's default.
    ''' </summary>
    Public Property UseParagraphAsDefault() As Boolean
        Get
            ' True only when _defaultFormat is exactly "P"; setting False stores "".
            Return _defaultFormat = "P"
        End Get
        Set(ByVal value As Boolean)
            _defaultFormat = If(value, "P", "")
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property CurrentWindowsFormsElement() As HtmlElement
        Get
            Return _currentElement
        End Get
    End Property

    ''' <summary>
    ''' The caption of the code-view button while code view shows (a language file sets it).
    ''' </summary>
    Friend Property ShowDesignText() As String
        Get
            ' Backed by EndMarker, which InCodeView puts on tsbShowCode when code view opens.
            Return EndMarker
        End Get
        Set(ByVal value As String)
            EndMarker = value
        End Set
    End Property
#End Region


End Class
End Namespace
