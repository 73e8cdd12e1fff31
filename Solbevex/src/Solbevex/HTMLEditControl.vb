' Cut, copy and paste commands for an HTML editing control, working either on the browser-hosted
' document's selection or, while _codeViewActive is set, on the RichTextBox code view. Each
' command raises UserInteraction, then a cancellable event, and stops before any change if that
' event is cancelled. Cut runs copy_document and deletes only when it returns True. Paste tries
' the clipboard formats in a fixed order inside one undo unit, then sets _currentElement and
' refreshes the toolbar. Errors are reported through OperationError instead of being thrown, and
' COM range objects are released on every exit.
Imports Solbevex
Imports Solbevex.mshtml
Imports HtmlClipboard
Imports System.ComponentModel.Design
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Solbevex

    Partial Public Class HTMLEditControl
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Folder prefix for images pasted from the clipboard; it is joined to the file name with
        ''' no separator added, so it needs its own trailing backslash.
        ''' </summary>
        Private _basePath As String

        ''' <summary>
        ''' Raised first by each command, before the cancellable event, whether or not the command
        ''' is then cancelled.
        ''' </summary>
        Public Event UserInteraction As UserInteractionEventHandler
        Public Event UserInteractionCancellable As CancellableUserInteractionEventHandler
        ''' <summary>
        ''' Raised from the error handlers with the command's name and an empty message; the command
        ''' itself then ends without throwing.
        ''' </summary>
        Public Event OperationError As OperationErrorEventHandler

#Region " Methods "
        ''' <summary>
        ''' The link demand requires callers to hold unmanaged-code permission, since the commands
        ''' drive the MSHTML COM document.
        ''' </summary>
        <Security.SecurityCriticalAttribute()> _
<System.Security.Permissions.SecurityPermission( _
  System.Security.Permissions.SecurityAction.LinkDemand, _
  Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
        Public Sub cut_document()
            ' Any failure jumps to errorHandler, which skips setting IsDirty.
            On Error GoTo errorHandler
            Dim cancel As Boolean
            RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(NameOf(cut_document)))
            Dim args As New CancellableUserInteractionEventsArgs(NameOf(cut_document), cancel, Nothing)
            RaiseEvent CancellableUserInteraction(Me, args)
            If args.Cancel Then Return
            If Not _codeViewActive Then

                ' While the property grid has focus, nothing is cut, but the current element is
                ' still refreshed and the document is still marked dirty.
                If Not PropertyGrid1.ContainsFocus Then

                    ' Selection type "None" means nothing is selected, so there is nothing to cut.
                    ' copy_document raises its own pair of events under its own name before the
                    ' delete runs, and a copy that failed or was cancelled deletes nothing.
                    If _browser.Document.DomDocument.selection.type <> "None" Then
                        If Not copy_document() Then Return
                        ' Deletes the current selection from the document, which is the part of
                        ' the cut after the clipboard copy.
                        _browser.Document.ExecCommand("Delete", False, True)
                        RefreshToolbarState()
                    End If
                End If
                RefreshCurrentElement()
            Else
                RichTextBox1.Cut()
            End If
            ' The document is marked dirty even if nothing was removed.
            IsDirty = True
            Return
errorHandler:
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(cut_document), ""))

        End Sub

        <Security.SecurityCriticalAttribute()> _
<System.Security.Permissions.SecurityPermission( _
  System.Security.Permissions.SecurityAction.LinkDemand, _
  Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
        Public Function copy_document() As Boolean
            ' Set only on the branch matching the selection type, and released in Handler on both
            ' the success path and the error path.
            Dim cRange As IHTMLTxtRange
            Dim ctrlRange As IHTMLControlRange
            Dim cancel As Boolean
            On Error GoTo errorHandler
            RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(NameOf(copy_document)))
            Dim args As New CancellableUserInteractionEventsArgs(NameOf(copy_document), cancel, Nothing)
            RaiseEvent CancellableUserInteraction(Me, args)
            If args.Cancel Then Return False
            If Not _codeViewActive Then
                If Not PropertyGrid1.ContainsFocus Then
                    If Not _browser.Document.DomDocument.selection.type = "None" Then
                        ' A text selection puts both its HTML and its plain text on the clipboard,
                        ' so targets that accept either format can paste it.
                        If _browser.Document.DomDocument.selection.type = "Text" Then

                            cRange = _browser.Document.DomDocument.selection.createRange
                            ClipboardHtml.CopyHtml(cRange.htmlText, cRange.text)
                        Else
                            ' A control selection with exactly one item copies _currentElement,
                            ' which relies on the current element being that selected control;
                            ' with several items the browser's own Copy command is used.
                            ctrlRange = _browser.Document.DomDocument.selection.createRange
                            If ctrlRange.length = 1 Then
                                ClipboardHtml.CopyHtml(_currentElement.OuterHtml, _currentElement.OuterText)
                            Else
                                ctrlRange.execCommand("Copy", False, False)
                            End If
                        End If

                    End If

                End If
            Else
                RichTextBox1.Copy()
            End If
            ' True tells a cut that the copy was made; a cancel or an error returns False.
            copy_document = True

' Reached by falling through after success and from errorHandler; the function result stays False
' unless the assignment above ran.
Handler:
            ' Keeps a failing release from jumping back into errorHandler.
            On Error Resume Next
            If cRange IsNot Nothing Then Marshal.ReleaseComObject(cRange)
            If ctrlRange IsNot Nothing Then Marshal.ReleaseComObject(ctrlRange)
            Exit Function
errorHandler:
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(copy_document), ""))
            ' Goes back to Handler so the COM ranges are released after an error, too.
            GoTo Handler
        End Function

        <Security.SecurityCriticalAttribute()> _
<System.Security.Permissions.SecurityPermission( _
  System.Security.Permissions.SecurityAction.LinkDemand, _
  Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
        Public Sub paste_document()
            ' cRange is set by the HTML and text branches and tempElement by the table and image
            ' branches; after the paste, whichever is set decides the new current element.
            Dim cRange As IHTMLTxtRange
            Dim tempElement As HtmlElement
            Dim localElement As Boolean, cancel As Boolean
            On Error GoTo errorHandler

            RaiseEvent UserInteraction(Me, New UserInteractionEventsArgs(NameOf(paste_document)))
            Dim args As New CancellableUserInteractionEventsArgs(NameOf(paste_document), cancel, Nothing)
            RaiseEvent CancellableUserInteraction(Me, args)
            If args.Cancel Then Return
            If Not _codeViewActive Then

                If Not PropertyGrid1.ContainsFocus Then
                    ' Groups everything the paste inserts into one undo step, closed at
                    ' EndUndoUnit below or in errorHandler.
                    BeginUndoUnit()
                    ' A control selection (type other than "Text" or "None") is cleared before
                    ' inserting.
                    If Not (_browser.Document.DomDocument.selection.type = "Text" Or _browser.Document.DomDocument.selection.type = "None") Then _browser.Document.DomDocument.selection.clear()
                    ' Formats are tested in this order and only the first match is pasted: CSV,
                    ' image, supported file drop, HTML, Unicode text, then plain text.
                    If Clipboard.ContainsText(TextDataFormat.CommaSeparatedValue) Then
                        ' The 1x1 table is only a placeholder whose inner HTML is replaced;
                        ' GetText() without a format reads the clipboard's Unicode text, not the
                        ' CSV data.
                        tempElement = InsertTable(1, 1)
                        tempElement.InnerHtml = BuildTableText(Clipboard.GetText())
                    ElseIf Clipboard.ContainsImage Then
                        Dim tempPath As String
                        If _basePath IsNot Nothing Then
                            ' The name is a new GUID, so no earlier paste or other file in the
                            ' folder is overwritten. _basePath is concatenated as is, so with
                            ' "C:\docs\" this gives "C:\docs\<guid>.png".
                            tempPath = _basePath & Guid.NewGuid().ToString("N") & ".png"
                        Else
                            ' Without a base path, the image goes to the user's Personal
                            ' (Documents) folder, with a backslash added between folder and name.
                            tempPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & Guid.NewGuid().ToString("N") & ".png"

                        End If

                        ' The image is written to disk before the img element is created and stays
                        ' there; the element only refers to the file.
                        Clipboard.GetImage().Save(tempPath, ImageFormat.Png)
                        tempElement = InsertHTMLElement("img")
                        tempElement.SetAttribute("src", "file://" & EscapeFilePath(tempPath.Replace("\", "/")))

                    ElseIf Clipboard.ContainsFileDropList AndAlso ContainsSupportedFile(Clipboard.GetFileDropList) Then
                        ' The branch runs only when at least one file is supported; the loop
                        ' inserts one img per accepted file, skips the rest, and leaves
                        ' tempElement on the last one inserted.
                        Dim fileDropList As Specialized.StringCollection = Clipboard.GetFileDropList()
                        Dim FDPicEnum As Specialized.StringEnumerator = fileDropList.GetEnumerator()
                        Do While FDPicEnum.MoveNext()
                            Dim dropImage As String = FDPicEnum.Current
                            If HasSupportedExtension(dropImage) Then
                                tempElement = InsertHTMLElement("img")
                                tempElement.SetAttribute("src", "file://" & EscapeFilePath(dropImage.Replace("\", "/")))
                            End If
                        Loop

                    ElseIf Clipboard.ContainsText(TextDataFormat.Html) AndAlso Environment.Version.CompareTo(New System.Version("4.0")) > 0 Then
                        ' The range is taken before anything is inserted, so the paste lands at
                        ' the selection the user had.
                        cRange = _browser.Document.DomDocument.selection.createRange
                        ' A detached div serves as a parser: assigning InnerHtml and reading it
                        ' back yields the browser's normalized markup.
                        Dim rTextRangeAsElement As HtmlElement = _browser.Document.CreateElement("div")
                        ' While the clipboard source is checked, errors do not reach errorHandler;
                        ' localElement keeps its default False unless a test sets it.
                        On Error Resume Next

                        If ClipboardHtml.FromClipboard(Me.Handle) IsNot Nothing Then
                            If ClipboardHtml.FromClipboard(Me.Handle).GetSourceUrl() Is Nothing AndAlso Not ClipboardHtml.FromClipboard(Me.Handle).GetHtml().Contains("<div") Then
                                localElement = True
                            ElseIf TypeOf ClipboardHtml.FromClipboard(Me.Handle).GetSourceUrl() Is Uri Then
                                localElement = ClipboardHtml.FromClipboard(Me.Handle).GetSourceUrl().AbsolutePath.EndsWith(".mhtml", StringComparison.InvariantCultureIgnoreCase) Or ClipboardHtml.FromClipboard(Me.Handle).GetSourceUrl().AbsolutePath.EndsWith(".htm", StringComparison.InvariantCultureIgnoreCase)

                            End If
                        Else
                            localElement = False
                        End If
                        ' Restores normal error handling for the rest of the paste.
                        On Error GoTo errorHandler
                        ' Local content is run through CleanMarkup when _cleanPastedHtml is set;
                        ' otherwise the raw fragment is used, with non-ASCII characters encoded
                        ' when _isEnabled is set.
                        If localElement Then
                            If _cleanPastedHtml Then
                                Dim iStr As String
                                If ClipboardHtml.FromClipboard(Me.Handle) IsNot Nothing Then
                                    ' Line breaks in the source are white space in HTML, so each LF
                                    ' and each CR becomes a space, also inside a tag.
                                    iStr = ClipboardHtml.FromClipboard(Me.Handle).GetFragment().Replace("<body ", Nothing).Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, " ")
                                Else
                                    iStr = Clipboard.GetText(TextDataFormat.Html)
                                End If
                                If _isEnabled Then
                                    rTextRangeAsElement.InnerHtml = CleanMarkup(iStr, False, False, True)
                                Else
                                    rTextRangeAsElement.InnerHtml = CleanMarkup(iStr, False, False, True)
                                End If
                            Else
                                Dim iStr As String
                                iStr = ClipboardHtml.FromClipboard(Me.Handle).GetFragment().Replace("<body ", Nothing).Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, " ")
                                If _isEnabled Then
                                    rTextRangeAsElement.InnerHtml = EncodeNonAscii(iStr)
                                Else
                                    rTextRangeAsElement.InnerHtml = iStr
                                End If

                            End If
                        Else
                            ' Content from other sources is inserted without cleaning or encoding.
                            If ClipboardHtml.FromClipboard(Me.Handle) IsNot Nothing Then
                                rTextRangeAsElement.InnerHtml = ClipboardHtml.FromClipboard(Me.Handle).GetFragment().Replace("<body ", Nothing).Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, " ")
                            Else
                                rTextRangeAsElement.InnerHtml = Clipboard.GetText(TextDataFormat.Html)
                            End If

                        End If

                        ' Inside elements that IsSpecialTag accepts, a BR is appended and its
                        ' OuterHtml is replaced by the content, so the content becomes the
                        ' element's last child instead of going to the caret range.
                        If IsSpecialTag(_currentElement.TagName) Then
                            _currentElement.AppendChild(_browser.Document.CreateElement("BR")).OuterHtml = rTextRangeAsElement.InnerHtml
                        Else
                            ' pasteHTML replaces the range's content with the markup at the saved
                            ' selection.
                            cRange.pasteHTML(rTextRangeAsElement.InnerHtml)
                        End If

                    ElseIf Clipboard.ContainsText(TextDataFormat.UnicodeText) Then
                        ' Unicode text is HTML-encoded so markup characters appear literally, e.g.
                        ' "a<b" becomes "a&lt;b"; with _isEnabled, non-ASCII characters are
                        ' encoded as well.
                        cRange = _browser.Document.DomDocument.selection.createRange
                        If _isEnabled Then
                            If IsSpecialTag(_currentElement.TagName) Then
                                _currentElement.AppendChild(_browser.Document.CreateElement("BR")).OuterHtml = EncodeNonAscii(EncodeHtml(Clipboard.GetText(TextDataFormat.UnicodeText)))
                            Else
                                cRange.pasteHTML(EncodeNonAscii(EncodeHtml(Clipboard.GetText(TextDataFormat.UnicodeText))))
                            End If
                        Else
                            If IsSpecialTag(_currentElement.TagName) Then
                                _currentElement.AppendChild(_browser.Document.CreateElement("BR")).OuterHtml = EncodeHtml(Clipboard.GetText(TextDataFormat.UnicodeText))
                            Else
                                cRange.pasteHTML(EncodeHtml(Clipboard.GetText(TextDataFormat.UnicodeText)))
                            End If


                        End If
                    ElseIf Clipboard.ContainsText(TextDataFormat.Text) Then
                        ' Unlike the HTML branch, which turns line breaks into spaces, here "<body
                        ' " is dropped and each CR and LF is removed, so "ab" CR LF "cd" is pasted
                        ' as "abcd".
                        cRange = _browser.Document.DomDocument.selection.createRange
                        If _isEnabled Then
                            If IsSpecialTag(_currentElement.TagName) Then
                                _currentElement.AppendChild(_browser.Document.CreateElement("BR")).OuterHtml = EncodeNonAscii(EncodeHtml(Clipboard.GetText(TextDataFormat.Text).Replace("<body ", Nothing).Replace(ControlChars.Lf, Nothing).Replace(ControlChars.Cr, Nothing)))
                            Else
                                cRange.pasteHTML(EncodeNonAscii(EncodeHtml(Clipboard.GetText(TextDataFormat.Text).Replace("<body ", Nothing).Replace(ControlChars.Lf, Nothing).Replace(ControlChars.Cr, Nothing))))
                            End If
                        Else
                            If IsSpecialTag(_currentElement.TagName) Then
                                _currentElement.AppendChild(_browser.Document.CreateElement("BR")).OuterHtml = EncodeHtml(Clipboard.GetText(TextDataFormat.Text).Replace("<body ", Nothing).Replace(ControlChars.Lf, Nothing).Replace(ControlChars.Cr, Nothing))
                            Else
                                cRange.pasteHTML(EncodeHtml(Clipboard.GetText(TextDataFormat.Text).Replace("<body ", Nothing).Replace(ControlChars.Lf, Nothing).Replace(ControlChars.Cr, Nothing)))
                            End If


                        End If

                    End If
                    ' The undo unit is closed and the document is marked dirty even when no
                    ' clipboard format matched.
                    EndUndoUnit()
                    IsDirty = True
                    ' A range-based paste takes the element under the caret as current; a table or
                    ' image paste takes the inserted element; otherwise _currentElement is
                    ' unchanged.
                    If cRange IsNot Nothing Then
                        _currentElement = _browser.Document.GetElementFromPoint(GetCaretPosition())
                    ElseIf tempElement IsNot Nothing Then
                        _currentElement = tempElement
                    End If

                    RefreshToolbarState()
                End If
            Else
                ' Only the text format is pasted into the code view, so no rich formatting reaches
                ' the source text.
                RichTextBox1.Paste(DataFormats.GetFormat("Text"))
                IsDirty = True
            End If

Handler:
            ' Keeps a failing release from re-entering errorHandler.
            On Error Resume Next
            If cRange IsNot Nothing Then Marshal.ReleaseComObject(cRange)
            Exit Sub
errorHandler:
            ' A failure after BeginUndoUnit still closes the undo step.
            EndUndoUnit()
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(paste_document), ""))
            GoTo Handler
        End Sub
        ''' <summary>
        ''' Falls back to the unencoded input if HtmlEncode throws, so a paste still inserts
        ''' something.
        ''' </summary>
        Private Function EncodeHtml(ByVal data As String) As String
            Try
                EncodeHtml = Net.WebUtility.HtmlEncode(data)
            Catch
                EncodeHtml = data
            End Try
        End Function
#End Region

    End Class

End Namespace
