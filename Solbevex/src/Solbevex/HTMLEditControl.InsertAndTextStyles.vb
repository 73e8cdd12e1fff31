' Inserts HTML at or around the current selection in a browser-hosted editor and toggles bold,
' italic, underline and strikethrough. Every edit goes through the MSHTML COM interfaces reached
' from the WebBrowser document's DomDocument. Document changes are wrapped in BeginUndoUnit and
' EndUndoUnit, then RefreshCurrentElement re-resolves _currentElement and the toolbar, and IsDirty
' is set. _currentElement is shared state: the style toggles read it to decide whether the caret
' sits at the end of an already styled element, and RefreshCurrentElement rewrites it after each
' edit. COM references are released with Marshal.ReleaseComObject, each in its own Try.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports Solbevex.mshtml

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Inserts HTMLText relative to the selection, with insertWhere choosing before, after or
    ''' replace. A text or empty selection is handled through a text range, and a control selection
    ''' through a control range and its common parent element. An empty HTMLText skips the edit but
    ''' still refreshes the current element and marks the control dirty.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub InsertAtCursor(ByVal HTMLText As String, ByVal insertWhere As ed_InsertType)

        'Inserts passed HTML string to the required place
        Dim iObjRange As mshtml.IHTMLTxtRange
        Dim iObjCtrlRange As mshtml.IHTMLControlRange
        Dim objNewElement As HtmlElement
        Dim iHTMLDoc As IHTMLDocument2

        ' Purpose is to insert html at the cursor position of the editor
        If Len(HTMLText) <> 0 Then

            ' If the DIV cannot be created or the document cannot be cast, the method releases
            ' what it holds and exits before the refresh and IsDirty steps run.
            Try
                objNewElement = _browser.Document.CreateElement("DIV")
                ' The DIV only parses the markup; its InnerHtml is what gets pasted. The markers
                ' are stripped first.
                objNewElement.InnerHtml = HTMLText.Replace("#RT_", Nothing).Replace("#END", Nothing)
                iHTMLDoc = CType(_browser.Document.DomDocument, IHTMLDocument2)
            Catch
                ' At this point only iHTMLDoc can have been assigned, because both ranges are
                ' still Nothing.
                Try
                    If iHTMLDoc IsNot Nothing Then Marshal.ReleaseComObject(iHTMLDoc)
                Catch
                End Try
                Try
                    If iObjRange IsNot Nothing Then Marshal.ReleaseComObject(iObjRange)
                Catch
                End Try
                Try
                    If iObjCtrlRange IsNot Nothing Then Marshal.ReleaseComObject(iObjCtrlRange)
                Catch
                End Try

                Exit Sub
            End Try
            Try
                ' Uses late binding through CObj. Any selection type other than "Text" or "None"
                ' falls to the control-range branch.
                If CObj(iHTMLDoc).selection.Type = "Text" Or CObj(iHTMLDoc).selection.Type = "None" Then
                    iObjRange = CType(CObj(iHTMLDoc).selection.createRange, mshtml.IHTMLTxtRange)
                    ' A bare caret gives an empty htmlText, so it takes one of the no-selection
                    ' branches. With a real selection, an insertWhere value outside the three
                    ' handled ones pastes nothing.
                    If CObj(iObjRange).htmlText IsNot Nothing AndAlso Len(CObj(iObjRange).htmlText) <> 0 Then
                        'has selection
                        If insertWhere = ed_InsertType.ed_InsertAfterSelection Then
                            ' collapse(False) shrinks the range to its end point, so the paste
                            ' lands after the selection and leaves it intact. collapse(True)
                            ' further down uses the start point instead.
                            iObjRange.collapse(False)
                            BeginUndoUnit()
                            iObjRange.pasteHTML(objNewElement.InnerHtml)
                            EndUndoUnit()
                        ElseIf insertWhere = ed_InsertType.ed_InsertBeforeSelection Then
                            iObjRange.collapse(True)
                            BeginUndoUnit()
                            iObjRange.pasteHTML(objNewElement.InnerHtml)
                            EndUndoUnit()
                        ElseIf insertWhere = ed_InsertType.ed_InsertReplaceSelection Then
                            BeginUndoUnit()
                            ' Clearing the selection deletes the selected content first, so
                            ' pasteHTML fills the emptied spot.
                            CObj(iHTMLDoc).selection.Clear()
                            iObjRange.pasteHTML(objNewElement.InnerHtml)
                            EndUndoUnit()
                        End If
                    ElseIf IsSpecialTag(_currentElement.TagName) Then
                        'no selection, special case
                        BeginUndoUnit()
                        ' A placeholder SPAN is appended to _currentElement, and its OuterHtml is
                        ' then replaced by the markup. This puts the content at the end of that
                        ' element rather than at the caret.
                        _currentElement.AppendChild(_browser.Document.CreateElement("SPAN")).OuterHtml = objNewElement.InnerHtml
                        EndUndoUnit()
                    Else
                        'no selection, normal case
                        BeginUndoUnit()
                        iObjRange.pasteHTML(objNewElement.InnerHtml)
                        EndUndoUnit()
                    End If
                Else
                    ' A control selection, such as a selected image, cannot be pasted into
                    ' directly. The insert works on the element that contains the selected
                    ' controls.
                    iObjCtrlRange = CType(CObj(iHTMLDoc).selection.createRange, mshtml.IHTMLControlRange)
                    If insertWhere = ed_InsertType.ed_InsertAfterSelection Then
                        BeginUndoUnit()
                        ' "AfterEnd" places the markup right after the common parent's closing
                        ' tag. "BeforeBegin" below places it right before its opening tag.
                        iObjCtrlRange.commonParentElement().insertAdjacentHTML("AfterEnd", objNewElement.InnerHtml)
                        EndUndoUnit()
                    ElseIf insertWhere = ed_InsertType.ed_InsertBeforeSelection Then
                        BeginUndoUnit()
                        iObjCtrlRange.commonParentElement().insertAdjacentHTML("BeforeBegin", objNewElement.InnerHtml)
                        EndUndoUnit()
                    ElseIf insertWhere = ed_InsertType.ed_InsertReplaceSelection Then
                        BeginUndoUnit()
                        CObj(iHTMLDoc).selection.Clear()
                        ' After the control selection is cleared, the selection yields a text
                        ' range, and the markup is pasted there.
                        iObjRange = CType(CObj(iHTMLDoc).selection.createRange, mshtml.IHTMLTxtRange)
                        iObjRange.pasteHTML(objNewElement.InnerHtml)
                        EndUndoUnit()
                    End If

                End If
            Catch ex As Exception
                ' A failed insert still closes its undo step and is reported to the host.
                EndUndoUnit()
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(InsertAtCursor), ex.Message))
            End Try

        End If

        ' Runs on success, on a caught failure and on empty input alike, so the toolbar always
        ' matches the caret afterwards.
        RefreshCurrentElement()

        Me.IsDirty = True

        Try
            If iHTMLDoc IsNot Nothing Then Marshal.ReleaseComObject(iHTMLDoc)
        Catch
        End Try
        Try
            If iObjRange IsNot Nothing Then Marshal.ReleaseComObject(iObjRange)
        Catch
        End Try
        Try
            If iObjCtrlRange IsNot Nothing Then Marshal.ReleaseComObject(iObjCtrlRange)
        Catch
        End Try

    End Sub
#Region "Formatting buttons"

    ''' <summary>
    ''' On Error Resume Next lets any failing COM call fall through to the next statement. If bold
    ''' is active and the caret is at the end of the bold element, the caret is moved past that
    ''' element so new typing is not bold. Otherwise the bold command toggles it. With bold inactive
    ''' and no selection, a bold SPAN holding a non-breaking space is inserted and the caret is
    ''' placed inside it.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub bold_document()

        On Error Resume Next
        If _browser.Document.DomDocument.queryCommandEnabled("bold") Then

            If _browser.Document.DomDocument.queryCommandState("bold") = True Then
                If IsCaretAfterElement(_currentElement) Then
                    MoveCursorToElement(_currentElement, ELEM_ADJ.ELEM_ADJ_AfterEnd)
                Else

                    _browser.Document.ExecCommand("bold", False, True)

                End If


            ElseIf _browser.Document.DomDocument.selection.type = "None" Then
                BeginUndoUnit()
                ' The caret goes to just inside the start of the element returned by
                ' InsertHTMLElement, so the next keystrokes are typed into the new markup.
                MoveCursorToElement(InsertHTMLElement("<SPAN><B>&nbsp;</B></SPAN>"), ELEM_ADJ.ELEM_ADJ_AfterBegin)
                EndUndoUnit()
            Else
                _browser.Document.ExecCommand("bold", False, True)
            End If
            RefreshCurrentElement()
            Me.IsDirty = True

        End If
    End Sub

    ''' <summary>
    ''' When the caret is visible and _currentElement is set, the element is re-resolved from the
    ''' point at the caret position. A result that is Nothing, BODY or HTML becomes the document
    ''' body, and any exception sets it to Nothing. When the caret is hidden and text is selected,
    ''' the selection range's parent element is used instead. A visible caret with a Nothing
    ''' _currentElement leaves it Nothing.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Sub RefreshCurrentElement()
        If IsCaretVisible() Then

            If Not (_currentElement = Nothing) Then
                Try
                    ' An element already resolved to HTML is not looked up again. The next check
                    ' then maps it to the body.
                    If _currentElement.TagName.ToLower <> "html" Then
                        _currentElement = _browser.Document.GetElementFromPoint(GetCaretPosition())
                    End If
                    If _currentElement Is Nothing OrElse _currentElement.TagName.ToLower = "body" OrElse _currentElement.TagName.ToLower = "html" Then
                        _currentElement = _browser.Document.Body
                    End If
                Catch
                    _currentElement = Nothing
                End Try
            End If

        ElseIf _browser.Document.DomDocument.selection.type = "Text" Then

            Try
                Dim iObjRange As mshtml.IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, mshtml.IHTMLTxtRange)
                _currentElement = CreateHtmlElement(iObjRange.parentElement(), _browser)
            Catch ex As Exception
                _currentElement = Nothing
            End Try

        End If
        RefreshToolbarState()
    End Sub

    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub Italic_document()

        On Error Resume Next
        If _browser.Document.DomDocument.queryCommandEnabled("Italic") Then
            If _browser.Document.DomDocument.queryCommandState("Italic") = True Then
                If IsCaretAfterElement(_currentElement) Then
                    MoveCursorToElement(_currentElement, ELEM_ADJ.ELEM_ADJ_AfterEnd)
                Else
                    _browser.Document.ExecCommand("Italic", False, True)
                End If
            ElseIf _browser.Document.DomDocument.selection.type = "None" Then
                BeginUndoUnit()
                MoveCursorToElement(InsertHTMLElement("<SPAN><I>&nbsp;</I></SPAN>"), ELEM_ADJ.ELEM_ADJ_AfterBegin)
                EndUndoUnit()
            Else
                _browser.Document.ExecCommand("Italic", False, True)
            End If
            RefreshCurrentElement()
            Me.IsDirty = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Places one markup pointer just inside the end of e and another at the caret. Returns True
    ''' when the caret is at or to the right of the first pointer. For "&lt;b&gt;abc|&lt;/b&gt;" the
    ''' pointers are equal, so the result is True; with the caret between b and c it is False. Any
    ''' failure raises OperationError, and the result stays False.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function IsCaretAfterElement(ByVal e As HtmlElement) As Boolean

        Dim mrkup As IHTMLCaret, mrkpStart As mshtml.IMarkupPointer = Nothing, mrkpCaret As mshtml.IMarkupPointer
        Dim mrkupServices As IMarkupServices = Nothing
        Dim doc As IDisplayServices = Nothing
        Dim isNext As Boolean
        Try
            Dim iHTMLDoc As IHTMLDocument2 = CType(_browser.Document.DomDocument, IHTMLDocument2)
            doc = CType(iHTMLDoc, IDisplayServices)
            mrkupServices = CType(iHTMLDoc, IMarkupServices)

        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("selection.createRange()", ex.Message))
        End Try

        Try
            mrkupServices.CreateMarkupPointer(mrkpStart)
            ' ELEM_ADJ_BeforeEnd sets the pointer just before e's closing tag, which is the last
            ' position where typed text still belongs to e.
            mrkpStart.MoveAdjacentToElement(e.DomElement, ELEM_ADJ.ELEM_ADJ_BeforeEnd)
            mrkupServices.CreateMarkupPointer(mrkpCaret)
            doc.GetCaret(mrkup)
            mrkup.MoveMarkupPointerToCaret(mrkpCaret)
            ' The comparison result is written into isNext through its out parameter.
            mrkpCaret.IsRightOfOrEqualTo(mrkpStart, isNext)
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("GetCaret", ex.Message))
        End Try

        Try
            Marshal.ReleaseComObject(mrkupServices)
            Marshal.ReleaseComObject(mrkpStart)
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("Marshal.ReleaseComObject", ex.Message))
        End Try
        Return isNext
    End Function

#Region " Menu items "


    ''' <summary>
    ''' Same flow as bold_document, using the "Underline" command and a U element.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub Underline_document()
        On Error Resume Next

        If _browser.Document.DomDocument.queryCommandEnabled("Underline") Then
            If _browser.Document.DomDocument.queryCommandState("Underline") = True Then
                If IsCaretAfterElement(_currentElement) Then
                    MoveCursorToElement(_currentElement, ELEM_ADJ.ELEM_ADJ_AfterEnd)
                Else
                    _browser.Document.ExecCommand("Underline", False, True)
                End If
            ElseIf _browser.Document.DomDocument.selection.type = "None" Then
                BeginUndoUnit()
                MoveCursorToElement(InsertHTMLElement("<SPAN><U>&nbsp;</U></SPAN>"), ELEM_ADJ.ELEM_ADJ_AfterBegin)
                EndUndoUnit()
            Else
                _browser.Document.ExecCommand("Underline", False, True)

            End If
            RefreshCurrentElement()
            Me.IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as bold_document, using the "StrikeThrough" command and a strike element.
    ''' </summary>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub Strikeout_document()

        On Error Resume Next

        If _browser.Document.DomDocument.queryCommandEnabled("StrikeThrough") Then
            If _browser.Document.DomDocument.queryCommandState("StrikeThrough") = True Then
                If IsCaretAfterElement(_currentElement) Then
                    MoveCursorToElement(_currentElement, ELEM_ADJ.ELEM_ADJ_AfterEnd)
                Else
                    _browser.Document.ExecCommand("StrikeThrough", False, True)
                End If
            ElseIf _browser.Document.DomDocument.selection.type = "None" Then
                BeginUndoUnit()
                ' The inserted tag is strike, while the command state checked above is
                ' "StrikeThrough". Typing inside the placeholder is struck through.
                MoveCursorToElement(InsertHTMLElement("<SPAN><strike>&nbsp;</strike></SPAN>"), ELEM_ADJ.ELEM_ADJ_AfterBegin)
                EndUndoUnit()
            Else
                _browser.Document.ExecCommand("StrikeThrough", False, True)
            End If
            RefreshCurrentElement()
            Me.IsDirty = True
        End If


    End Sub


#End Region

End Class
End Namespace
