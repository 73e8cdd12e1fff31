' Runs the editor's context menus, toolbar buttons and spell-check menu, both in the browser-based
' design view and in the RichTextBox code view. Most handlers call CheckLicense first and stop
' when it returns True. They then act on _currentElement, the element under the cursor, walking up
' its parents toward body to find the enclosing link, cell, row or table. Document changes sit
' between BeginUndoUnit and EndUndoUnit, after which RefreshCurrentElement runs and IsDirty is
' set. Spell-check suggestions come in through OnSpellCheckResult into _misspelledWord, which the
' design-view menu reads as it opens, and _isDialogOpen stays True while a modal dialog or the DOM
' menu is showing.
Imports System.ComponentModel
Imports ColorPalette.Events
Imports Browsing
Imports HtmlClipboard

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Tab-separated replacement words for the last checked word. OnSpellCheckResult sets it and
    ''' OnSuggestionClick clears it; when empty, the context menu shows the disabled no-suggestions
    ''' entry instead of a list.
    ''' </summary>
    Private _misspelledWord As String

    ''' <summary>
    ''' The handler runs only when CheckLicense returns False, the same guard used by the toolbar
    ''' handlers below.
    ''' </summary>
    Private Sub OnToolStripItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextDom.ItemClicked
        If CheckLicense(sender) Then Exit Sub

        ' Items are matched by their display text, so changing an item's Text changes which branch
        ' runs, and any unmatched text does nothing.
        Select Case e.ClickedItem.Text
            Case "Cut"
                RemoveParentElement(sender, Nothing)
            Case "Copy"
            Case "Paste"
                OnInsertTable(sender, Nothing)
        End Select

    End Sub

    Private Sub OnInsertLinkClick(sender As Object, e As System.EventArgs) Handles tsbInsertLink.Click
        If CheckLicense(sender) Then Exit Sub
        Insert_Link()
    End Sub

    Private Sub OnRemoveLinkClick(sender As Object, e As System.EventArgs) Handles tsbRemoveLink.Click
        If CheckLicense(sender) Then Exit Sub
        Remove_Link()
    End Sub

#Region "Toolbar Buttons Resize"
    ''' <summary>
    ''' The splitter follows the toolbar's height, so the top panel grows or shrinks as the toolbar
    ''' wraps onto more or fewer rows.
    ''' </summary>
    Private Sub AdjustSplitterToToolStrip(sender As Object, e As System.EventArgs) Handles ToolStrip1.Resize
        Me.SplitContainer1.SplitterDistance = DirectCast(sender, ToolStrip).Height
    End Sub
#End Region


#Region "Cut Copy Paste"
    Private Sub OnCutClick(sender As Object, e As System.EventArgs) Handles ContextWYSIWYGCut.Click
        If CheckLicense(sender) Then Exit Sub
        cut_document()
    End Sub

    Private Sub OnCopyClick(sender As Object, e As System.EventArgs) Handles ContextWYSIWYGCopy.Click
        If CheckLicense(sender) Then Exit Sub
        copy_document()
    End Sub

    Private Sub OnPasteClick(sender As Object, e As System.EventArgs) Handles ContextWYSIWYGPaste.Click
        If CheckLicense(sender) Then Exit Sub
        paste_document()
    End Sub

#End Region

    ''' <summary>
    ''' Resizing the flow panel resizes ToolStrip1, which in turn raises the Resize handled by
    ''' AdjustSplitterToToolStrip.
    ''' </summary>
    Private Sub SyncToolStripSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.Resize
        ToolStrip1.Size = FlowLayoutPanel1.Size
    End Sub

    Private Sub OnForeColorChanged(sender As Object, e As ColorEventArgs) Handles tsbForeColor.ColorPicked
        If CheckLicense(sender) Then Exit Sub

        ' The palette's hex value is applied with the engine's colour command. The control is
        ' marked dirty even if the selection was empty.
        setPropertyOnSelection("ForeColor", e._hexColor)
        RefreshCurrentElement()
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Same steps as the fore colour handler, with the background colour property.
    ''' </summary>
    Private Sub OnBackColorChanged(sender As Object, e As ColorEventArgs) Handles tsbBackColor.ColorPicked
        If CheckLicense(sender) Then Exit Sub

        setPropertyOnSelection("BackColor", e._hexColor)
        RefreshCurrentElement()
        Me.IsDirty = True
    End Sub

    Private Sub ImagePropetiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImagePropetiesToolStripMenuItem.Click
        ' The control is marked dirty only when EditImage returns True for the current element.
        If EditImage(_currentElement) Then Me.IsDirty = True
    End Sub

    Private Sub OnContextMenuOpening(sender As Object, e As CancelEventArgs) Handles ContextWYSIWYG.Opening
        ' Errors are skipped line by line, so a failing DOM or clipboard query leaves that item as
        ' it was and the menu still opens.
        On Error Resume Next
        ' Element-specific items start hidden and are shown again only by the ancestor walk below,
        ' so none stays visible from the previous opening.
        TablePropertiesToolStripMenuItem.Visible = False
        ImagePropetiesToolStripMenuItem.Visible = False
        LinkPropertiesToolStripMenuItem.Visible = False
        ToolStripMenuItem1.Visible = False
        InsertRowAfterToolStripMenuItem.Visible = False
        InsertRowBeforeToolStripMenuItem.Visible = False
        InsertColumnAfterToolStripMenuItem.Visible = False
        InsertColumnBeforeToolStripMenuItem.Visible = False
        DeleteRowToolStripMenuItem.Visible = False

        If Not _codeViewActive Then

            ' The browser selection's type is "None" when nothing is selected, which disables Copy
            ' and Cut.
            ContextWYSIWYGCopy.Enabled = _browser.Document.DomDocument.selection.type() <> "None"
            ContextWYSIWYGCut.Enabled = _browser.Document.DomDocument.selection.type() <> "None"
            ' Paste is offered for plain text or for HTML on the clipboard.
            ContextWYSIWYGPaste.Enabled = Clipboard.ContainsText Or ClipboardHtml.ContainsHtml()

            If Not _currentElement Is Nothing Then

                Dim el As System.Windows.Forms.HtmlElement = _currentElement

                ' Walks from the current element up to, but not including, body; every matching
                ' ancestor adds its items, so a link inside a table cell shows both the link and
                ' the table items.
                Do
                    If el.TagName.ToLower = "body" Then
                        Exit Do
                    End If
                    Select Case el.TagName.ToLower
                        Case "a"
                            ToolStripMenuItem1.Visible = True
                            LinkPropertiesToolStripMenuItem.Visible = True
                        Case "img"
                            ImagePropetiesToolStripMenuItem.Visible = True
                            ToolStripMenuItem1.Visible = True
                        Case "table", "tbody", "td", "tr", "th"
                            TablePropertiesToolStripMenuItem.Visible = True
                            ToolStripMenuItem1.Visible = True
                            InsertRowAfterToolStripMenuItem.Visible = True
                            InsertRowBeforeToolStripMenuItem.Visible = True
                            InsertColumnAfterToolStripMenuItem.Visible = True
                            InsertColumnBeforeToolStripMenuItem.Visible = True
                            DeleteRowToolStripMenuItem.Visible = True
                    End Select

                    ' The loop ends only through the Exit Do statements, at body or when the
                    ' parent is Nothing.
                    el = el.Parent

                    If el Is Nothing Then Exit Do
                Loop Until (1 = 0)
            End If
            ' The spelling submenu and its separator appear only while highlighting is enabled,
            ' and the submenu is rebuilt on every opening.
            SpellingSuggestionsToolStripMenuItemSep.Visible = _highlightEnabled
            SpellingSuggestionsToolStripMenuItem.Visible = _highlightEnabled
            If _highlightEnabled Then
                SpellingSuggestionsToolStripMenuItem.DropDownItems.Clear()
                If _misspelledWord <> vbNullString Then
                    Spelling_NoSuggestionsToolstripMeniItem.Visible = False
                    BuildSpellingSuggestions()
                Else 'No suggestions available
                    ' This local variable has the same name as the menu separator field and hides
                    ' it inside this block, so the separator is not touched here.
                    Dim ToolStripMenuItem1 As ToolStripItem = SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("NoSuggestions")
                    With ToolStripMenuItem1
                        .Enabled = False
                        .Font = New System.Drawing.Font(.Font, FontStyle.Italic)
                    End With
                    ' With no suggestions, the add-to-dictionary entry appears only when the
                    ' highlight state allows it.
                    If _highlightState.CanAddToDictionary() Then
                        SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("-")
                        Dim sttl As ToolStripItem = CType(SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("AddToDictionary " & _highlightState.GetCurrentWord().Text & "..."), System.Windows.Forms.ToolStripItem)
                        AddHandler sttl.Click, AddressOf OnAddToDictionaryClick
                    End If
                End If

            End If

        Else ' using richtext box control
            SpellingSuggestionsToolStripMenuItemSep.Visible = False
            SpellingSuggestionsToolStripMenuItem.Visible = False
            ' In code view a locked RichTextBox disables Copy, Cut and Paste alike, and Paste here
            ' checks only for plain text.
            ContextWYSIWYGCopy.Enabled = DirectCast(RichTextBox1, RichTextBox).SelectedText.Length > 0 And Not RichTextBox1.Locked
            ContextWYSIWYGCut.Enabled = DirectCast(RichTextBox1, RichTextBox).SelectedText.Length > 0 And Not RichTextBox1.Locked
            ContextWYSIWYGPaste.Enabled = Clipboard.ContainsText And Not RichTextBox1.Locked
        End If

    End Sub

    ''' <summary>
    ''' Fills the spelling submenu from the tab-separated _misspelledWord, then a separator and an
    ''' add-to-dictionary entry for the current word.
    ''' </summary>
    Private Sub BuildSpellingSuggestions()
        On Error Resume Next
        Dim Words() As String = Split(_misspelledWord, vbTab)
        Dim addend As ToolStripItem
        Dim WordCount As Integer

        If Not Words.Length = 0 Then
            For Each word In Words
                ' Blank entries are skipped and not counted. For "a", "b", "", "c", "d" with
                ' ShowAllSuggestions off, a, b and c are added, and d, as the fourth word, adds
                ' the disabled entry instead and ends the loop.
                If word.Trim <> vbNullString Then
                    WordCount += 1
                    If WordCount > 3 And Not _highlightState.ShowAllSuggestions Then
                        Dim ToolStripMenuItem = SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("NoSuggestions")
                        ToolStripMenuItem.Enabled = False
                        Exit For
                    Else
                        Dim Suggestion As ToolStripItem = SpellingSuggestionsToolStripMenuItem.DropDownItems.Add(word)
                        ' Each suggestion shares OnSuggestionClick, which uses the item's Text as
                        ' the replacement.
                        AddHandler Suggestion.Click, AddressOf OnSuggestionClick
                    End If
                End If
            Next

            SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("-")
        End If


        addend = CType(SpellingSuggestionsToolStripMenuItem.DropDownItems.Add("AddToDictionary " & _highlightState.GetCurrentWord().Text & "..."), System.Windows.Forms.ToolStripItem)

        AddHandler addend.Click, AddressOf OnAddToDictionaryClick
    End Sub

    ''' <summary>
    ''' Keeps the suggestions for the word last checked, which the Suggestions menu lists.
    ''' </summary>
    Private Sub OnSpellCheckResult(ByVal UserInterfaceAction As HighlightContext.NotifyKind, ByVal WordToCheck As String,
        ByVal SuggestedAction As HighlightContext.EditAction, ByVal SuggestedReplacementWords As String,
        ByRef ActualAction As HighlightContext.EditAction, ByRef ActualWord As String)
        _misspelledWord = SuggestedReplacementWords
    End Sub

    ''' <summary>
    ''' Spell-checker errors are passed to the host through the control's OperationError event.
    ''' </summary>
    Private Sub OnSpellCheckError(ByVal Source As String, ByVal errorMessage As String)
        RaiseEvent OperationError(Me, New OperationErrorEventArgs(Source, errorMessage))
    End Sub

    Private Sub OnAddToDictionaryClick(sender As Object, e As EventArgs)
        Try
            ' The word is read from the highlight state when the item is clicked, not from the
            ' text shown on the menu item.
            _highlightState.AddToDictionary(CStr(_highlightState.GetCurrentWord().Text))
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("ErrorAddDictionary", ex.Message))
        End Try
    End Sub
    Private Sub OnSuggestionClick(sender As Object, e As EventArgs)
        Try
            ' Replaces the highlighted word with the chosen suggestion, then clears the stored
            ' list so the next menu shows no suggestions until the checker reports again.
            _highlightState.GetCurrentWord().Text = CType(sender, ToolStripItem).Text
            _misspelledWord = vbNullString
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("ErrorReplace", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the nearest ancestor of _currentElement, itself included, whose tag matches tagName
    ''' without regard to case, or Nothing when body or the top of the tree comes first.
    ''' </summary>
    Private Function FindAncestorByTag(ByVal tagName As String) As HtmlElement
        If Not _currentElement Is Nothing Then
            Dim el As System.Windows.Forms.HtmlElement = _currentElement
            Do
                If el.TagName.ToLower = "body" Then
                    Exit Do
                End If
                If el.TagName.ToLower = tagName.ToLower Then
                    Return el
                End If
                el = el.Parent
                If el Is Nothing Then Exit Do
            Loop Until (1 = 0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same walk as FindAncestorByTag; the row and cell handlers below use it to find the enclosing
    ''' td.
    ''' </summary>
    Private Function FindLinkAncestor(ByVal tagName As String) As HtmlElement
        Dim el As System.Windows.Forms.HtmlElement
        If Not _currentElement Is Nothing Then
            el = _currentElement
            Do
                If el.TagName.ToLower = "body" Then
                    Exit Do
                End If
                If el.TagName.ToLower = tagName.ToLower Then
                    Return el
                End If
                el = el.Parent
                If el Is Nothing Then Exit Do
            Loop Until (1 = 0)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the nearest element, starting at the one given, for which IsTableElement is False,
    ''' stopping with Nothing at body.
    ''' </summary>
    Private Function FindBlockAncestor(ByVal element As HtmlElement) As HtmlElement
        Dim el As System.Windows.Forms.HtmlElement
        If Not element Is Nothing Then
            el = element
            Do
                If el.TagName.ToLower = "body" Then
                    Exit Do
                End If
                If Not IsTableElement(el.TagName) Then
                    Return el
                End If
                el = el.Parent
                If el Is Nothing Then Exit Do
            Loop Until (1 = 0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Late-bound recursion up the parents: the first element whose tag matches gives the DOM width
    ''' for "td" or height for "tr", and 0 for any other tag or when body or Nothing is reached
    ''' first.
    ''' </summary>
    Private Function GetDimensionFromParents(ByVal tagName As String, ByVal element As Object) As Integer

        If element Is Nothing Then Return 0 Else If element.TagName.ToLower = "body" Then Return 0

        If element.TagName.ToLower <> tagName.ToLower Then
            Return GetDimensionFromParents(tagName, element.Parent)
        ElseIf tagName.ToLower = "td" Then
            Return element.DomElement.width
        ElseIf tagName.ToLower = "tr" Then
            Return element.DomElement.height
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Same as GetDimensionFromParents, but typed for an HtmlElement start; a non-matching start
    ''' hands its parent to the late-bound version.
    ''' </summary>
    Private Function GetDimensionOfElement(ByVal tagName As String, ByVal element As HtmlElement) As Integer

        If element Is Nothing Then Return 0 Else If element.TagName.ToLower = "body" Then Return 0

        If element.TagName.ToLower <> tagName.ToLower Then
            Return GetDimensionFromParents(tagName, element.Parent)
        ElseIf tagName.ToLower = "td" Then
            Return element.DomElement.width
        ElseIf tagName.ToLower = "tr" Then
            Return element.DomElement.height
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' The search stops with False at body or at a td, so an element is not found outside the table
    ''' cell that holds it.
    ''' </summary>
    Private Function HasAncestorTag(ByVal tagName As String, ByVal element As HtmlElement) As Boolean

        If element Is Nothing Then Return False Else If element.TagName.ToLower = "body" OrElse element.TagName.ToLower = "td" Then Return False


        If element.TagName.ToLower <> tagName.ToLower Then
            Return HasAncestorTag(tagName, element.Parent)
        Else
            Return True
        End If

    End Function
    Private Sub OnInsertLinkMenuClick(sender As Object, e As EventArgs) Handles LinkPropertiesToolStripMenuItem.Click
        Insert_Link()
    End Sub
    Private Sub OnInsertRowAfterClick(sender As Object, e As EventArgs) Handles InsertRowAfterToolStripMenuItem.Click

        ' The new row gets one empty cell for each td found inside the current row; a three-cell
        ' row yields a three-cell row.
        Dim td As HtmlElement = FindLinkAncestor("td")
        Dim post As HtmlElement = FindAncestorByTag("tr")
        If Not td Is Nothing Then
            Try
                Dim tr As HtmlElement = _browser.Document.CreateElement("tr")
                For i = 0 To post.GetElementsByTagName("td").Count - 1
                    tr.AppendChild(_browser.Document.CreateElement("td"))
                Next
                BeginUndoUnit()
                ' Only the insertion is inside the undo unit, so a single undo removes the whole
                ' new row.
                post.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, tr)
                EndUndoUnit()
                RefreshCurrentElement()
                IsDirty = True
            Catch ex As Exception

                ' On any failure the change is dropped and the control is marked clean.
                IsDirty = False
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Mirror of OnInsertRowAfterClick, inserting the new row before the current one.
    ''' </summary>
    Private Sub OnInsertRowBeforeClick(sender As Object, e As EventArgs) Handles InsertRowBeforeToolStripMenuItem.Click
        Dim td As HtmlElement = FindLinkAncestor("td")
        Dim post As HtmlElement = FindAncestorByTag("tr")
        If Not td Is Nothing Then
            Try
                Dim tr As HtmlElement = _browser.Document.CreateElement("tr")
                For i = 0 To post.GetElementsByTagName("td").Count - 1
                    tr.AppendChild(_browser.Document.CreateElement("td"))
                Next
                BeginUndoUnit()
                post.InsertAdjacentElement(HtmlElementInsertionOrientation.BeforeBegin, tr)
                EndUndoUnit()
                RefreshCurrentElement()
                IsDirty = True
            Catch ex As Exception

                IsDirty = False
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Offset 1 places the new column to the right of the current cell.
    ''' </summary>
    Private Sub OnInsertColumnAfterClick(sender As Object, e As EventArgs) Handles InsertColumnAfterToolStripMenuItem.Click
        EditColumn(1, False)
    End Sub

    Private Sub OnInsertColumnBeforeClick(sender As Object, e As EventArgs) Handles InsertColumnBeforeToolStripMenuItem.Click
        EditColumn(0, False)
    End Sub

    ''' <summary>
    ''' Offset 0 deletes the column of the current cell.
    ''' </summary>
    Private Sub OnDeleteColumnClick(sender As Object, e As EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        EditColumn(0, True)
    End Sub

    Private Sub OnInsertCellAfterClick(sender As Object, e As EventArgs) Handles InsertCellAfterToolStripMenuItem.Click
        Dim td As HtmlElement = FindLinkAncestor("td")
        If Not td Is Nothing Then ApplyEdit(Sub() td.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, _browser.Document.CreateElement("td")))
    End Sub

    Private Sub OnInsertCellBeforeClick(sender As Object, e As EventArgs) Handles InsertCellBeforeToolStripMenuItem.Click
        Dim td As HtmlElement = FindLinkAncestor("td")
        If Not td Is Nothing Then ApplyEdit(Sub() td.InsertAdjacentElement(HtmlElementInsertionOrientation.BeforeBegin, _browser.Document.CreateElement("td")))
    End Sub

    Private Sub OnDeleteCellClick(sender As Object, e As EventArgs) Handles DeleteCellToolStripMenuItem.Click
        Dim td As HtmlElement = FindLinkAncestor("td")
        ' The cell is removed through its parent's DOM node, as one undo step.
        If Not td Is Nothing Then ApplyEdit(Sub() td.Parent.DomElement.removeChild(td.DomElement))
    End Sub

    Private Sub OnDeleteRowClick(sender As Object, e As EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Dim tr As HtmlElement = FindAncestorByTag("tr")
        If Not tr Is Nothing Then ApplyEdit(Sub() tr.Parent.DomElement.removeChild(tr.DomElement))
    End Sub

    ''' <summary>
    ''' Inserts a cell into every row of the current table at the current cell's index plus
    ''' offset, or deletes the cell at that index; rows too short for the index are left alone.
    ''' </summary>
    Private Sub EditColumn(ByVal offset As Integer, ByVal delete As Boolean)
        Dim td As HtmlElement = FindLinkAncestor("td")
        Dim table As HtmlElement = FindAncestorByTag("table")
        If td Is Nothing OrElse table Is Nothing Then Exit Sub
        ' The index is fixed once from the current cell, before any row is changed.
        Dim index As Integer = td.DomElement.cellIndex + offset
        ApplyEdit(Sub()
                      Dim rows As Object = table.DomElement.rows
                      For i As Integer = 0 To rows.length - 1
                          If delete AndAlso index < rows.item(i).cells.length Then
                              rows.item(i).deleteCell(index)
                          ElseIf Not delete AndAlso index <= rows.item(i).cells.length Then
                              rows.item(i).insertCell(index)
                          End If
                      Next
                  End Sub)
    End Sub

    ''' <summary>
    ''' Runs one document change as one undo step; a failure reaches the host as OperationError.
    ''' </summary>
    Private Sub ApplyEdit(ByVal change As Action)
        ' If change throws, EndUndoUnit and the dirty flag are skipped and only the error is
        ' reported.
        Try
            BeginUndoUnit()
            change()
            EndUndoUnit()
            RefreshCurrentElement()
            IsDirty = True
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(ApplyEdit), ex.Message))
        End Try
    End Sub

    Private Sub OnTablePropertiesClick(sender As Object, e As EventArgs) Handles TablePropertiesToolStripMenuItem.Click
        Dim table As HtmlElement = FindAncestorByTag("table")
        If table Is Nothing OrElse CheckLicense(sender) Then Exit Sub
        ' The dialog edits the table's DOM element directly; only a dialog that was not cancelled
        ' refreshes the view and marks the control dirty.
        Dim dlg As New frmTableProperties(_dialogCaption)
        AddHandler dlg.ConfigurationError, AddressOf OnConfigurationError
        dlg.TableObject = table.DomElement
        ' _isDialogOpen brackets the modal call so other code can tell a dialog is up.
        _isDialogOpen = True
        dlg.ShowDialog(Me)
        _isDialogOpen = False
        If Not dlg.UserCancelled Then
            RefreshCurrentElement()
            IsDirty = True
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Delete Tag never removes body; CSS Class lists the class rules of the document's style
    ''' sheets, those without an element name and those for the current element's tag.
    ''' </summary>
    Private Sub OnContextDomOpening(sender As Object, e As CancelEventArgs) Handles ContextDom.Opening
        ' With no current element, Delete Tag is disabled.
        DeleteTagToolStripMenuItem.Enabled = Not _currentElement Is Nothing AndAlso _currentElement.TagName.ToLower <> "body"
        CSSClassToolStripMenuItem.DropDownItems.Clear()
        Try
            Dim sheet As New HTMLStyleSheet
            ' Collects the selector text of every rule in every style sheet of the document, then
            ' lists the class rules without an element name followed by those for the current tag.
            Dim sheets As Object = _browser.Document.DomDocument.styleSheets
            For i As Integer = 0 To sheets.length - 1
                For j As Integer = 0 To sheets.item(i).rules.length - 1
                    sheet.Rules.Add(New HTMLStyleSheet.HTMLStyleSheetRule(sheets.item(i).rules.item(j).selectorText))
                Next
            Next
            For Each rule In sheet.ContainsSelectors().Concat(sheet.ContainsSelectors(_currentElement.TagName))
                ' Each item's Tag carries the rule's class for the click handler.
                CSSClassToolStripMenuItem.DropDownItems.Add(rule.selectorText).Tag = rule._Class
            Next
        Catch
        End Try
        ' An empty class list disables the submenu.
        CSSClassToolStripMenuItem.Enabled = CSSClassToolStripMenuItem.DropDownItems.Count > 0
    End Sub

    Private Sub OnContextDomOpened(sender As Object, e As EventArgs) Handles ContextDom.Opened
        ' The DOM menu counts as an open dialog from Opened until Closing, which then returns
        ' focus to the editable element.
        _isDialogOpen = True
    End Sub

    Private Sub OnContextDomClosing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextDom.Closing
        _isDialogOpen = False
        FocusEditableElement(sender, e)
    End Sub

    Private Sub OnCSSClassItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles CSSClassToolStripMenuItem.DropDownItemClicked
        ApplyMenuSetting(sender, e)
    End Sub

    Private Sub OnElementPropertiesClick(sender As Object, e As EventArgs) Handles tsbElementProperties.Click
        If CheckLicense(sender) Then Exit Sub
        ' Toggles element editing; the grid's visibility and the button's check state follow the
        ' flag, and the DOM tool is updated only when turning it on.
        _editingEnabled = Not _editingEnabled
        PropertyGrid1.Visible = _editingEnabled
        tsbElementProperties.Checked = _editingEnabled
        If _editingEnabled Then UpdateToolDom()
    End Sub

    ''' <summary>
    ''' The grid reads the element again when the user comes to edit it.
    ''' </summary>
    Private Sub OnPropertyGridEnter(sender As Object, e As EventArgs) Handles PropertyGrid1.Enter
        PropertyGrid1.Refresh()
    End Sub

    Private Sub OnPrintPreviewClick(sender As Object, e As EventArgs) Handles tsbPrintPreview.Click
        ' Preview runs only when CheckLicense returns False.
        If Not CheckLicense(sender) Then print_Preview()
    End Sub

    ''' <summary>
    ''' The chosen entity goes in at the cursor, or into the source in code view.
    ''' </summary>
    Private Sub OnInsertSymbolClick(sender As Object, e As EventArgs) Handles tsbInsertSymbol.Click
        If CheckLicense(sender) Then Exit Sub
        Dim picker As New Viewer.EntityPickerForm(_dialogCaption)
        AddHandler picker.ErrorOccurred, AddressOf OnConfigurationError
        _isDialogOpen = True
        picker.ShowDialog(Me)
        _isDialogOpen = False
        ' Nothing is inserted when the picker is cancelled or returns an empty string; otherwise
        ' it replaces the selection in whichever view is active.
        If Not picker.IsCancelled() AndAlso picker.GetSelectedUrl() <> "" Then
            If _codeViewActive Then
                RichTextBox1.SelectedText = picker.GetSelectedUrl()
            Else
                InsertAtCursor(picker.GetSelectedUrl(), ed_InsertType.ed_InsertReplaceSelection)
            End If
            IsDirty = True
        End If
        picker.Dispose()
    End Sub

    ''' <summary>
    ''' Raised for every item clicked on ToolStrip1, before or alongside the item's own Click
    ''' handler.
    ''' </summary>
    Public Event CommandsToolbarButtonClicked As CommandsToolbarButtonClickedEventHandler

    Private Sub OnToolbarItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        RaiseEvent CommandsToolbarButtonClicked(Me, New CommandsToolbarButtonClickedEventArgs(e.ClickedItem))
    End Sub

    ''' <summary>
    ''' In code view, Cut and Copy follow the source selection.
    ''' </summary>
    Private Sub OnCodeViewSelectionChanged(sender As Object, e As EventArgs) Handles RichTextBox1.SelectionChanged
        ' Copy stays available in a locked code view, while Cut also needs it unlocked.
        tsbCopy.Enabled = RichTextBox1.SelectionLength > 0
        tsbCut.Enabled = RichTextBox1.SelectionLength > 0 And Not RichTextBox1.Locked
    End Sub

    ''' <summary>
    ''' The host hears of every key released in code view, as in design view.
    ''' </summary>
    Private Sub OnCodeViewKeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox1.KeyUp
        ' The event text comes from the string resources by number.
        RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(StringResources.StringLookup.GetString(29550)))
    End Sub

End Class
End Namespace
