Imports System.Security
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

#Region "Variable Declarations"
#End Region ' Variable Declarations

#Region ""

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> Private Function IsCaretVisible() As Boolean
        'Return true if caret visible (focus on control)
        Dim cService As mshtml.IDisplayServices = Nothing
        Dim caret As mshtml.IHTMLCaret = Nothing
        Try
            'Try and obtain the caret and query its visibility
            cService = CType(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2), mshtml.IDisplayServices)
            cService.GetCaret(caret)
            Dim lVisible As Integer = 0
            caret.IsVisible(lVisible)
            ' Any nonzero value counts as visible; zero leaves the function at its default of
            ' False.
            If lVisible <> 0 Then
                IsCaretVisible = True
            End If
        Catch eX As Exception
            'Can't obtain: report as not visible
            IsCaretVisible = False
        End Try
        Try
            Marshal.ReleaseComObject(cService)
            Marshal.ReleaseComObject(caret)
        Catch
        End Try
    End Function

    ''' <summary>
    ''' This runs even when placing the caret fails, so the focused element and tool state follow
    ''' Element either way.
    ''' </summary>
    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> Public Sub MoveCursorToElement(ByVal Element As HtmlElement, ByVal Adjacency As ELEM_ADJ)
        'Place the cursor somewhere in or near TheElement
        PlaceCaretAdjacentTo(Element, Adjacency)
        'Update our focused element
        _currentElement = Element
        UpdateToolDom()
    End Sub


    ''' <summary>
    ''' Move the caret to a specified location using MSHTML
    ''' </summary>
    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> Private Sub PlaceCaretAdjacentTo(ByVal e As HtmlElement, ByVal o As ELEM_ADJ)
        ' Any failure jumps to HandleError, which resumes at ReleaseObjects, so the remaining
        ' steps are skipped, including updating _currentElement and UpdateToolDom.
        On Error GoTo HandleError
        Dim LocationRange As mshtml.IHTMLTxtRange
        Dim BegSelectMarkup As mshtml.IMarkupPointer = Nothing
        Dim EndSelectMarkup As mshtml.IMarkupPointer = Nothing
        Dim CurrentCaret As mshtml.IHTMLCaret = Nothing
        Dim SelectAnchor As mshtml.IDisplayPointer = Nothing
        Dim DocObj As mshtml.IHTMLDocument2 = CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)
        Dim DisplaySvc As mshtml.IDisplayServices = CType(DocObj, mshtml.IDisplayServices)   'Our display services
        Dim MarkupSvc As mshtml.IMarkupServices = CType(DocObj, mshtml.IMarkupServices)      'Our markup services

        'Get the current selection
        If DocObj.selection.type <> "None" Then
            DocObj.selection.empty()
        End If
        LocationRange = CType(DocObj.selection.createRange(), mshtml.IHTMLTxtRange)
        DisplaySvc.GetCaret(CurrentCaret)       'Get the current caret
        DisplaySvc.CreateDisplayPointer(SelectAnchor) 'Initialize a new display pointer
        MarkupSvc.CreateMarkupPointer(BegSelectMarkup)   'Get a couple of markup pointers to help with the range selection
        MarkupSvc.CreateMarkupPointer(EndSelectMarkup)
        ' -1 places the pointer at the container's start and 0 at its end, so the range first
        ' spans the whole container.
        BegSelectMarkup.MoveToContainer(MarkupSvc, -1)
        EndSelectMarkup.MoveToContainer(MarkupSvc, 0)
        MarkupSvc.MoveRangeToPointers(BegSelectMarkup, EndSelectMarkup, LocationRange)
        'Set the start of the range as left gravity so that it stays with the same text when text is entered
        BegSelectMarkup.Gravity(1)

        'Move both pointers adjacent to the element
        BegSelectMarkup.MoveAdjacentToElement(e.DomElement, o)
        ' Both pointers sit at the same spot, so the range collapses to an insertion point and no
        ' text is selected.
        EndSelectMarkup.MoveAdjacentToElement(e.DomElement, o)
        SelectAnchor.MoveToMarkupPointer(BegSelectMarkup, Nothing)
        SelectAnchor.PositionMarkupPointer(BegSelectMarkup)

        'Set the caret at the beginning of the selection
        MarkupSvc.MoveRangeToPointers(BegSelectMarkup, EndSelectMarkup, LocationRange)
        LocationRange.select()
        SelectAnchor.MoveToMarkupPointer(BegSelectMarkup, Nothing)
        SelectAnchor.PositionMarkupPointer(BegSelectMarkup)
        CurrentCaret.MoveMarkupPointerToCaret(BegSelectMarkup)

        'Anchor it adjacent to the start of the good range
        CurrentCaret.MoveCaretToPointer(SelectAnchor, -1, mshtml.CARET_DIRECTION.CARET_DIRECTION_SAME)       'Move the caret
        CurrentCaret.Show(-1)
        _currentElement = e
        UpdateToolDom()
ReleaseObjects:
        ' Pointers never created are still Nothing, and their failed release must not stop the
        ' releases after it.
        On Error Resume Next
        ' The markup and display services are the document's one wrapper, released once.
        Marshal.ReleaseComObject(MarkupSvc)        'Release COM objects
        Marshal.ReleaseComObject(BegSelectMarkup)
        Marshal.ReleaseComObject(EndSelectMarkup)
        Marshal.ReleaseComObject(LocationRange)
        Marshal.ReleaseComObject(CurrentCaret)
        Marshal.ReleaseComObject(SelectAnchor)
        Exit Sub
HandleError:
        Resume ReleaseObjects
    End Sub

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> Private Sub RestoreCaretPosition()
        'Anchor a display pointer at the current caret position
        On Error GoTo HandleError
        Dim CaretPosition As mshtml.IMarkupPointer = Nothing
        Dim CurrentCaret As mshtml.IHTMLCaret = Nothing
        Dim SelectAnchor As mshtml.IDisplayPointer = Nothing
        Dim DocObj As mshtml.IHTMLDocument2 = CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)
        Dim DisplaySvc As mshtml.IDisplayServices = CType(DocObj, mshtml.IDisplayServices)   'Our display services
        Dim MarkupSvc As mshtml.IMarkupServices = CType(DocObj, mshtml.IMarkupServices)      'Our markup services

        'Get the current caret
        DisplaySvc.GetCaret(CurrentCaret)
        DisplaySvc.CreateDisplayPointer(SelectAnchor) 'Initialize a new display pointer

        'Set caret position
        MarkupSvc.CreateMarkupPointer(CaretPosition)
        CaretPosition.MoveToContainer(MarkupSvc, -1)
        'Set caret gravity as left so text and elements added later should add to the left as the text is typed
        CaretPosition.Gravity(1)
        'Move the pointer to the caret
        CurrentCaret.MoveMarkupPointerToCaret(CaretPosition)
        'Anchor it adjacent to the start of the good range
        SelectAnchor.MoveToMarkupPointer(CaretPosition, Nothing)

ReleaseObjects:
        'And release all the com stuff; the markup and display services are the document's one wrapper
        On Error Resume Next
        Marshal.ReleaseComObject(MarkupSvc)
        Marshal.ReleaseComObject(CaretPosition)
        Marshal.ReleaseComObject(CurrentCaret)
        Marshal.ReleaseComObject(SelectAnchor)
        Exit Sub
HandleError:
        Resume ReleaseObjects
    End Sub
#End Region ' ""

#Region " MouseUp "

    Private Shared Function IsBrowsableLink(ByVal href As String) As Boolean
        'Only hand web and mail addresses over to the shell
        Dim target As Uri = Nothing
        ' Relative or unparsable hrefs are rejected, so only absolute http, https, ftp and mailto
        ' links reach the shell.
        If String.IsNullOrEmpty(href) OrElse Not Uri.TryCreate(href, UriKind.Absolute, target) Then
            Return False
        End If
        Return target.Scheme = Uri.UriSchemeHttp OrElse
               target.Scheme = Uri.UriSchemeHttps OrElse
               target.Scheme = Uri.UriSchemeFtp OrElse
               target.Scheme = Uri.UriSchemeMailto
    End Function

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> Private Sub HandleEditorMouseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cancel As Boolean
        Dim KeyPressed As EditorKeys
        Dim SrcElement As HtmlElement = Nothing
        ' The window event is late bound, so its members are resolved at run time and may throw.
        Dim o As Object = _browser.GetWindowEvent()
        Try
            KeyPressed.Keycode = 0
            KeyPressed.Shift = o.shiftKey
            KeyPressed.Control = o.ctrlKey
            KeyPressed.Alt = o.altKey
        Catch
            ' A failed read resets all key fields to their defaults instead of keeping a partly
            ' filled set.
            KeyPressed = Nothing   'Watch out for invalid enums
        End Try

        If _isReadOnly Then
            ' In read-only mode the browser's default mouse-up handling is cancelled and nothing
            ' else runs.
            o.returnValue = False
        Else
            Dim button As Integer = o.button
            Dim clicks As Integer = 0
            Dim CancelArgs As CancellableUserInteractionEventsArgs
            'Pass on the mouseup event to the base control; the browser's code times Left is the button
            MyBase.OnMouseUp(New MouseEventArgs(CType(button * MouseButtons.Left, MouseButtons), clicks, _browser.GetCursorPosition.X, _browser.GetCursorPosition.Y, 0))
            If UserInteractionEvent IsNot Nothing Then
                UserInteractionEvent.Invoke(Me, New UserInteractionEventsArgs(USER_PREVIEWCLICK))
            End If
            CancelArgs = New CancellableUserInteractionEventsArgs(USER_PREVIEWCLICK, cancel, KeyPressed)
            If CancellableUserInteractionEvent IsNot Nothing Then
                CancellableUserInteractionEvent.Invoke(Me, CancelArgs)
            End If
            Try
                ' The link check and the launch share one Try; if either fails, the click goes on
                ' to normal handling.
                If o.ctrlKey And Not o.altLeft AndAlso FindAncestorByTag("a") IsNot Nothing AndAlso
                   IsBrowsableLink(FindAncestorByTag("a").GetAttribute("href")) Then
                    System.Diagnostics.Process.Start( _
                        New System.Diagnostics.ProcessStartInfo With {
                            .FileName = FindAncestorByTag("a").GetAttribute("href"),
                            .UseShellExecute = True})
                    o.returnValue = False
                    _browser.Document.ExecCommand("ContentEditable", False, True)
                    ' Skips all caret handling; the event object is released at ReleaseEvent.
                    GoTo ReleaseEvent
                End If
            Catch
            End Try

            Try
                Dim loc As New Drawing.Point(CInt(o.clientX), CInt(o.clientY))
                SrcElement = _browser.Document.GetElementFromPoint(loc)
                If o.clientX > _browser.Document.Body.ScrollRectangle.Width Then
                    ' clicked beside the body: drop the focused element
                    _currentElement = Nothing
                    HideCaret()
                    GoTo ReleaseEvent
                End If
                ' Cancel is checked only after the beside-body test, so a cancelled click beside
                ' the body still clears the focused element.
                If CancelArgs.Cancel Then
                    o.returnValue = False 'prevent other mouseup handling from happening
                    GoTo ReleaseEvent
                End If
            Catch ex As Exception
                If OperationErrorEvent IsNot Nothing Then
                    OperationErrorEvent.Invoke(Me, New OperationErrorEventArgs("MoseUp-Event-Handler", ex.Message))
                End If
            End Try
            ' The event object is released here because the exits further down, including Exit
            ' Sub, bypass ReleaseEvent.
            If o IsNot Nothing Then
                Try
                    Marshal.ReleaseComObject(o)
                Catch
                End Try
            End If
            ' If We are pointing to a TEXT selection in the document, then
            ' restore the caret on that selection and exit
            Try
                ' A text selection is restored and the handler exits, so the image handling below
                ' runs only when there is no text range with HTML.
                If TypeOf _browser.Document.DomDocument.selection.createRange Is mshtml.IHTMLTxtRange AndAlso
                   CType(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2).selection.createRange, mshtml.IHTMLTxtRange).htmlText IsNot Nothing Then
                    Dim xDomDoc2 As mshtml.IHTMLDocument2 = CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)
                    Dim TextSel As mshtml.IHTMLTxtRange = CType(xDomDoc2.selection.createRange, mshtml.IHTMLTxtRange)
                    Dim CurrentStart As mshtml.IMarkupPointer
                    Dim CurrentEnd As mshtml.IMarkupPointer
                    Dim CurrentSelection As mshtml.IHTMLCaret
                    Dim CurrentAnchor As mshtml.IDisplayPointer
                    Dim xDisplaySvc As mshtml.IDisplayServices = CType(xDomDoc2, mshtml.IDisplayServices)
                    Dim xMarkupSvc As mshtml.IMarkupServices = CType(xDomDoc2, mshtml.IMarkupServices)
                    xMarkupSvc.CreateMarkupPointer(CurrentStart)
                    xMarkupSvc.CreateMarkupPointer(CurrentEnd)
                    xMarkupSvc.MovePointersToRange(TextSel, CurrentStart, CurrentEnd)
                    xDisplaySvc.GetCaret(CurrentSelection)
                    xDisplaySvc.CreateDisplayPointer(CurrentAnchor)
                    CurrentAnchor.PositionMarkupPointer(CurrentStart)
                    CurrentSelection.MoveMarkupPointerToCaret(CurrentStart)
                    CurrentSelection.MoveCaretToPointer(CurrentAnchor, -1, mshtml.CARET_DIRECTION.CARET_DIRECTION_INDETERMINATE)
                    CurrentSelection.Show(-1)
                    TextSel.select()
                    Marshal.ReleaseComObject(TextSel)
                    Marshal.ReleaseComObject(CurrentStart)
                    Marshal.ReleaseComObject(CurrentEnd)
                    Marshal.ReleaseComObject(CurrentSelection)
                    Marshal.ReleaseComObject(CurrentAnchor)
                    Marshal.ReleaseComObject(xDisplaySvc)
                    Marshal.ReleaseComObject(xMarkupSvc)
                    Exit Sub
                End If
            Catch ex As Exception
                If OperationErrorEvent IsNot Nothing Then
                    OperationErrorEvent.Invoke(Me, New OperationErrorEventArgs("Moseup_Doc.selection.createRange:htmlText", ex.Message))
                End If
            End Try


            If Not IsNothing(SrcElement) AndAlso
               SrcElement.TagName.ToLower = "img" Then
                Dim AppendBlock As Boolean = True

                Try
                    ' AppendBlock starts True and becomes False when the body is empty or its last
                    ' child is not inline.
                    If Not _browser.Document.Body.Children.Count = 0 Then

                        If Not IsInlineTag(_browser.Document.Body.Children.Item(_browser.Document.Body.Children.Count - 1).TagName.ToLower) Then
                            AppendBlock = False
                        End If
                    Else
                        AppendBlock = False
                    End If

                    ' Is last element the simple block type ?
                    If _browser.Document.Body.Children.Count <> 0 Then
                        ' A simple block as the last child overrides the test above: an empty one
                        ' takes the caret, a filled one gets a new paragraph after it. For
                        ' example, a last child of <p></p> receives the caret, while <p>text</p>
                        ' gets a new empty block appended.
                        If IsSimpleBlockTag(_browser.Document.Body.Children.Item(_browser.Document.Body.Children.Count - 1).TagName.ToLower) Then
                            ' In VB, comparing a String to Nothing with = is also true for "", so
                            ' an empty block counts here.
                            If _browser.Document.Body.Children.Item(_browser.Document.Body.Children.Count - 1).InnerHtml = Nothing Then
                                AppendBlock = False
                            Else
                                AppendBlock = True
                            End If
                        End If
                    End If

                    If AppendBlock Then
                        ' yes : append our empty paragraph with focus to end of document
                        Dim placeholder As HtmlElement
                        ' The new block matches the default format: P when it is "P", otherwise
                        ' div.
                        If _defaultFormat = "P" Then
                            placeholder = _browser.Document.CreateElement("P")
                        Else
                            placeholder = _browser.Document.CreateElement("div")
                        End If
                        placeholder.InnerHtml = ""
                        ' Wrapping the insert in one undo unit lets a single undo remove the added
                        ' block.
                        BeginUndoUnit()

                        _browser.Document.Body.InsertAdjacentElement(HtmlElementInsertionOrientation.BeforeEnd, placeholder)
                        EndUndoUnit()
                        SrcElement = placeholder
                        ' Appending changes the document, so it is marked modified.
                        IsDirty = True
                    Else
                        If _browser.Document.Body.Children.Count = 0 Then ' end is not empty block type
                            SrcElement = _browser.Document.Body
                        Else ' place caret on last element
                            SrcElement = _browser.Document.Body.Children.Item(_browser.Document.Body.Children.Count - 1)
                        End If
                    End If
                    _currentElement = SrcElement
                    ' The element is focused before the caret is placed inside or next to it.
                    _currentElement.Focus()

                    If AppendBlock Then
                        ' cursor now at last position in document
                        PlaceCaretAdjacentTo(SrcElement, ELEM_ADJ.ELEM_ADJ_BeforeEnd)
                    ElseIf SrcElement.TagName.ToLower = "body" Then
                        ' place cursor at end of the body
                        PlaceCaretAdjacentTo(SrcElement, ELEM_ADJ.ELEM_ADJ_BeforeEnd)
                    ElseIf IsInlineTag(SrcElement.TagName.ToLower) Then
                        ' must place cursor after IMG and other in-line elements
                        PlaceCaretAdjacentTo(SrcElement, ELEM_ADJ.ELEM_ADJ_AfterEnd)
                    Else
                        ' place cursor at end of block element
                        PlaceCaretAdjacentTo(SrcElement, ELEM_ADJ.ELEM_ADJ_BeforeEnd)
                    End If
                Catch ex As Exception
                    If OperationErrorEvent IsNot Nothing Then
                        OperationErrorEvent.Invoke(Me, New OperationErrorEventArgs("SeelctEnd:Document.Body.Children:count:innerhtml", ex.Message))
                    End If
                End Try
            End If
            Exit Sub
        End If
' Reached only by GoTo, on paths where the event object has not yet been released.
ReleaseEvent:
        If o IsNot Nothing Then
            Marshal.ReleaseComObject(o)
        End If
    End Sub

#End Region ' MouseUp

End Class 'HTMLEditControl
End Namespace
