' Wires the hosted WebBrowser's document into the editor once it finishes loading, then relays the
' document's DOM events back through the control. When the expected page completes and the browser
' is ready, OnBrowserDocumentCompleted re-registers the DOM and focus handlers and applies two
' editing commands. It then loads any pending HTML, sets the current element, text direction and
' spell highlighting, and raises DocumentLoadComplete. The registered handlers share
' _currentElement, _isReadOnly and IsDirty, raise UserInteraction or CancellableUserInteraction,
' and release the COM window-event objects they fetch. Caret helpers use the document's COM
' display services, and a Win32 child-window search finds the window that SendEnterCharacter posts
' to.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Solbevex.mshtml
Imports Browsing
Imports App.Settings
Imports StringResources

#End Region

Namespace Solbevex
    Partial Public Class HTMLEditControl
        Inherits UserControl

        ''' <summary>
        ''' Raised once at the end of each processed load in OnBrowserDocumentCompleted, with
        ''' Nothing as its event arguments.
        ''' </summary>
        Public Event DocumentLoadComplete As DocumentLoadCompleteEventHandler

        ''' <summary>
        ''' Only ever set to True, by OnFocusLeave, when focus is outside both the browser and this
        ''' control and no dialog is open.
        ''' </summary>
        Private _focusLeft As Boolean

        ' WebBrowser object used by control

        ''' <summary>unmodified document HTML to be set once browser is initialised</summary>
        Private _initialHtml As String

        ''' <summary>
        ''' When True, HandleKeyDown2 and HandleMouseEvent write False to the window event's
        ''' property, the same step taken when a listener cancels, but still return True.
        ''' </summary>
        Private _isReadOnly As Boolean
        ''' <summary>
        ''' The two flags limit full load processing to two passes. On the first, _navigatedOnce
        ''' becomes True. On the second, _loadedAgain becomes True but that pass still finishes.
        ''' Every later completion fails the guard and does nothing.
        ''' </summary>
        Private _navigatedOnce As Boolean
        Private _loadedAgain As Boolean
        ''' <summary>
        ''' While True, OnFocusLeave does not mark focus as having left the editor.
        ''' </summary>
        Private _isDialogOpen As Boolean

        ''' <summary>
        ''' Runs for every DocumentCompleted but returns early unless the URL matches the looked-up
        ''' string.
        ''' </summary>
        Private Sub OnBrowserDocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)

            ' If reading or comparing the URL throws, the exception is swallowed and processing
            ' falls through to the ready-state check instead of returning.
            Try
                If e.Url.ToString() <> StringLookup.GetString(27210) Then
                    Return
                End If
            Catch
            End Try

            ' avoid processing more than once and only do when ready
            If (Not _loadedAgain) AndAlso (_browser.ReadyState = WebBrowserReadyState.Complete) Then

                ' Too much trouble to try and debug script errors
                ' This does have the side-effect of taking away ability to detect javascript errors
                _browser.ScriptErrorsSuppressed = True

                ' Each handler is detached before being attached. On the second processed load
                ' this keeps the same delegate from being registered twice on the same object. The
                ' detach list must stay paired with the attach list below.
                _browser.Document.DetachEventHandler(StringLookup.GetString(29302), AddressOf HandleDocumentDoubleClick)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29326), AddressOf HandleEditorActivated)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29364), AddressOf HandleKeyPress)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29388), AddressOf HandleKeyDown)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29410), AddressOf HandleMouseDown)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29436), AddressOf UpdateCursorShape)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29462), AddressOf HandleEditorMouseUp)
                _browser.Document.Body.DetachEventHandler(StringLookup.GetString(29484), AddressOf HandleMouseEvent)
                _browser.Document.Body.DetachEventHandler(StringLookup.GetString(29500), AddressOf HandleKeyDown2)
                _browser.Document.Body.DetachEventHandler(StringLookup.GetString(29516), AddressOf FocusEditableElement)
                _browser.Document.Window.DetachEventHandler(StringLookup.GetString(29534), AddressOf OnWindowLostFocus)
                _browser.Document.DetachEventHandler(StringLookup.GetString(29550), AddressOf HandleKeyUp)
                _browser.Document.Window.DetachEventHandler(StringLookup.GetString(29568), AddressOf FocusEditableElement)

                ' The Window.Error subscription is reached through sender rather than _browser.
                ' Like the others, it is removed before being added again.
                RemoveHandler _browser.Document.LosingFocus, AddressOf OnFocusLeave
                RemoveHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf OnHtmlElementError

                _browser.Document.AttachEventHandler(StringLookup.GetString(29302), AddressOf HandleDocumentDoubleClick)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29326), AddressOf HandleEditorActivated)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29364), AddressOf HandleKeyPress)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29388), AddressOf HandleKeyDown)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29410), AddressOf HandleMouseDown)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29436), AddressOf UpdateCursorShape)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29462), AddressOf HandleEditorMouseUp)
                _browser.Document.Body.AttachEventHandler(StringLookup.GetString(29484), AddressOf HandleMouseEvent)
                _browser.Document.Body.AttachEventHandler(StringLookup.GetString(29500), AddressOf HandleKeyDown2)
                _browser.Document.Body.AttachEventHandler(StringLookup.GetString(29516), AddressOf FocusEditableElement)
                _browser.Document.Window.AttachEventHandler(StringLookup.GetString(29534), AddressOf OnWindowLostFocus)
                _browser.Document.AttachEventHandler(StringLookup.GetString(29550), AddressOf HandleKeyUp)
                _browser.Document.Window.AttachEventHandler(StringLookup.GetString(29568), AddressOf FocusEditableElement)

                AddHandler _browser.Document.LosingFocus, AddressOf OnFocusLeave
                AddHandler CType(sender, WebBrowser).Document.Window.Error, AddressOf OnHtmlElementError

                _browser.AllowWebBrowserDrop = True

                ' at this point, the document has been fully loaded
                ' so set a flag to avoid reloading the default document again
                If _navigatedOnce Then
                    _loadedAgain = True
                End If
                ' Worked example: on the first pass _navigatedOnce was False, so _loadedAgain
                ' stays False. On the second pass it was True, so _loadedAgain turns True.
                _navigatedOnce = True

                ' Both commands run before DocumentHTML is assigned from _initialHtml.
                ' _defaultFormat is passed as the first command's value and True as the second's.
                _browser.Document.ExecCommand(StringLookup.GetString(20366), False, _defaultFormat)
                _browser.Document.ExecCommand(StringLookup.GetString(29588), False, True)

                ApplyToolbarVisibility()

                RestoreCaretPosition()

                ' With VB string comparison, both Nothing and an empty string skip this, leaving
                ' the loaded document as it is.
                If _initialHtml <> "" Then
                    DocumentHTML = _initialHtml
                End If

                ' The body becomes the starting current element for RefreshCurrentElement.
                ' Failures here and in the direction step are swallowed so the load still
                ' completes and DocumentLoadComplete is still raised.
                Try
                    _currentElement = _browser.Document.Body
                    RefreshCurrentElement()
                Catch ex As Exception
                End Try

                'Reset right to left flag to same as parent control
                Try
                    ' Only the parent value No leaves the document left-to-right; any other value
                    ' turns right-to-left on.
                    _browser.Document.RightToLeft = (MyBase.RightToLeft <> System.Windows.Forms.RightToLeft.No)
                Catch ex As Exception
                End Try
                ' Spelling is checked as it is typed in the loaded document.
                Try
                    ' If creating the highlight context throws, the failure is reported through
                    ' OperationError and _highlightEnabled is left unchanged. The load event below
                    ' still fires.
                    _highlightState = New HighlightContext(_browser, AddressOf OnSpellCheckResult, AddressOf OnSpellCheckError)
                    _highlightEnabled = True
                Catch ex As Exception
                    RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(HighlightContext), ex.Message))
                End Try
                ' fire event to say document fully loaded
                RaiseEvent DocumentLoadComplete(Me, Nothing)

            End If
        End Sub

        ''' <summary>
        ''' When exiting change check whether focus set to activecontrol
        ''' </summary>
        Private Sub OnEditorLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Raises the base LostFocus, with Nothing as arguments, only when no child control of
            ' this control is active.
            If Me.ActiveControl Is Nothing Then
                MyBase.OnLostFocus(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' When exiting change check whether focus set to activecontrol
        ''' </summary>
        Private Sub OnWindowLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Registered on the document window during load, and applies the same ActiveControl
            ' test as OnEditorLostFocus.
            If Me.ActiveControl Is Nothing Then
                MyBase.OnLostFocus(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' When leaving the control adjust the focus test
        ''' </summary>
        Private Sub OnFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.LostFocus
            ' Handles both the document's LosingFocus event, added during load, and
            ' RichTextBox1.LostFocus through its Handles clause.
            If Me.ActiveControl Is Nothing Then
                MyBase.OnLostFocus(Nothing)
            End If
            Try
                ' All three conditions are evaluated because Or does not short-circuit. If reading
                ' focus state throws, _focusLeft keeps its previous value.
                If Not ((_browser.ContainsFocus) Or (Me.ContainsFocus) Or _isDialogOpen) Then
                    _focusLeft = True
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Need to force focus back to active element in document to ensure key processing applied
        ''' </summary>
        Private Sub FocusEditableElement(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' An element whose lowercased tag equals the looked-up name is focused directly.
                ' Every other case, including no current element, focuses the body and shows the
                ' caret, so both inner branches act alike.
                If Not _currentElement Is Nothing AndAlso _currentElement.TagName.ToLower() = StringLookup.GetString(20266) Then
                    _currentElement.Focus()
                Else
                    If Not _currentElement Is Nothing Then
                        _browser.Document.Body.Focus()
                        ShowCaret()
                    Else
                        _browser.Document.Body.Focus()
                        ShowCaret()
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Runs even when focusing failed, because the catch above swallows the error.
            RefreshToolbarState()
        End Sub

        Private Sub ShowCaret()
            ' Obtains the caret through the document's IDisplayServices interface and shows it,
            ' passing -1. Errors are reported through OperationError. Both COM references are
            ' released in Finally whether or not the call succeeded, each release guarded so one
            ' failure cannot skip the other.
            Dim displayServices As mshtml.IDisplayServices = Nothing
            Dim caret As mshtml.IHTMLCaret = Nothing
            Try
                displayServices = DirectCast(_browser.Document.DomDocument, mshtml.IDisplayServices)
                displayServices.GetCaret(caret)
                caret.Show(-1)
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(29616), ex.Message))
            Finally
                If displayServices IsNot Nothing Then
                    Try
                        Marshal.ReleaseComObject(displayServices)
                    Catch
                    End Try
                End If
                If caret IsNot Nothing Then
                    Try
                        Marshal.ReleaseComObject(caret)
                    Catch
                    End Try
                End If
            End Try
            displayServices = Nothing
            caret = Nothing
        End Sub

        Private Sub HideCaret()
            ' Mirrors ShowCaret but hides the caret. It reports failures under the same
            ' OperationError name and releases the same two COM objects.
            Dim displayServices As mshtml.IDisplayServices = Nothing
            Dim caret As mshtml.IHTMLCaret = Nothing
            Try
                displayServices = DirectCast(_browser.Document.DomDocument, mshtml.IDisplayServices)
                displayServices.GetCaret(caret)
                caret.Hide()
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(29616), ex.Message))
            Finally
                If displayServices IsNot Nothing Then
                    Try
                        Marshal.ReleaseComObject(displayServices)
                    Catch
                    End Try
                End If
                If caret IsNot Nothing Then
                    Try
                        Marshal.ReleaseComObject(caret)
                    Catch
                    End Try
                End If
            End Try
        End Sub

        Private Function HandleKeyDown2(ByVal sender As Object, ByVal e As EventArgs) As Boolean
            ' When _isAutoRefresh is False, this only writes False to the window event's property
            ' and returns True, raising no events. Otherwise it raises UserInteraction, then
            ' CancellableUserInteraction. Read-only mode or a listener setting Cancel both write
            ' False, but only the cancel case returns False.
            Dim cancel As Boolean

            Dim windowEvent As Object
            windowEvent = _browser.GetWindowEvent()
            If Not _isAutoRefresh Then
                ' switch off built-in handling
                CallByName(windowEvent, StringLookup.GetString(29652), CallType.Let, False)
            Else
                'Fire not-cancellable event
                RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(StringLookup.GetString(29500)))

                'Fire cancellable event
                Dim args As CancellableUserInteractionEventsArgs
                ' cancel is never assigned, so listeners always receive False as the starting
                ' value.
                args = New CancellableUserInteractionEventsArgs(StringLookup.GetString(29500), cancel, Nothing)
                RaiseEvent CancellableUserInteraction(Me, args)

                If _isReadOnly Then
                    CallByName(windowEvent, StringLookup.GetString(29652), CallType.Let, False)
                ElseIf args.Cancel Then
                    CallByName(windowEvent, StringLookup.GetString(29652), CallType.Let, False)
                    If Not windowEvent Is Nothing Then
                        Try
                            Marshal.ReleaseComObject(windowEvent)
                        Catch
                        End Try
                    End If

                    ' The window event is released before this early return because the release at
                    ' the end is skipped on this path.
                    Return False
                End If
            End If

            If Not windowEvent Is Nothing Then
                Try
                    Marshal.ReleaseComObject(windowEvent)
                Catch
                End Try
            End If

            Return True
        End Function

        Private Function HandleMouseEvent(ByVal sender As Object, ByVal e As EventArgs) As Boolean
            ' Unlike HandleKeyDown2, this always raises both events. Read-only writes False and
            ' returns True without marking the document dirty. Cancel writes False and returns
            ' False. Any other case marks the document dirty, refreshes the current element and
            ' returns True.
            Dim cancel As Boolean

            Dim windowEvent As Object
            windowEvent = _browser.GetWindowEvent()

            'Fire not-cancellable event
            RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(StringLookup.GetString(29484)))

            'Fire cancellable event
            Dim args As CancellableUserInteractionEventsArgs
            args = New CancellableUserInteractionEventsArgs(StringLookup.GetString(29484), cancel, Nothing)
            RaiseEvent CancellableUserInteraction(Me, args)

            If _isReadOnly Then
                CallByName(windowEvent, StringLookup.GetString(29652), CallType.Let, False)
            ElseIf args.Cancel Then
                CallByName(windowEvent, StringLookup.GetString(29652), CallType.Let, False)
                If Not windowEvent Is Nothing Then
                    Try
                        Marshal.ReleaseComObject(windowEvent)
                    Catch
                    End Try
                End If
                Return False
            Else
                'Set flag to say document may be dirty
                IsDirty = True

                RefreshCurrentElement()
            End If

            If Not windowEvent Is Nothing Then
                Try
                    Marshal.ReleaseComObject(windowEvent)
                Catch
                End Try
            End If
            Return True
        End Function

        Private Function HandleKeyUp(ByVal sender As System.Object, ByVal e As System.EventArgs) As Boolean

            ' Need to set last element in case right click now used
            If _browser.Document.GetElementFromPoint(GetCaretPosition()) IsNot Nothing Then
                ' GetCaretPosition and the hit test run twice. _currentElement is replaced only
                ' when the first test finds an element, so a miss keeps the previous one.
                _currentElement = _browser.Document.GetElementFromPoint(GetCaretPosition())
            End If

            'Run base method, with the released key from the document's event
            Dim keys As EditorKeys
            ' The window event is read late-bound. The key code and modifier flags are copied into
            ' EditorKeys so GetKeyEventArgData can build the KeyEventArgs passed to the base
            ' OnKeyUp.
            Dim kevent As Object = _browser.GetWindowEvent()
            keys.Keycode = kevent.keyCode
            keys.Shift = kevent.shiftKey
            keys.Control = kevent.ctrlKey
            keys.Alt = kevent.altKey
            Dim keyArgs As KeyEventArgs
            keyArgs = keys.GetKeyEventArgData()
            MyBase.OnKeyUp(keyArgs)

            'Fire an event to let the world know a change has occurred
            RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(StringLookup.GetString(29550)))

            RefreshCurrentElement()

            Return True
        End Function

        Private Sub HandleBackspace()
            ' Any branch ends with IsDirty set and the current element refreshed. An exception is
            ' reported through OperationError instead, and the steps after the throw are skipped.
            Try
                ' The whole-element removal is used only for a text selection. The selected text
                ' must equal the element's inner text, and the parent's tag must pass IsKnownTagName.
                If CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(20054), CallType.Get) = "Text" Then
                    Dim selectedText As String
                    selectedText = CStr(CallByName(CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(12894), CallType.Get), StringLookup.GetString(12964), CallType.Get))

                    Dim element As HtmlElement
                    ' The element is hit-tested at the cursor position, so it is the element under
                    ' the pointer, not necessarily the one holding the selection.
                    element = _browser.Document.GetElementFromPoint(_browser.GetCursorPosition())

                    ' Check that element is contained in something else
                    If element.InnerText = selectedText AndAlso IsKnownTagName(element.Parent.TagName) Then

                        ' The caret move and removeChild form a single undo unit, so one undo
                        ' restores the element. The caret is placed just inside the start of the
                        ' parent before the child is removed.
                        BeginUndoUnit()

                        'Node can be one that has been carefully constructed
                        '  So just delete it
                        MoveCursorToElement(element.Parent, ELEM_ADJ.ELEM_ADJ_AfterBegin)
                        CType(element.Parent.DomElement, mshtml.IHTMLDOMNode).removeChild(CType(element.DomElement, mshtml.IHTMLDOMNode))

                        EndUndoUnit()

                    Else
                        ' Both fallbacks run the same looked-up command, so only the whole-element
                        ' case above differs.
                        _browser.Document.ExecCommand(StringLookup.GetString(29678), False, True)
                    End If
                Else
                    _browser.Document.ExecCommand(StringLookup.GetString(29678), False, True)
                End If

                IsDirty = True
                RefreshCurrentElement()

            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(29694), ex.Message))
            End Try

        End Sub

        <System.Security.SecurityCritical()>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Private Function SendEnterCharacter() As Boolean
            Dim result As Boolean
            ' Returns False when the child-window search yields a zero handle or sending throws,
            ' and True otherwise. HookBrowserWindow runs twice: once for the zero test and again
            ' for the handle passed to SendMessage.
            If HookBrowserWindow(_browser.Handle) = IntPtr.Zero Then
                result = False
            Else
                Try
                    NativeMethods.SendMessage(HookBrowserWindow(_browser.Handle), 258, 13, IntPtr.Zero)
                    result = True
                Catch ex As Exception
                    result = False
                End Try
            End If
            Return result
        End Function

        <System.Security.SecurityCritical()>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Private Function HookBrowserWindow(ByVal handle As Object) As IntPtr
            ' Any failure inside continues to the Return. The enumeration runs only when the
            ' runtime version is greater than the looked-up version string. When it is skipped or
            ' finds no match, the value returned is whatever _foundHandle already held.
            On Error Resume Next
            If System.Environment.Version.CompareTo(New System.Version(StringLookup.GetString(21514))) > 0 Then
                NativeMethods.EnumChildWindows(CType(handle, IntPtr), New NativeMethods.EnumChildCallback(AddressOf FindBrowserChildWindow), 1)
            End If
            Return _foundHandle
        End Function

        <System.Security.SecurityCritical()>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Private Function FindBrowserChildWindow(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Long
            ' Callback for EnumChildWindows. Returning 1 continues the enumeration and 0 stops it,
            ' so the first child whose class name equals the looked-up string is recorded in
            ' _foundHandle.
            On Error Resume Next
            Dim className As New System.Text.StringBuilder("", 256)
            ' The count passed is one less than the buffer's 256-character capacity.
            NativeMethods.GetClassName(hWnd, className, 255)
            'if strings aren't the same then exit
            If className.ToString() <> StringLookup.GetString(29726) Then
                Return 1
            Else
                _foundHandle = hWnd
            End If
            Return 0
        End Function

    End Class
End Namespace
