' Turns keyboard and mouse events from the hosted browser's editing document into this control's
' events and editor behaviour. HandleKeyPress and HandleMouseDown each fetch the current window
' event object from _browser. Each then raises the WinForms base event, then UserInteractionEvent,
' then CancellableUserInteractionEvent. A cancel, or read-only mode, stops the browser's default
' action by setting the event's ReturnValue to False, and the COM event object is released before
' the handler returns. Mouse downs first pass through CheckLicense, which counts calls and
' periodically verifies the licence. Smaller helpers set the Ctrl-hover cursor, read the caret
' location and wrap raw DOM elements as WinForms HtmlElements.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Product name handed to Licensing.LicenseChecker in CheckLicense.
    ''' </summary>
    Private _productName As String
    ''' <summary>
    ''' Optional edition; when Nothing, CheckLicense uses the one-argument LicenseChecker
    ''' constructor instead.
    ''' </summary>
    Private _productEdition As String
    ''' <summary>
    ''' Set once a check passes; from then on CheckLicense neither counts nor checks again.
    ''' </summary>
    Private _licenseChecked As Boolean
    ''' <summary>
    ''' When True, HandleEditorActivated skips the toolbar refresh and the "T_Key" event but still
    ''' returns True.
    ''' </summary>
    Private _suppressEvents2 As Boolean

    <SecurityCritical()>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Private Function HandleKeyPress(ByVal e As Object, ByVal o As System.EventArgs) As Boolean
        ' With Resume Next, any failing statement below (for example a late-bound member missing
        ' on the event object) is skipped, and the handler carries on to the next one.
        On Error Resume Next
        Dim bCancel As Boolean
        Dim clsEvent As EditorKeys
        ' Late-bound event object from the browser; its keyCode and modifier flags fill clsEvent,
        ' and its ReturnValue decides whether the browser applies the key.
        Dim objEvent As Object = _browser.GetWindowEvent()
        clsEvent.Keycode = objEvent.keyCode
        clsEvent.Shift = objEvent.shiftKey
        clsEvent.Control = objEvent.ctrlKey
        clsEvent.Alt = objEvent.altKey
        Dim args As KeyPressEventArgs = clsEvent.GetKeyPressEventArgData(clsEvent.Keycode)
        ' The WinForms KeyPress is raised first, so a handler that sets args.Handled can veto the
        ' key further down.
        MyBase.OnKeyPress(args)
        Dim e2 As CancellableUserInteractionEventsArgs
        Dim eventPre As UserInteractionEventHandler = UserInteractionEvent
        If eventPre IsNot Nothing Then
            ' The plain notification goes out before the cancellable one, and whatever it does
            ' cannot stop the key.
            eventPre(Me, New UserInteractionEventsArgs("T_KeyPress"))
        End If
        ' bCancel is never assigned, so the args start uncancelled and only a
        ' CancellableUserInteractionEvent handler can set Cancel.
        e2 = New CancellableUserInteractionEventsArgs("T_KeyPress", bCancel, clsEvent)
        Dim evUser As CancellableUserInteractionEventHandler = CancellableUserInteractionEvent
        If evUser IsNot Nothing Then
            evUser(Me, e2)
        End If
        ' In read-only mode every key is blocked, and the function returns its default False.
        If _isReadOnly Then
            objEvent.ReturnValue = False
        Else
            ' Either a cancel from the user event or Handled from the base KeyPress blocks the
            ' key, refreshes the current element and returns False early, after releasing the
            ' event object itself.
            If e2.Cancel Or args.Handled Then
                objEvent.ReturnValue = False
                RefreshCurrentElement()
                If objEvent IsNot Nothing Then
                    Marshal.ReleaseComObject(objEvent)
                End If
                Return False
            End If
            ' A zero key code is suppressed without blocking the dirty flag or the steps after it.
            If objEvent.KeyCode = 0 Then
                objEvent.ReturnValue = False
            End If
            Me.IsDirty = True
            ' Shift+Space inserts a non-breaking space in place of the selection and blocks the
            ' plain space. The function then stays False; every other accepted key returns True.
            If objEvent.KeyCode = Keys.Space And objEvent.shiftKey Then
                InsertAtCursor("&nbsp;", ed_InsertType.ed_InsertReplaceSelection)
                objEvent.ReturnValue = False
            Else
                HandleKeyPress = True
            End If
            If _highlightEnabled Then
                ' Word checking runs only for a text or empty selection; a control selection (such
                ' as a selected image) is skipped.
                If CObj(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.type <> "Control" Then _highlightState.CheckWord(CInt(objEvent.keyCode))
            End If
        End If
        If objEvent IsNot Nothing Then
            Marshal.ReleaseComObject(objEvent)
        End If
    End Function

    ''' <summary>
    ''' Always returns True; the flag only decides whether the toolbar is refreshed and "T_Key" is
    ''' raised.
    ''' </summary>
    Private Function HandleEditorActivated(ByVal e As Object, ByVal o As System.EventArgs) As Boolean
        If Not _suppressEvents2 Then
            RefreshToolbarState()
            Dim eventPre As UserInteractionEventHandler = UserInteractionEvent
            If eventPre IsNot Nothing Then
                eventPre(Me, New UserInteractionEventsArgs("T_Key"))
            End If
        End If
        Return True
    End Function

    Private Sub UpdateCursorShape(ByVal e As Object, ByVal o As System.EventArgs)
        Try
            ' The cursor changes only while Ctrl is held: a hand over a link. Any failure falls
            ' back to the default cursor.
            If App.Settings.NativeMethods.IsControlKeyDown() Then
                ' The screen-coordinate cursor position is converted to browser client coordinates
                ' before the hit test.
                Dim elem As System.Windows.Forms.HtmlElement = _
                _browser.Document.GetElementFromPoint( _
                _browser.PointToClient(System.Windows.Forms.Cursor.Position))
                ' HasAncestorTag decides, from the element under the pointer, whether the hand
                ' cursor applies.
                If HasAncestorTag("a", elem) Then
                    Me.Cursor = Cursors.Hand
                Else
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The licence check that every user action passes: every 50th action checks the licence and,
    ''' where it fails, shows the activation form. True when the form was shown, so the action that
    ''' asked is skipped.
    ''' </summary>
    <SecurityCritical()>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Private Function CheckLicense(ByVal sender As Object) As Boolean
        ' Stays False unless an activation form is shown.
        Dim shown As Boolean
        If Not _licenseChecked Then
            ' The count is reset to 0 and then incremented to 1 in the same call. A check
            ' therefore runs again only when an entry sees a count of 50: the checking call plus
            ' 49 quiet ones, so one check every 50 calls.
            If _checkCounter > 49 Then
                Dim md As Licensing.LicenseChecker
                If _productEdition IsNot Nothing Then
                    md = New Licensing.LicenseChecker(_productName, _productEdition)
                Else
                    md = New Licensing.LicenseChecker(_productName)
                End If
                _checkCounter = 0
                ' Under a debugger, the licence must also match the machine. A valid signature
                ' with a machine mismatch or an invalid key shows the form with a custom caption;
                ' any other failure shows it plain.
                If Debugger.IsAttached Then
                    If md.MatchesMachine() And md.VerifySignature() And Not md.IsInvalidKey() Then
                        _licenseChecked = True
                    ElseIf md.VerifySignature() And (Not md.MatchesMachine() Or md.IsInvalidKey()) Then
                        Dim usrMsg As Activation.ActivationForm = New Activation.ActivationForm()
                        shown = True
                        usrMsg.Text = "Set default view folder and file"
                        ' _isDialogOpen is True only while the modal activation form is up, so
                        ' other code can tell a dialog is open.
                        _isDialogOpen = True
                        usrMsg.ShowDialog(Me)
                        _isDialogOpen = False
                    Else
                        Dim usrMsg As Activation.ActivationForm = New Activation.ActivationForm()
                        shown = True
                        _isDialogOpen = True
                        usrMsg.ShowDialog(Me)
                        _isDialogOpen = False
                    End If
                Else
                    ' Without a debugger, only the signature and key validity are tested; the
                    ' machine match is not consulted.
                    If md.VerifySignature() And Not md.IsInvalidKey() Then
                        _licenseChecked = True
                    Else
                        Dim usrMsg As Activation.ActivationForm = New Activation.ActivationForm()
                        shown = True
                        _isDialogOpen = True
                        usrMsg.ShowDialog(Me)
                        _isDialogOpen = False
                    End If
                End If
            End If
            _checkCounter += 1
        End If
        Return shown
    End Function

    <SecurityCritical()>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Private Sub HandleMouseDown(ByVal e As Object, ByVal o As System.EventArgs)
        Dim bCancel As Boolean
        Dim objEvent As Object
        Dim clsEvent As EditorKeys
        Dim ue As CancellableUserInteractionEventsArgs
        Dim evUser As CancellableUserInteractionEventHandler

        ' The result is not used here, so mouse handling goes on after any activation form closes.
        CheckLicense(e)
        objEvent = _browser.GetWindowEvent()
        ' A read-only editor blocks the click entirely and skips all focus, highlight and
        ' context-menu work below.
        If _isReadOnly Then
            objEvent.ReturnValue = False
        Else
            Try
                ' A left click with a selection clears it, so the caret lands where the user clicked.
                If _browser.Document.DomDocument.selection.type <> "None" AndAlso objEvent.Button = 1 Then
                    _browser.Document.ExecCommand("Unselect", False, "")
                End If
            Catch
            End Try

            Dim clickPoint As System.Drawing.Point
            Dim objMyElement As System.Windows.Forms.HtmlElement
            Try
                ' Event coordinates are preferred; the cursor position is used only when no event
                ' object was returned.
                If objEvent IsNot Nothing Then
                    clickPoint = New Point(objEvent.x, objEvent.y)
                Else
                    clickPoint = _browser.GetCursorPosition()
                End If

                objMyElement = _browser.Document.GetElementFromPoint(clickPoint)
                Try
                    ' A click on a font or body element makes the whole body the current element,
                    ' so those wrappers are never tracked as the editing target.
                    If objMyElement.TagName.ToLower = "font" Or objMyElement.TagName.ToLower = "body" Then
                        _currentElement = _browser.Document.Body
                    Else
                        _currentElement = objMyElement
                    End If
                Catch ex As Exception
                End Try

            Catch
            End Try

            ' The browser's codes 1, 2 and 4 (left, right, middle) are MouseButtons' bits shifted
            ' down by 20: 1 * Left is Left, 2 * Left is Right and 4 * Left is Middle.
            Dim t As Int32 = objEvent.Button
            Dim index As Int32 = 0
            ' The click count is 0 and the coordinates come from the cursor, not the event, so
            ' they can differ from clickPoint.
            MyBase.OnMouseDown(New MouseEventArgs( _
                CType(t * MouseButtons.Left, MouseButtons), index, _browser.GetCursorPosition().X, _browser.GetCursorPosition().Y, 0))
            Dim eventPre As UserInteractionEventHandler = UserInteractionEvent
            If eventPre IsNot Nothing Then
                eventPre(Me, New UserInteractionEventsArgs("T_Mouse"))
            End If
            Try
                clsEvent.Keycode = 0
                clsEvent.Shift = objEvent.shiftKey
                clsEvent.Control = objEvent.ctrlKey
                clsEvent.Alt = objEvent.altKey
            Catch
                ' If the modifier flags cannot be read, the args carry an empty EditorKeys
                ' instead.
                clsEvent = Nothing

            End Try
            ue = New CancellableUserInteractionEventsArgs("T_Mouse", bCancel, clsEvent)
            evUser = CancellableUserInteractionEvent
            If evUser IsNot Nothing Then
                evUser(Me, ue)
            End If
            ' A cancel releases the event object and exits before focus, highlighting, the toolbar
            ' refresh and the context menu.
            If ue.Cancel = True Then
                objEvent.ReturnValue = False
                If objEvent IsNot Nothing Then
                    Try
                        Marshal.ReleaseComObject(objEvent)
                    Catch
                    End Try
                End If
                Exit Sub
            End If
            Try
                ' When the selection is not a text range (a control selection), the caret is
                ' hidden and focus moves to the clicked element. For a non-body element the body
                ' is focused first.
                If Not TypeOf _browser.Document.DomDocument.selection.createRange Is mshtml.IHTMLTxtRange Then
                    If _currentElement.TagName.ToLower = "body" Then
                        HideCaret()
                        _currentElement.Focus()
                    Else
                        HideCaret()
                        _currentElement.Document.Body.Focus()
                        _currentElement.Focus()
                    End If
                End If
            Catch
            End Try
            If _highlightEnabled Then
                _highlightState.HighlightPending = False
                If _highlightState.SelectionRange IsNot Nothing Then
                    ' The pending range is collapsed to its start and widened to the whole word at
                    ' that point.
                    _highlightState.SelectionRange.collapse(True)
                    _highlightState.SelectionRange.expand("word")
                    Dim strTest As String = Strings.Right(CStr(CObj(_highlightState.SelectionRange).text), 1)
                    ' The end is pulled back one character at a time while the last character
                    ' appears in _blankPageUrl, stopping if the text becomes Nothing.
                    Do While InStr(_blankPageUrl, strTest) > 0
                        If InStr(_blankPageUrl, strTest) > 0 Then
                            _highlightState.SelectionRange.moveEnd("character", -1)
                        End If
                        If CObj(_highlightState.SelectionRange).text = Nothing Then
                            Exit Do
                        End If
                        strTest = Strings.Right(CStr(CObj(_highlightState.SelectionRange).text), 1)
                    Loop
                    _highlightState.CheckTxtRange(_highlightState.SelectionRange)
                End If
                _highlightState.SelectionRange = Nothing
                ' The click position, target position and button are stored for ExtractRangeHtml,
                ' which runs immediately after.
                _highlightState._clickX = objEvent.x
                _highlightState._clickY = objEvent.y
                _highlightState._toX = objEvent.toX
                _highlightState._toY = objEvent.toY
                _highlightState._clickButton = objEvent.Button
                _highlightState.ExtractRangeHtml()
            End If
            RefreshToolbarState()
            Try
                ' Button code 2 is the right button; the control's context menu opens at the
                ' event's client coordinates.
                If objEvent.Button = 2 Then
                    Me.ContextMenuStrip.Show(_browser, New Point(objEvent.x, objEvent.y))
                End If
            Catch
            End Try
        End If

        If objEvent IsNot Nothing Then
            Try
                Marshal.ReleaseComObject(objEvent)
            Catch
            End Try
        End If
    End Sub

    <SecurityCritical()>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Private Function GetCaretPosition() As System.Drawing.Point
        Dim htmlDoc As mshtml.IHTMLDocument2
        Dim d As mshtml.IDisplayServices
        Dim c As mshtml.IHTMLCaret
        Dim p As System.Drawing.Point
        Try
            htmlDoc = CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2)
            d = CType(_browser.Document.DomDocument, mshtml.IDisplayServices)
            d.GetCaret(c)
            Dim caretLocation As mshtml.CaretPosition
            Dim myVisible As Integer = 0
            c.IsVisible(myVisible)
            If myVisible Then
                c.GetLocation(caretLocation, -1)
                p.X = caretLocation.x
                p.Y = caretLocation.y
            End If
        Catch ex As Exception
            ' Point is a structure, so Nothing here resets it to (0, 0).
            p = Nothing
        End Try
        Try
            Marshal.ReleaseComObject(d)
            Marshal.ReleaseComObject(c)
        Catch
        End Try
        Return p
    End Function

    <SecurityCritical()>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Private Shared Function CreateHtmlElement(ByVal element As mshtml.IHTMLElement, ByVal webBrowser As Browsing.ExtendedWebBrowser) As System.Windows.Forms.HtmlElement
        Dim HtmlElement As System.Windows.Forms.HtmlElement
        Dim ctor As System.Reflection.ConstructorInfo
        Dim pgInterface As Object
        Dim p As System.Reflection.PropertyInfo
        Dim bf As System.Reflection.BindingFlags
        Dim v As Object
        Dim t As Type

        ' Get the internal interface from the browser
        p = webBrowser.GetType().GetProperty("Interface", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        ' The browser's non-public Interface property supplies the first constructor argument. If
        ' the property is not found, p is Nothing and this call throws.
        pgInterface = p.GetValue(webBrowser, Nothing)

        bf = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

        ' The document must have a body, because the body's runtime type is the one whose
        ' constructor is used.
        t = webBrowser.Document.Body.GetType

        ' HtmlElement has a non-public constructor that takes the
        ' browser's internal interface and the DOM element.

        ctor = t.GetConstructors(bf)(0)

        ' The constructor chosen is the first non-public instance constructor, and it must accept
        ' the browser interface and the DOM element in this order.
        v = ctor.Invoke(New Object() {pgInterface, element})

        HtmlElement = CType(v, System.Windows.Forms.HtmlElement)
        Return HtmlElement
    End Function

End Class
End Namespace
