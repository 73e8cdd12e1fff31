' Edits images, applies font commands and sets up the toolbar for the HTML editor control that
' works on `_browser`'s document. `EditImage` loads an element's attributes and style into a
' `frmImgProperties` dialog, then builds a new element from the dialog's values and swaps it in
' for the old one. The font methods focus the document body and take a range from the MSHTML
' selection, run their command only when `queryCommandEnabled` allows it, and release the COM
' range at the end. The combo handlers call them only when `_suppressEvents` is False and
' `CheckLicense` returns False. `ApplyToolbarVisibility` hides the items named in
' `_hiddenToolbarItems` and then thins out runs of separators.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports StringResources

Namespace Solbevex
    Partial Public Class HTMLEditControl
        Inherits UserControl

#Region "Fields"
        ''' <summary>
        ''' Names of `ToolStrip1` items to hide, joined by the string from `GetString(3706)`; when
        ''' it is Nothing, `ApplyToolbarVisibility` changes nothing.
        ''' </summary>
        Private _hiddenToolbarItems As String
        ''' <summary>
        ''' Caption handed to each `frmImgProperties` dialog that `EditImage` creates.
        ''' </summary>
        Private _dialogCaption As String
#End Region

#Region "Methods"
#Region "Private"

        ''' <summary>
        ''' Returns True only when the user confirms and the replacement element is built and
        ''' inserted. It returns False on cancel, on a failure while filling the dialog (the dialog
        ''' is then never shown) and on a failure while building; both failures also raise
        ''' `OperationError`.
        ''' </summary>
        <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
        Private Overloads Function EditImage(ByRef e As HtmlElement) As Boolean

            HideCaret()

            Dim returnValue As Boolean

            Dim objFrmImage As frmImgProperties = New frmImgProperties(_dialogCaption)
            ' The handler is detached on both exits after this point, in the early Catch and after
            ' the dialog closes.
            AddHandler objFrmImage.ConfigurationError, AddressOf OnConfigurationError

            Dim objStyle As CookieStrings.KeyValueStore
            Dim safeClasses As String

            Try
                ' `objStyle` holds the old element's style and becomes the new element's style
                ' after the dialog, so style keys the dialog never touches carry over.
                objStyle = New CookieStrings.KeyValueStore(e.Style)
                objFrmImage.txtAltText.Text = e.GetAttribute(StringLookup.GetString(30610))
                objFrmImage.txtBorder.Text = e.GetAttribute(StringLookup.GetString(8680))
                ' The class attribute is held here because `eNeu` starts bare; it is written back
                ' at the end only when it is non-empty.
                safeClasses = e.GetAttribute(StringLookup.GetString(13174))

                ' The style value wins over the attribute. A value matching the `GetString(8276)`
                ' keyword is shown as that keyword with the unit box disabled. Any other value is
                ' split by two patterns into a number for the text box and a unit for the combo.
                If Not objStyle.GetValue(StringLookup.GetString(13532)) Is Nothing Then
                    If Regex.Match(objStyle.GetValue(StringLookup.GetString(13532)), StringLookup.GetString(30620), RegexOptions.IgnoreCase).Value.ToLower = StringLookup.GetString(8276) Then
                        objFrmImage.txtHeight.Text = StringLookup.GetString(8276)
                        objFrmImage.cboHeightUnits.Enabled = False
                    Else
                        objFrmImage.txtHeight.Text = Regex.Match(objStyle.GetValue(StringLookup.GetString(13532)), StringLookup.GetString(30642), RegexOptions.IgnoreCase).Value
                        objFrmImage.cboHeightUnits.Text = Regex.Match(objStyle.GetValue(StringLookup.GetString(13532)), StringLookup.GetString(30652), RegexOptions.IgnoreCase).Value
                    End If
                Else
                    ' With no style entry, the attribute's number is used and the unit combo gets
                    ' the fixed text from `GetString(8156)`. An empty attribute leaves the box
                    ' blank, so nothing is written back for it.
                    If Not e.GetAttribute(StringLookup.GetString(13532)) = "" Then
                        objFrmImage.txtHeight.Text = Regex.Match(e.GetAttribute(StringLookup.GetString(13532)), StringLookup.GetString(30642), RegexOptions.IgnoreCase).Value
                        objFrmImage.cboHeightUnits.Text = StringLookup.GetString(8156)
                    End If
                End If

                ' Width follows exactly the same style-then-attribute rules as height above.
                If Not objStyle.GetValue(StringLookup.GetString(13518)) Is Nothing Then
                    If Regex.Match(objStyle.GetValue(StringLookup.GetString(13518)), StringLookup.GetString(30620), RegexOptions.IgnoreCase).Value.ToLower = StringLookup.GetString(8276) Then
                        objFrmImage.txtWidth.Text = StringLookup.GetString(8276)
                        objFrmImage.cboWidthUnits.Enabled = False
                    Else
                        objFrmImage.txtWidth.Text = Regex.Match(objStyle.GetValue(StringLookup.GetString(13518)), StringLookup.GetString(30642), RegexOptions.IgnoreCase).Value
                        objFrmImage.cboWidthUnits.Text = Regex.Match(objStyle.GetValue(StringLookup.GetString(13518)), StringLookup.GetString(30652), RegexOptions.IgnoreCase).Value
                    End If
                Else
                    If Not e.GetAttribute(StringLookup.GetString(13518)) = "" Then
                        objFrmImage.txtWidth.Text = Regex.Match(e.GetAttribute(StringLookup.GetString(13518)), StringLookup.GetString(30642), RegexOptions.IgnoreCase).Value
                        objFrmImage.cboWidthUnits.Text = StringLookup.GetString(8156)
                    End If
                End If

                ' With `_convertUrls` set, the source is shown relative via
                ' `MakeRelativeImagePath` and is turned back into an absolute URI after the
                ' dialog.
                If _convertUrls Then
                    objFrmImage.txtSource.Text = MakeRelativeImagePath(e.GetAttribute(StringLookup.GetString(13436)))
                Else
                    objFrmImage.txtSource.Text = e.GetAttribute(StringLookup.GetString(13436))
                End If
                ' A source containing the `GetString(30678)` text locks the box; a locked source
                ' is later written back exactly as shown, because the conversion branch requires
                ' `Enabled`.
                If objFrmImage.txtSource.Text.Contains(StringLookup.GetString(30678)) Then
                    objFrmImage.txtSource.Enabled = False
                Else
                    objFrmImage.txtSource.Enabled = True
                End If

                objFrmImage.cboAlign.Text = e.GetAttribute(StringLookup.GetString(13422))

            Catch ex As Exception
                ' Failure before the dialog opens: the form is dropped without being shown or
                ' closed, and the method returns False.
                RemoveHandler objFrmImage.ConfigurationError, AddressOf OnConfigurationError
                objFrmImage = Nothing
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(30704), StringLookup.GetString(30766) & ex.Message))
                Return False
            End Try

            ' `_isDialogOpen` is True only while the modal dialog blocks.
            _isDialogOpen = True
            objFrmImage.ShowDialog(Me)
            _isDialogOpen = False

            If Not objFrmImage.UserCancelled Then
                Try
                    ' A fresh element replaces `e` rather than `e` being edited in place. Only alt
                    ' text, border, class, source and align are set on it, plus the style assigned
                    ' after insertion.
                    Dim eNeu As HtmlElement = _browser.Document.CreateElement(StringLookup.GetString(20266))

                    If objFrmImage.txtAltText.Text <> "" Then eNeu.SetAttribute(StringLookup.GetString(13446), objFrmImage.txtAltText.Text)
                    If objFrmImage.txtBorder.Text <> "" Then eNeu.SetAttribute(StringLookup.GetString(13548), objFrmImage.txtBorder.Text)
                    ' Reset takes the stored sizes out of the style, so the image shows at its own size.
                    If objFrmImage.ResetImage Then
                        ' Removal comes before the height and width checks below, so values still
                        ' in the text boxes set the keys again.
                        objStyle.RemoveKey(StringLookup.GetString(13532))
                        objStyle.RemoveKey(StringLookup.GetString(13518))
                    End If
                    ' A blank box leaves the style key as it is. Otherwise number and unit are
                    ' joined, e.g. "120" with unit "mm" gives "120mm"; the keyword is stored
                    ' alone.
                    If objFrmImage.txtHeight.Text <> "" Then
                        If objFrmImage.txtHeight.Text = StringLookup.GetString(8276) Then
                            objStyle.SetKey(StringLookup.GetString(13532), StringLookup.GetString(8276))
                        Else
                            objStyle.SetKey(StringLookup.GetString(13532), objFrmImage.txtHeight.Text & objFrmImage.cboHeightUnits.Text)
                        End If
                    End If
                    If objFrmImage.txtWidth.Text <> "" Then
                        If objFrmImage.txtWidth.Text = StringLookup.GetString(8276) Then
                            objStyle.SetKey(StringLookup.GetString(13518), StringLookup.GetString(8276))
                        Else
                            objStyle.SetKey(StringLookup.GetString(13518), objFrmImage.txtWidth.Text & objFrmImage.cboWidthUnits.Text)
                        End If
                    End If
                    ' In VB, an empty string equals `vbNullString`, so an empty class attribute is
                    ' skipped as well.
                    If safeClasses <> vbNullString Then
                        eNeu.SetAttribute(StringLookup.GetString(13174), safeClasses)
                    End If
                    ' Three cases. A source starting with `GetString(4340)` is resolved against
                    ' `_baseUrl` plus that prefix, with leading slashes trimmed. Any other source
                    ' is resolved against `_baseUrl` when that is set, or else parsed alone.
                    ' Backslashes in `_baseUrl` become slashes first, e.g. "C:\site" becomes
                    ' "C:/site". A relative source with no base makes `AbsoluteUri` throw, and the
                    ' Catch reports it.
                    If _convertUrls And objFrmImage.txtSource.Enabled Then
                        Dim redirectPath As Uri
                        If objFrmImage.txtSource.Text.StartsWith(StringLookup.GetString(4340)) Then
                            redirectPath = New Uri(New Uri(_baseUrl.Replace("\"c, "/"c) & StringLookup.GetString(4340)), objFrmImage.txtSource.Text.TrimStart(CType("/", Char)))
                        Else
                            If Not Me._baseUrl = "" Then
                                redirectPath = New Uri(New Uri(Me._baseUrl.Replace("\"c, "/"c)), objFrmImage.txtSource.Text)
                            Else
                                redirectPath = New Uri(objFrmImage.txtSource.Text, UriKind.RelativeOrAbsolute)
                            End If
                        End If
                        eNeu.SetAttribute(StringLookup.GetString(13436), redirectPath.AbsoluteUri)
                    Else
                        eNeu.SetAttribute(StringLookup.GetString(13436), objFrmImage.txtSource.Text)
                    End If

                    ' When nothing is selected, `SelectedItem` is Nothing, which VB compares equal
                    ' to "", so no align attribute is set.
                    If objFrmImage.cboAlign.SelectedItem <> "" Then
                        eNeu.SetAttribute(StringLookup.GetString(13422), objFrmImage.cboAlign.Text)
                    End If
                    ' Inserting the new element after the old one and then removing the old one
                    ' are grouped inside one `BeginUndoUnit`/`EndUndoUnit` pair.
                    BeginUndoUnit()
                    e.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, eNeu)
                    e.Parent.DomElement.removeChild(e.DomElement)
                    EndUndoUnit()
                    ' The style is set only after the element is in the document and after the
                    ' undo unit has closed; the `GetString(3706)` text is appended to the raw
                    ' style.
                    eNeu.Style = objStyle.GetRawValue() & StringLookup.GetString(3706)
                    returnValue = True
                Catch ex As Exception
                    RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(30704), StringLookup.GetString(30766) & ex.Message))
                    returnValue = False
                End Try
                ' These run after the Try block whether the build succeeded or failed.
                RefreshCurrentElement()
                IsDirty = True
            Else
                returnValue = False
            End If

            RemoveHandler objFrmImage.ConfigurationError, AddressOf OnConfigurationError
            ' Close follows `ShowDialog`, since a modal form is only hidden when its dialog ends.
            objFrmImage.Close()
            objFrmImage = Nothing

            Return returnValue

        End Function

        ''' <summary>
        ''' Under `On Error Resume Next`, a failing COM call is skipped and the result stays True.
        ''' It is False only when the command is reported disabled. The command runs on the
        ''' document, not on `selrange`.
        ''' </summary>
        <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
        Private Overloads Function setPropertyOnSelection(ByVal PropertyName As String _
                                                , ByVal TheValue As String) As Boolean

            On Error Resume Next

            Dim selrange As Object
            Dim Result As Boolean = True
            _browser.Document.Body.Focus()
            selrange = CObj(DirectCast(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.createRange()

            If selrange.queryCommandEnabled(PropertyName) Then
                _browser.Document.ExecCommand(PropertyName, False, TheValue)
            Else
                RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(30786), StringLookup.GetString(30834) & PropertyName))
                Result = False
            End If
            ' `selrange` is late-bound COM and is released explicitly rather than left for the
            ' garbage collector.
            If selrange IsNot Nothing Then Marshal.ReleaseComObject(selrange)
            Return Result

        End Function

        ''' <summary>
        ''' A "Control" selection returns False without raising `OperationError`. Otherwise the
        ''' command runs on the whole document, with no undo unit, and the document is marked dirty.
        ''' </summary>
        <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
        Public Function setFontNameOnSelection(ByVal FontName As String) As Boolean

            On Error Resume Next

            Dim SelectedText As mshtml.IHTMLTxtRange
            Dim Result As Boolean = True
            _browser.Document.Body.Focus()
            If CObj(DirectCast(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.type = "Control" Then
                Result = False
            Else
                SelectedText = CObj(DirectCast(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.createRange()
                If SelectedText.queryCommandEnabled("FontName") Then
                    _browser.Document.ExecCommand("FontName", False, FontName)
                    IsDirty = True
                Else
                    RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(30884), StringLookup.GetString(30834) & FontName))
                    Result = False
                End If
            End If
            If SelectedText IsNot Nothing Then Marshal.ReleaseComObject(SelectedText)
            Return Result

        End Function

        ''' <summary>
        ''' Unlike the font-name method, this one runs the command on the selection range itself,
        ''' inside an undo unit. The result is the command's own return value.
        ''' </summary>
        <SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
        Public Function setFontSizeOnSelection(ByVal FontSize As String) As Boolean

            On Error Resume Next

            Dim SelectedText As mshtml.IHTMLTxtRange
            Dim Result As Boolean = True
            _browser.Document.Body.Focus()
            If CObj(DirectCast(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.type = "Control" Then
                Result = False
            Else
                SelectedText = CObj(DirectCast(_browser.Document.DomDocument, mshtml.IHTMLDocument2)).selection.createRange()
                If SelectedText.queryCommandEnabled("FontSize") Then
                    BeginUndoUnit()
                    Result = SelectedText.execCommand("FontSize", False, FontSize)
                    EndUndoUnit()
                    IsDirty = True
                Else
                    RaiseEvent OperationError(Me, New OperationErrorEventArgs(StringLookup.GetString(30932), StringLookup.GetString(30980)))
                    Result = False
                End If
            End If
            If SelectedText IsNot Nothing Then Marshal.ReleaseComObject(SelectedText)
            Return Result

        End Function

        ''' <summary>
        ''' Draws the `GetString(31026)` hint text in light gray while the combo is empty; `Text =
        ''' Nothing` is also true for "". Paint errors are swallowed.
        ''' </summary>
        Private Sub OnFontComboPaint(sender As Object, e As PaintEventArgs) Handles FontToolStripComboBox.Paint

            Try
                If FontToolStripComboBox.Text = Nothing Then
                    e.Graphics.DrawString(StringLookup.GetString(31026), FontToolStripComboBox.Font, Brushes.LightGray, e.ClipRectangle)
                End If
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' `_suppressEvents` stops changes made by code from being applied to the document. Focus
        ''' goes back to the body so editing resumes in the document.
        ''' </summary>
        Private Sub OnFontNameChanged(sender As Object, e As EventArgs) Handles FontToolStripComboBox.SelectedIndexChanged

            If _suppressEvents = False Then
                If CheckLicense(sender) = False Then
                    setFontNameOnSelection(FontToolStripComboBox.Text)
                    _browser.Document.Body.Focus()
                    RefreshCurrentElement()
                    IsDirty = True
                End If
            End If

        End Sub

        ''' <summary>
        ''' Wired to both `SelectedIndexChanged` and `TextUpdate`, so typed size text is applied on
        ''' each edit, not only when a list item is chosen.
        ''' </summary>
        Private Sub OnFontSizeChanged(sender As Object, e As EventArgs) Handles FontSizeComboBox.SelectedIndexChanged, FontSizeComboBox.TextUpdate

            If _suppressEvents = False Then
                If CheckLicense(sender) = False Then
                    setFontSizeOnSelection(FontSizeComboBox.Text)
                    _browser.Document.Body.Focus()
                    RefreshCurrentElement()
                    IsDirty = True
                End If
            End If

        End Sub

        Private Sub ApplyToolbarVisibility()
            Dim bolLastItemSeperator As Boolean

            If Not _hiddenToolbarItems Is Nothing Then

                Try
                    ' A limit of -1 keeps every piece. Empty pieces from doubled separators are
                    ' skipped below, and each name is trimmed before lookup.
                    Dim deactivatedItems() As String = Split(_hiddenToolbarItems, StringLookup.GetString(3706), -1, CompareMethod.Binary)

                    ToolStrip1.SuspendLayout()
                    ToolStrip1.Refresh()

                    ' First make every item visible again.
                    For Each CbxItem As ToolStripItem In ToolStrip1.Items
                        ' Every item is shown first, so each call starts from a fully visible
                        ' strip rather than adding to earlier hiding.
                        CbxItem.Visible = True
                    Next CbxItem

                    ' Now hide all configured items.
                    Dim I As Integer
                    For I = 0 To deactivatedItems.Length - 1
                        If Not deactivatedItems(I) = "" Then

                            Try
                                ' An unknown name makes `Items(name)` return Nothing and the
                                ' property set throw. The Catch raises `ConfigurationError` with
                                ' that entry, and the loop goes on to the next name.
                                ToolStrip1.Items(deactivatedItems(I).Trim).Visible = False
                            Catch ex As Exception
                                RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs(StringLookup.GetString(31038), StringLookup.GetString(31068) & deactivatedItems(I)))
                            End Try
                        End If

                    Next I

                    ' A separator is shown only if the last visible non-separator item came after
                    ' the previous separator. Hidden items leave the flag alone. For A, sep, B
                    ' (hidden), sep, C, the first separator shows and the second is hidden. A
                    ' leading separator stays visible because the flag starts False.
                    For Each CbxItem As ToolStripItem In ToolStrip1.Items
                        Try
                            If TypeOf CbxItem Is ToolStripSeparator Then
                                TryCast(CbxItem, ToolStripSeparator).Visible = Not bolLastItemSeperator
                                bolLastItemSeperator = True
                            ElseIf CbxItem.Visible And TryCast(CbxItem, ToolStripSeparator) Is Nothing Then
                                bolLastItemSeperator = False
                            End If
                        Catch
                        End Try
                    Next

                Catch
                Finally
                    ' `ResumeLayout` sits in Finally so it is always paired with `SuspendLayout`,
                    ' even when the work above fails.
                    ToolStrip1.ResumeLayout(True)
                End Try

            End If

        End Sub

        ''' <summary>
        ''' Fired by the grid menu item's `ColorChosen` event, whose arguments give the chosen row
        ''' and column counts for `InsertTable`.
        ''' </summary>
        Private Sub OnInsertTable(ByVal sender As System.Object, ByVal e As GridSelection.CellSelectedEventArgs) Handles TableOptionsToolStripMenuItem.ColorChosen

            If Not CheckLicense(sender) Then

                Dim t As HtmlElement = InsertTable(e.Row, e.Column)

                Try

                    ' The first child of the table's first child gets focus, becomes
                    ' `_currentElement` and receives the caret. Any failure here, including a
                    ' Nothing `t`, is swallowed, and `IsDirty` is then left unset.
                    If t.Children.Count <> 0 Then
                        t.Children(0).Children(0).Focus()
                        _currentElement = t.Children(0).Children(0)

                        PlaceCaretAdjacentTo(t.Children(0).Children(0), ELEM_ADJ.ELEM_ADJ_AfterBegin)
                    End If

                    IsDirty = True
                Catch
                End Try
            End If

        End Sub

#End Region
#End Region
    End Class

End Namespace
