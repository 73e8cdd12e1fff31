' Handles key presses for an HTML editing control that hosts a browser, reading the browser's
' window event and deciding which keys it takes over. Listeners get the key first through
' UserInteractionEvent and then through CancellableUserInteractionEvent, before the control's own
' handling runs. The key is then relayed to the base OnKeyDown. Edit keys are routed to the
' clipboard, deletion, indent and table-navigation helpers. When highlighting is enabled, a final
' pass can set the return value from the highlight state.
Imports Solbevex.mshtml
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions


Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Holds the markup services, the stored selection range and the pending flag that the
    ''' highlight pass at the end of HandleKeyDown reads and sets.
    ''' </summary>
    Private _highlightState As HighlightContext

    ''' <summary>
    ''' The LinkDemand requires the immediate caller to hold unmanaged-code permission, because the
    ''' handler drives COM objects directly.
    ''' </summary>
    <SecurityCritical()>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function HandleKeyDown(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        ' Any failing late-bound browser call skips to the next statement, so the handler still
        ' reaches the release of kevent and returns.
        On Error Resume Next
        Dim Handled As Boolean, bMyProcess As Boolean = True
        Dim pressedKeys As New EditorKeys, kevent As Object = _browser.GetWindowEvent()
        pressedKeys.Keycode = kevent.keyCode
        pressedKeys.Shift = kevent.shiftKey
        pressedKeys.Control = kevent.ctrlKey
        pressedKeys.Alt = kevent.altKey
        ' A zero keyCode from the window event falls back to the browser's own record of the
        ' pressed key.
        If kevent.keyCode = 0 Then pressedKeys.Keycode = _browser.GetPressedKey()
        Dim b As CancellableUserInteractionEventsArgs
        Dim relaye As KeyEventArgs

        If Not UserInteractionEvent Is Nothing Then UserInteractionEvent.Invoke(Me, New UserInteractionEventsArgs(ev_KeyDown, pressedKeys))

        ' Handled is never set before this point, so listeners start from an uncancelled state and
        ' only b.Cancel can stop processing.
        b = New CancellableUserInteractionEventsArgs(ev_KeyDown, Handled, pressedKeys)
        If Not CancellableUserInteractionEvent Is Nothing Then CancellableUserInteractionEvent.Invoke(Me, b)

        ' In read-only mode the default browser action is suppressed and the key is not relayed,
        ' so the method returns True.
        If _isReadOnly = True Then
            kevent.returnValue = False
        Else
            relaye = pressedKeys.GetKeyEventArgData

            MyBase.OnKeyDown(relaye)

            ' This path returns early, so it must release kevent itself; otherwise only the
            ' release at the end of the method runs.
            If b.Cancel Or relaye.SuppressKeyPress Then
                kevent.returnValue = False
                RefreshToolbarState()
                If Not kevent Is Nothing Then Marshal.ReleaseComObject(kevent)
                Return False
            End If

            ' Enter is only sent when scripts are allowed, and its default action is suppressed
            ' only if SendEnterCharacter reports success; Enter never reaches the highlight pass,
            ' which sits in the Else branch.
            If kevent.keyCode = Keys.Enter Then
                If _allowScripts = True Then
                    If SendEnterCharacter() Then kevent.returnValue = False
                End If
            Else
                If kevent.keyCode = Keys.F5 Then
                    kevent.returnValue = False
                    bMyProcess = False
                ElseIf kevent.keyCode = Keys.Delete Then
                    HandleDeleteKey()
                    kevent.returnValue = False
                    bMyProcess = False
                ElseIf kevent.keyCode = Keys.Back Then
                    HandleBackspace()
                    kevent.returnValue = False
                    bMyProcess = False
                ElseIf kevent.keyCode = Keys.Tab Then
                    ' Inside a table, Tab and Shift+Tab move between cells; elsewhere they indent
                    ' or outdent.
                    If Not FindLinkAncestor("TABLE") Is Nothing Then
                        If kevent.shiftKey = True Then
                            MoveToAdjacentCell(False)
                        Else
                            MoveToAdjacentCell()
                        End If
                    Else
                        If kevent.shiftKey = True Then
                            Outdent_document()
                        Else
                            Indent_document()
                        End If
                    End If

                    kevent.returnValue = False
                    bMyProcess = False
                ElseIf kevent.ctrlKey And Not kevent.altKey Then
                    If kevent.keyCode = Keys.V Then
                        paste_document()
                        kevent.returnValue = False
                        bMyProcess = False
                    ElseIf kevent.keyCode = Keys.C Then
                        copy_document()
                        kevent.returnValue = False
                        bMyProcess = False
                    ElseIf kevent.keyCode = Keys.X Then
                        cut_document()
                        kevent.returnValue = False
                        bMyProcess = False
                    ElseIf pressedKeys.Keycode = Keys.P Then
                        If Not UserInteractionEvent Is Nothing Then UserInteractionEvent.Invoke(Me, New UserInteractionEventsArgs("PrintOut"))
                        kevent.returnValue = False
                        kevent.cancelBubble = True
                        bMyProcess = False
                    ElseIf (kevent.keyCode = Keys.L Or kevent.keyCode = Keys.O) Then
                        kevent.returnValue = False
                        kevent.cancelBubble = True
                        bMyProcess = False
                    End If
                ElseIf CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.type = "Control" Then
                    'just in case focus on this control!
                    If IsCaretVisible() = False Then
                        PlaceCaretAdjacentTo(_currentElement, HTMLEditControl.ELEM_ADJ.ELEM_ADJ_BeforeBegin)
                    Else
                        ShowCaret()
                    End If
                    ' With a control selection the key is left to the caller, after the caret has
                    ' been restored.
                    bMyProcess = True
                End If

                ' This pass runs after the branches above and can overwrite the bMyProcess value
                ' they set.
                If _highlightEnabled = True Then
                    ' Ctrl+Z marks the highlight as pending.
                    If kevent.ctrlKey And Not kevent.altKey And kevent.keyCode = Keys.Z Then
                        _highlightState.HighlightPending = True
                    End If
                    If Not _highlightState.SelectionRange Is Nothing Then
                        Dim mstart As IMarkupPointer
                        Dim mEnd As IMarkupPointer
                        Dim spacefound As IHTMLTxtRange
                        Dim strSpacechar As String
                        Dim bTextGone As Boolean = False
                        If LCase(_browser.Document.DomDocument.selection.type) <> "control" Then
                            spacefound = _browser.Document.DomDocument.selection.createRange
                            ' Expanding to "textedit" takes the whole editable text, whose
                            ' trailing characters are then examined.
                            spacefound.expand("textedit")
                            strSpacechar = Strings.Right(CObj(spacefound).text, 1)
                            ' Trailing characters found in _blankPageUrl are trimmed one by one;
                            ' if the range empties, bTextGone stops the highlight check.
                            Do While InStr(_blankPageUrl, strSpacechar) > 0
                                If InStr(_blankPageUrl, strSpacechar) > 0 Then
                                    spacefound.moveEnd("character", -1)
                                End If
                                If CObj(spacefound).text = Nothing Then
                                    bTextGone = True
                                    Exit Do
                                End If
                                strSpacechar = Strings.Right(CObj(spacefound).text, 1)
                            Loop
                            If bTextGone = False Then
                                ' Both pointers are created and placed at the container start,
                                ' then moved to the bounds of the stored SelectionRange.
                                _highlightState.MarkupServices.CreateMarkupPointer(mstart)
                                _highlightState.MarkupServices.CreateMarkupPointer(mEnd)
                                mstart.MoveToContainer(_highlightState.MarkupServices, -1)
                                mEnd.MoveToContainer(_highlightState.MarkupServices, -1)
                                _highlightState.MarkupServices.MovePointersToRange(_highlightState.SelectionRange, mstart, mEnd)

                                ' The highlight check's result becomes the method's return value.
                                bMyProcess = _highlightState.CheckHighlight(mstart, mEnd, True)
                                If Not spacefound Is Nothing Then Marshal.ReleaseComObject(spacefound)
                            End If
                        End If
                    End If

                End If
            End If

        End If
        If Not kevent Is Nothing Then Marshal.ReleaseComObject(kevent)
        Return bMyProcess
    End Function
    ''' <summary>
    ''' Moves the caret to the next cell, or to the previous cell when bTrue is False, wrapping
    ''' across rows.
    ''' </summary>
    Private Sub MoveToAdjacentCell(Optional ByVal bTrue As Boolean = True)
        On Error Resume Next
        Dim cellIndex As Integer, rowIndex As Integer
        Dim myTable As HtmlElement = FindAncestorByTag("TABLE")
        Dim myRow As HtmlElement = FindAncestorByTag("TR")
        cellIndex = FindLinkAncestor("TD").DomElement.cellIndex
        If bTrue = True Then
            ' For a three-cell row, moving forward from cell 2 gives cell 0 of the next row, and
            ' moving back from cell 0 gives cell 2 of the previous row, using the current row's
            ' cell count.
            If cellIndex = myRow.DomElement.cells.length - 1 Then
                cellIndex = 0
                rowIndex = myRow.DomElement.rowIndex + 1
            Else
                rowIndex = myRow.DomElement.rowIndex
                cellIndex = cellIndex + 1
            End If
        ElseIf cellIndex = 0 Then
            cellIndex = myRow.DomElement.cells.length - 1
            rowIndex = myRow.DomElement.rowIndex - 1
        Else
            rowIndex = myRow.DomElement.rowIndex
            cellIndex = cellIndex - 1
        End If
        ' If the computed row or cell does not exist, this lookup raises and is skipped, so
        ' _currentElement keeps its previous value and the caret moves there.
        _currentElement = myTable.GetElementsByTagName("TR")(rowIndex).GetElementsByTagName("TD")(cellIndex)
        MoveCursorToElement(_currentElement, HTMLEditControl.ELEM_ADJ.ELEM_ADJ_AfterBegin)



    End Sub
End Class


End Namespace
