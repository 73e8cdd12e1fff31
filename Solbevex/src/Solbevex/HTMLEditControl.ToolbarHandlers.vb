' Toolbar, keyboard and format-combo handlers for an HTML editing control whose document lives in
' a hosted browser. Each edit goes through the browser document's ExecCommand or MSHTML text
' ranges. Successful edits then call RefreshCurrentElement and set IsDirty. The clipboard buttons
' and the format combo run only when CheckLicense returns False. HandleFormatChanged uses
' IsCaretAtEdge to choose between a plain FormatBlock command and wrapping the selected HTML in a
' newly created element, grouped inside an undo unit.
Imports System.IO
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Security

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the prefixed, escaped image URL it inserted, or Nothing if nothing was inserted.
    ''' With no base path, or when the image already sits in the base folder, the original file is
    ''' referenced. Otherwise the file is first copied into the base folder, and on a name clash the
    ''' copy is renamed.
    ''' </summary>
    <Obsolete("This function is deprecated. Use Insert_Image instead")> _
    Public Function Insert_Image_Old(Optional ByVal Filename As String = Nothing) As String

        'make sure the user selects the file to insert
        Dim insert As New OpenFileDialog
        ' VB string equality treats Nothing and "" alike, so an empty Filename also opens the
        ' dialog.
        If Filename = vbNullString Then
            With insert
                .CheckFileExists = True
                .AutoUpgradeEnabled = True
                .DefaultExt = "*.jpg"
                .FileName = ""
                .Multiselect = False
                .Title = Resources.InsertImageButtonText
                .Filter = Resources.ImageFileFormats
            End With
            ' The flag is True only while the modal dialog is showing.
            _isDialogOpen = True
            Dim result As DialogResult = insert.ShowDialog(Me)
            _isDialogOpen = False
            If result = System.Windows.Forms.DialogResult.OK Then
                Filename = insert.FileName
            Else
                ' A cancelled dialog leaves the document untouched.
                Return Nothing
            End If
        End If
        'if we have a temp folder, save a copy of this image and use it instead
        If _basePath <> "" Then
            'copy the image file to the temp file location
            'If we are in the same directory as the template, we don't need to copy it
            If NormalizeFolderPath(_basePath) = NormalizeFolderPath(New FileInfo(Filename).DirectoryName) Then
                ' Only the focus call sits inside the undo unit; the image insert that follows is
                ' outside it.
                BeginUndoUnit()
                _browser.Document.DomDocument.selection.focus()
                EndUndoUnit()
                ' Backslashes become slashes and the path is URI-escaped before FilePrefixText is
                ' prepended; the same string is returned below.
                _browser.Document.ExecCommand(Resources.InsertImageCommand, False, Resources.FilePrefixText & EscapeFilePath(Filename.Replace("\", "/")))
                RefreshCurrentElement()
                IsDirty = True
                Return Resources.FilePrefixText & EscapeFilePath(Filename.Replace("\", "/"))
            Else
                Dim imagedir As String = _basePath
                ' GetFullPath resolves a relative base path against the process's current
                ' directory.
                If Not System.IO.Path.IsPathRooted(imagedir) Then

                    Try
                        imagedir = System.IO.Path.GetFullPath(imagedir)
                    Catch cex As Exception
                        ' After reporting the failure, execution goes on with the unresolved path,
                        ' so Directory.Exists below decides whether to continue.
                        RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(Resources.FileErrorHeader, cex.Message))

                    End Try

                End If
                'check for existance of the folder
                If Directory.Exists(imagedir) = True Then
                    ' The clash check looks only at the file name, not the contents, so an
                    ' identical file still gets a renamed copy.
                    If File.Exists(Path.Combine(imagedir, Path.GetFileName(Filename))) = True Then
                        ' This error is only a notice; the copy still goes ahead under a new name.
                        RaiseEvent OperationError(Me, New OperationErrorEventArgs(Resources.FileErrorHeader, Resources.TempFileExists))
                        Try

                            ' For example, photo.jpg becomes photo_copy_ plus the current time
                            ' formatted MMddyyyyHHmmss, then .jpg. Two clashes within the same
                            ' second produce the same name, and File.Copy then throws.
                            Dim ss As String = Path.Combine(imagedir, Path.GetFileNameWithoutExtension(Filename) & "_copy_" & Date.Now.ToString("MMddyyyyHHmmss") & Path.GetExtension(Filename))
                            File.Copy(Filename, ss)
                            BeginUndoUnit()
                            _browser.Document.DomDocument.selection.focus()
                            EndUndoUnit()
                            _browser.Document.ExecCommand(Resources.InsertImageCommand, False, Resources.FilePrefixText & EscapeFilePath(ss.Replace("\", "/")))
                            RefreshCurrentElement()
                            IsDirty = True
                            Return Resources.FilePrefixText & EscapeFilePath(ss.Replace("\", "/"))
                        Catch cex As Exception
                            ' Copy and insert failures on this branch are raised as
                            ' ConfigurationError, while the branch below raises OperationError.
                            RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(Resources.FileErrorHeader, Resources.ErrorCopyingFile & imagedir & ": " & cex.Message))
                            Return Nothing
                        End Try
                    Else
                        Try
                            File.Copy(Filename, Path.Combine(imagedir, Path.GetFileName(Filename)))
                            BeginUndoUnit()
                            _browser.Document.DomDocument.selection.focus()
                            EndUndoUnit()
                            ' EscapeFilePath turns the backslashes in imagedir into slashes, so
                            ' the combined path still comes out slash-separated.
                            _browser.Document.ExecCommand(Resources.InsertImageCommand, False, Resources.FilePrefixText & EscapeFilePath(Path.Combine(imagedir, Path.GetFileName(Filename.Replace("\", "/")))))
                            RefreshCurrentElement()
                            IsDirty = True
                            Return Resources.FilePrefixText & EscapeFilePath(Path.Combine(imagedir, Path.GetFileName(Filename.Replace("\", "/"))))
                        Catch ex As Exception
                            RaiseEvent OperationError(Me, New OperationErrorEventArgs(Resources.FileErrorHeader, ex.Message))
                            Return Nothing
                        End Try
                    End If
                Else
                    ' A missing base folder aborts the insert instead of falling back to the
                    ' original file.
                    RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(Resources.FileErrorHeader, Resources.ErrorCopyingFile & imagedir))
                    Return Nothing
                End If
            End If
        Else
            ' With no base path set, the image is referenced at its original location.
            BeginUndoUnit()
            _browser.Document.DomDocument.selection.focus()
            EndUndoUnit()
            _browser.Document.ExecCommand(Resources.InsertImageCommand, False, Resources.FilePrefixText & EscapeFilePath(Filename.Replace("\", "/")))
            RefreshCurrentElement()
            IsDirty = True
            Return Resources.FilePrefixText & EscapeFilePath(Filename.Replace("\", "/"))
        End If

    End Function

    ''' <summary>
    ''' Turns backslashes into slashes and percent-escapes the result, so a file path containing a
    ''' space gets %20 in place of that space. On any exception it raises OperationError and returns
    ''' Nothing, which leaves callers holding only FilePrefixText.
    ''' </summary>
    Private Function EscapeFilePath(ByVal filename As String) As String
        Try
            Return System.Uri.EscapeUriString(filename.Replace("\", "/"))
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(Resources.FileErrorHeader, ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A True result from CheckLicense stops the action; the copy and paste handlers below follow
    ''' the same pattern.
    ''' </summary>
    Private Sub HandleCut(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCut.Click
        If CheckLicense(sender) = True Then
            Exit Sub
        End If
        cut_document()
    End Sub

    Private Sub HandleCopy(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCopy.Click
        If CheckLicense(sender) = True Then
            Exit Sub
        End If
        copy_document()
    End Sub

    Private Sub HandlePaste(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPaste.Click
        If CheckLicense(sender) = True Then
            Exit Sub
        End If
        paste_document()
    End Sub

    ''' <summary>
    ''' Every key press is reported through UserInteraction. Ctrl+V is suppressed and routed through
    ''' paste_document, and IsDirty is set for any key, including navigation keys.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox1.KeyDown
        Dim pressedKeys As EditorKeys
        With pressedKeys
            .Alt = e.Alt
            .Control = e.Control
            .Shift = e.Shift
            .Keycode = e.KeyCode
        End With
        RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(Resources.KeyEventDescription, pressedKeys))
        If e.Control = True And e.KeyCode = Keys.V Then
            e.SuppressKeyPress = True
            paste_document()
        End If
        IsDirty = True
    End Sub

    Private Sub HandleComboPaint(ByVal sender As Object, _
        ByVal e As PaintEventArgs) Handles FormatSelectionCombo.Paint
        ' When the combo has no text, Resources.Format is drawn in light gray at the top-left of
        ' the clip rectangle as a placeholder.
        If FormatSelectionCombo.Text = "" Then e.Graphics.DrawString(Resources.Format, FormatSelectionCombo.Font, Brushes.LightGray, e.ClipRectangle.Left, e.ClipRectangle.Top)
    End Sub

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Private Function IsCaretAtEdge() As Boolean
        Try
            Dim r As mshtml.IHTMLTxtRange = CType(_browser.Document.DomDocument.selection.createRange(), mshtml.IHTMLTxtRange)
            If r Is Nothing Then
                Return True
            End If
            Dim parent As Object = r.parentElement()
            Dim q As mshtml.IHTMLTxtRange = r.duplicate()
            q.moveToElementText(parent)
            ' compareEndPoints returns 0 when both end points coincide.
            If q.compareEndPoints("EndToEnd", r) = 0 Then
                If CallByName(q, "text", CallType.Get) = CallByName(r, "text", CallType.Get) Then
                    Return True
                End If
                Return False
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Private Function IsElementInRange(ByVal o As mshtml.IHTMLElement, ByVal r As mshtml.IHTMLTxtRange) As Boolean
        Try
            Dim q As mshtml.IHTMLTxtRange = r.duplicate()
            q.moveToElementText(o)
            Return q.inRange(r)
        Catch ex As Exception
            Return False
        End Try
    End Function

    <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Private Sub HandleFormatChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles FormatSelectionCombo.SelectedIndexChanged

        ' Any runtime error jumps to E0, which reports it as an OperationError.
        On Error GoTo E0

        ' While _suppressEvents is set, selection changes are ignored entirely.
        If _suppressEvents OrElse CheckLicense(sender) Then Exit Sub

        Dim TextRange As mshtml.IHTMLTxtRange
        Dim parentElement As Object
        Dim selectedHtml As Object
        Dim newElement As HtmlElement

        If FormatSelectionCombo.SelectedItem Like Resources.BlockQuoteFormatted Then
            ' MSHTML reports "Text" for a text selection or caret; other selection types go
            ' straight to FormatBlock below.
            If CallByName(_browser.Document.DomDocument.selection, "type", CallType.Get) = "Text" Then
                If IsCaretAtEdge() Then
                    ' Mid drops the item's first and last characters to get the tag name, so
                    ' "(quote)" gives "quote" and FormatBlock receives "<quote>".
                    _browser.Document.ExecCommand("FormatBlock", False, "<" & Mid(CType(FormatSelectionCombo.SelectedItem, String), 2, Len(FormatSelectionCombo.SelectedItem) - 2) & ">")
                Else
                    TextRange = CType(_browser.Document.DomDocument.selection.createRange(), mshtml.IHTMLTxtRange)
                    parentElement = TextRange.parentElement()
                    ' If the parent element has child elements, FormatBlock is used; otherwise the
                    ' selection's HTML is wrapped in a new element.
                    If CallByName(CallByName(parentElement, "children", CallType.Get), "length", CallType.Get) > 0 Then
                        _browser.Document.ExecCommand("FormatBlock", False, "<" & Mid(CType(FormatSelectionCombo.SelectedItem, String), 2, Len(FormatSelectionCombo.SelectedItem) - 2) & ">")
                    Else
                        ' The undo unit groups the element insertion and the InnerHtml assignment,
                        ' so one undo reverts both.
                        BeginUndoUnit()
                        ' The selected HTML is captured before InsertMarkupElement changes the
                        ' range, then copied into the new element.
                        selectedHtml = _browser.Document.DomDocument.selection.createRange().htmlText

                        newElement = Me._browser.Document.CreateElement(Mid(CType(FormatSelectionCombo.SelectedItem, String), 2, Len(FormatSelectionCombo.SelectedItem) - 2))
                        InsertMarkupElement(newElement, CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2), TextRange)
                        newElement.InnerHtml = selectedHtml
                        EndUndoUnit()
                    End If
                    If TextRange IsNot Nothing Then
                        ' The COM references are released explicitly here; the other branches
                        ' create no such references.
                        Marshal.ReleaseComObject(TextRange)
                    End If
                    If parentElement IsNot Nothing Then
                        Marshal.ReleaseComObject(parentElement)
                    End If
                End If
            Else
                _browser.Document.ExecCommand("FormatBlock", False, "<" & Mid(CType(FormatSelectionCombo.SelectedItem, String), 2, Len(FormatSelectionCombo.SelectedItem) - 2) & ">")
            End If
        ElseIf FormatSelectionCombo.SelectedItem Like Resources.NormalFormatted Or FormatSelectionCombo.SelectedItem Like "" Then
            ' "Normal" or an empty item both map to paragraph format.
            _browser.Document.ExecCommand("FormatBlock", False, Resources.FormatP)

        ElseIf FormatSelectionCombo.SelectedItem Like Resources.Header1Formatted Then
            _browser.Document.ExecCommand("FormatBlock", False, Resources.FormatH1)

        ElseIf FormatSelectionCombo.SelectedItem Like Resources.header2Formatted Then
            _browser.Document.ExecCommand("FormatBlock", False, Resources.FormatH2)

        ElseIf FormatSelectionCombo.SelectedItem Like Resources.header3Formatted Then
            _browser.Document.ExecCommand("FormatBlock", False, Resources.FormatH3)

        End If
        ' Focus goes back to the document body, since picking from the combo moves focus away from
        ' the editor.
        _browser.Document.Body.Focus()

        RefreshCurrentElement()
        IsDirty = True
        ' Exit Sub keeps the success path from falling into the E0 error block.
        Exit Sub


' Err.Description carries the message of whichever call failed after On Error took effect.
E0:     RaiseEvent OperationError(Me, New OperationErrorEventArgs(Resources.FormatPropogationError, Err.Description))


    End Sub

End Class
End Namespace
