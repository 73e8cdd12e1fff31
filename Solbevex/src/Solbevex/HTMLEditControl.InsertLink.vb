' Insert_Link opens a hyperlink dialog either to edit the anchor at the caret or to wrap the
' current selection in a new one. Named anchors in the body are collected into the dialog's anchor
' list first. If the caret is inside an "a" element, its href is parsed into a Uri that pre-fills
' the protocol, address, target, or anchor name, and the dialog's result is written back to that
' element. Otherwise the dialog is pre-filled from the base URL and a new "a" is inserted around
' the captured selection. Each accepted change sits between BeginUndoUnit and EndUndoUnit, and
' failures are raised through OperationError labelled "Insert Link".
Option Explicit On
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports System.IO
Imports System.Windows.Forms.Design

Imports System.Runtime.InteropServices
Imports StringResources
Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    ''' <summary>
    ''' Callers must hold unmanaged-code permission, which the LinkDemand checks when the call is
    ''' linked rather than on each call.
    ''' </summary>
    <System.Security.SecurityCritical(), SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Sub Insert_Link()

        ' Add all anchor names in document to list
        Dim dlg As HyperlinkDialogs.HyperlinkDialog = New HyperlinkDialogs.HyperlinkDialog(_dialogCaption)
        Dim url As Uri

        ' A failure while collecting anchors is reported but does not stop the dialog from being
        ' prepared and shown.
        Try

            For Each el As HtmlElement In _browser.Document.Body.GetElementsByTagName("a")
                ' In VB a string compared with Nothing is compared with the empty string, so only
                ' anchors with a non-empty name are listed; repeated names are added once per
                ' occurrence.
                If el.GetAttribute("name") <> Nothing Then
                    dlg.cboAnchorList.Items.Add(el.GetAttribute("name"))
                End If
            Next el
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", ex.Message))
        End Try

        ' See if we have a link here
        Dim link As HtmlElement = FindAncestorByTag("a")
        ' When the caret is not inside an anchor, the current element itself is tried; editing
        ' happens only if the result is an "a" tag.
        If link Is Nothing Then link = _currentElement
        If Not link Is Nothing AndAlso link.TagName.ToLower = "a" Then

            ' Set up values for dialog box
            Try
                ' The relative-URL path applies only when conversion is on and a base URL exists;
                ' the Else branch treats the href as an absolute address.
                If _convertUrls And _baseUrl <> "" Then
                    Try
                        ' The href is read late-bound from the DOM element and parsed as either
                        ' relative or absolute, so a plain relative path does not throw here.
                        url = New Uri(CStr(CallByName(link.DomElement, StringLookup.GetString(20238), CallType.Get, "href")), UriKind.RelativeOrAbsolute)
                    Catch ex1 As UriFormatException
                        Try
                            ' On a format error the base URL is prepended as a string; if that
                            ' still fails, the base URL alone becomes the value so url is never
                            ' left unset.
                            url = New Uri(_baseUrl & CallByName(link.DomElement, StringLookup.GetString(20238), CallType.Get, "href"))
                        Catch
                            url = New Uri(_baseUrl)
                        End Try

                    End Try

                    If Not url.IsAbsoluteUri OrElse Not (url.Scheme = Uri.UriSchemeHttp Or url.Scheme = Uri.UriSchemeHttps Or url.Scheme = Uri.UriSchemeFtp _
                             Or url.Scheme = Uri.UriSchemeFile Or url.Scheme = Uri.UriSchemeMailto) Then
                        ' Only a relative result is resolved against the base; an absolute Uri
                        ' with an unlisted scheme passes through unchanged.
                        If Not url.IsAbsoluteUri Then
                            Dim b = New Uri(_baseUrl)
                            url = New Uri(b, CallByName(link.DomElement, StringLookup.GetString(20238), CallType.Get, "href").ToString)
                            ' At least get the host name and path right
                        End If
                    End If
                    dlg.BaseURL = (New Uri(_baseUrl).Host & New Uri(_baseUrl).AbsolutePath)
                Else
                    Try
                        ' GetAttribute returns the browser's href, which is parsed as an absolute
                        ' Uri; a parse failure retries with a looked-up prefix.
                        url = New Uri(link.GetAttribute("href"))
                    Catch ex As UriFormatException
                        url = New Uri(StringLookup.GetString(27184) & link.GetAttribute("href"))
                    End Try
                End If

                ' The relative checkbox is visible only when conversion is on and a base URL is
                ' set.
                dlg.chkRelativeURL.Visible = _convertUrls AndAlso _baseUrl <> ""
                Try
                    ' The checkbox is ticked when the link lies under the base URL; any exception
                    ' from IsBaseOf leaves its previous state.
                    dlg.chkRelativeURL.Checked = _convertUrls AndAlso _baseUrl <> "" AndAlso (New Uri(_baseUrl).IsBaseOf(url))
                Catch
                    ' Leave it as it was
                End Try

                ' Anchorpath is true when the parsed URL has no fragment.
                Dim Anchorpath As Boolean = (url.Fragment = Nothing)

                ' Fragment keeps its "#" while the href has every "#" removed, so for
                ' "page.html#sec" the values "#sec" and "page.htmlsec" differ and IsAnchor is
                ' true.
                Dim IsAnchor As Boolean = (url.Fragment <> link.GetAttribute("href").Replace("#", Nothing))

                ' Check they are NEITHER asked for, as set, NOR relative.
                ' Else convert to relative, or not, depending upon what is checked.

                Dim IsAny As Boolean = ((_convertUrls AndAlso _baseUrl <> "") _
                                        AndAlso (url.Fragment <> link.GetAttribute("href").Replace(_baseUrl, Nothing)))
                ' The Hyperlink tab is chosen for fragment-free links, or when IsAnchor and IsAny
                ' both hold; otherwise the Anchor tab is pre-filled with the fragment.
                If (Anchorpath) Or (IsAnchor And IsAny) Then

                    ' Handle on local store as the internals conversions
                    ' might put it somewhere we can't tell, in "If.. If.." etc
                    With dlg

                        ' Get set values
                        .cboTarget.SelectedItem = link.GetAttribute("target")
                        ' Each known scheme selects its protocol string and puts the rest of the
                        ' original text in the address box.
                        If url.Scheme = Uri.UriSchemeFile Then 'file://
                            .cboProtocol.SelectedItem = url.Scheme & Uri.SchemeDelimiter
                            .TextBox1.Text = url.OriginalString.Substring(Len(.cboProtocol.SelectedItem))
                        ElseIf url.Scheme = Uri.UriSchemeFtp Then 'ftp://
                            .cboProtocol.SelectedItem = url.Scheme & Uri.SchemeDelimiter
                            .TextBox1.Text = url.OriginalString.Substring(Len(.cboProtocol.SelectedItem))
                        ElseIf url.Scheme = Uri.UriSchemeHttp Then 'http://
                            .cboProtocol.SelectedItem = url.Scheme & Uri.SchemeDelimiter
                            .TextBox1.Text = url.OriginalString.Substring(Len(.cboProtocol.SelectedItem))
                        ElseIf url.Scheme = Uri.UriSchemeHttps Then 'https://
                            .cboProtocol.SelectedItem = url.Scheme & Uri.SchemeDelimiter
                            .TextBox1.Text = url.OriginalString.Substring(Len(.cboProtocol.SelectedItem))
                        ElseIf url.Scheme = Uri.UriSchemeMailto Then 'mailto:
                            .cboProtocol.SelectedItem = url.Scheme & ":"
                            .TextBox1.Text = url.OriginalString.Substring(Len(.cboProtocol.SelectedItem))
                        Else
                            ' Any other scheme gets "://" appended and falls back to either a
                            ' relative path or host-based text.
                            .cboProtocol.SelectedItem = url.Scheme & "://"
                            If _convertUrls Then
                                If _baseUrl <> "" AndAlso New Uri(_baseUrl).IsBaseOf(url) Then
                                    ' When the base URL contains the link, the box holds the path
                                    ' relative to the base, and the jump to Setup skips the
                                    ' absolute form below.
                                    .TextBox1.Text = (New Uri(_baseUrl)).MakeRelativeUri(url).ToString
                                    GoTo Setup
                                    ' Is relative
                                End If
                            End If
                            ' The absolute form omits the scheme and adds the port only when it is
                            ' non-default, e.g. "host:8080/p?q#f".
                            .TextBox1.Text = url.Host & IIf(url.IsDefaultPort, "", ":" & url.Port) _
                                     & url.PathAndQuery & url.Fragment

                        End If
' Both the relative and absolute branches meet here so the Hyperlink tab is selected either way.
Setup:
                        ' Show possible data
                        .tabCHyperlinks.SelectedTab = .tabHyperlink

                    End With
                Else
                    With dlg
                        ' The anchor name is the fragment with "#" removed, e.g. "#top" becomes
                        ' "top".
                        .cboAnchorList.Text = url.Fragment.Replace("#", Nothing)
                        .tabCHyperlinks.SelectedTab = .tabAnchor
                    End With
                End If
            Catch ex As Exception
                ' A failure while preparing the dialog reports the error and returns without
                ' showing it.
                RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", StringLookup.GetString(27332) & ex.Message))
                Exit Sub
            End Try

            ' The flag is true only while the modal dialog is open, which lets other members of
            ' the control know a dialog is showing.
            _isDialogOpen = True
            dlg.ShowDialog(Me)
            _isDialogOpen = False
            If dlg.OK() Then

                ' From here on, every exit path calls EndUndoUnit, so the undo unit is always
                ' closed even when an error is reported.
                BeginUndoUnit()

                ' The tab active when the dialog closed decides whether a URL or a "#name"
                ' reference is written.
                If dlg.tabCHyperlinks.SelectedTab Is dlg.tabHyperlink Then

                    Try
                        Try
                            ' With file or mailto the address is protocol plus text, and the relative
                            ' checkbox is ignored, as the dialog composes it.
                            If dlg.cboProtocol.SelectedItem = Uri.UriSchemeFile & Uri.SchemeDelimiter _
                                Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeFtp & ":///" _
                                Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttp & ":///" _
                                Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttps & ":///" _
                                Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeMailto & ":" Then
                                ' For these literal protocol strings the address is just protocol
                                ' plus text, and the relative checkbox is ignored.
                                url = New Uri(dlg.cboProtocol.SelectedItem + dlg.TextBox1.Text)
                            ElseIf dlg.BaseURL <> "" And dlg.chkRelativeURL.Checked = True Then
                                url = New Uri(dlg.cboProtocol.SelectedItem + dlg.BaseURL + dlg.TextBox1.Text)
                            Else
                                url = New Uri(dlg.cboProtocol.SelectedItem + dlg.TextBox1.Text)
                            End If
                        Catch ex As Exception
                            ' A malformed address leaves the element unchanged; the undo unit is
                            ' closed before returning.
                            RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", "Could not set URL correctly, it may have been cancelled." & vbCrLf & ex.Message))
                            EndUndoUnit()
                            Exit Sub
                        End Try

                        link.SetAttribute("href", url.ToString)

                        ' Find out if target actually selected
                        If dlg.cboTarget.SelectedItem Is Nothing OrElse Trim(dlg.cboTarget.SelectedItem) = "" _
                                    OrElse dlg.cboProtocol.SelectedItem = Uri.UriSchemeFile & ":///" _
                                    OrElse dlg.cboProtocol.SelectedItem = Uri.UriSchemeFtp & ":///" _
                                    OrElse dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttp & ":///" _
                                    OrElse dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttps & ":///" Then
                            ' Target is removed when none was chosen or the protocol matches one
                            ' of the listed strings; otherwise it is set below.
                            link.DomElement.removeAttribute("target")
                        Else
                            link.SetAttribute("target", dlg.cboTarget.SelectedItem)
                        End If
                    Catch ex As Exception
                        RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", "Could not set URL correctly, it may have been cancelled." & vbCrLf & ex.Message))
                        EndUndoUnit()
                        Exit Sub
                    End Try
                Else
                    ' Anchor references need no Uri parsing; the name is written directly after
                    ' "#".
                    link.SetAttribute("href", "#" & dlg.cboAnchorList.Text)
                End If
                EndUndoUnit()
                ' The current-element state is refreshed and the document marked dirty only after
                ' a successful edit.
                RefreshCurrentElement()
                IsDirty = True
            End If

            ' Drop dialog
            dlg.Close()

        Else
            ' Set values to add a link

            ' Set up Protocol, Base Addr (host = path)
            Try
                ' For a new link with conversion on and a base URL, the scheme and base address
                ' are pre-filled and relative mode is ticked by default.
                If _convertUrls Then
                    If _baseUrl <> "" Then
                        dlg.BaseURL = (New Uri(_baseUrl).Host & New Uri(_baseUrl).AbsolutePath)
                        dlg.cboProtocol.Text = (New Uri(_baseUrl).Scheme & "://")
                        dlg.chkRelativeURL.Visible = True
                        dlg.chkRelativeURL.Checked = True
                    Else
                        dlg.chkRelativeURL.Visible = False
                    End If
                Else
                    dlg.chkRelativeURL.Visible = False
                End If
            Catch
            End Try

            _isDialogOpen = True
            dlg.ShowDialog(Me)
            _isDialogOpen = False
            If dlg.OK() Then

                BeginUndoUnit()

                Dim selectedHtml As String
                If dlg.tabCHyperlinks.SelectedTab Is dlg.tabHyperlink Then
                    Dim newLink As HtmlElement

                    Try
                        ' URL assembly follows the same three cases used when editing an existing
                        ' link.
                        If dlg.cboProtocol.SelectedItem = Uri.UriSchemeFile & Uri.SchemeDelimiter _
                            Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeFtp & ":///" _
                            Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttp & ":///" _
                            Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeHttps & ":///" _
                            Or dlg.cboProtocol.SelectedItem = Uri.UriSchemeMailto & ":" Then
                            url = New Uri(dlg.cboProtocol.SelectedItem + dlg.TextBox1.Text)
                        ElseIf dlg.BaseURL <> "" And dlg.chkRelativeURL.Checked = True Then
                            url = New Uri(dlg.cboProtocol.SelectedItem + dlg.BaseURL + dlg.TextBox1.Text)
                        Else
                            url = New Uri(dlg.cboProtocol.SelectedItem + dlg.TextBox1.Text)
                        End If
                    Catch ex As Exception
                        RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", "Could not set URL correctly, it may have been cancelled." & vbCrLf & ex.Message))
                        EndUndoUnit()
                        Exit Sub
                    End Try

                    ' Take the current selection as the link's contents
                    Try
                        ' The same late-bound property is read and compared with "None" and
                        ' "Control" to choose how the link's contents are captured.
                        If CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(27396), CallType.Get) = "None" Then
                            ' With no selection, the typed address becomes the visible link text.
                            selectedHtml = dlg.TextBox1.Text
                        ElseIf CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(27396), CallType.Get) = "Control" Then
                            ' For a control selection, the contents come from a chain of
                            ' late-bound property gets on the selection's range.
                            selectedHtml = CStr(CallByName(CallByName(CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(12894), CallType.Get), StringLookup.GetString(27408), CallType.Get), StringLookup.GetString(27450), CallType.Get))
                        Else
                            selectedHtml = CStr(CallByName(CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(12894), CallType.Get), StringLookup.GetString(27472), CallType.Get))
                        End If
                    Catch
                        ' Any failure while capturing the selection leaves the link contents empty
                        ' instead of aborting.
                        selectedHtml = Nothing
                    End Try

                    ' InsertHTMLElement supplies the new anchor, which is then filled in through
                    ' the steps below.
                    newLink = InsertHTMLElement("a")
                    Try
                        ' A marker value is written to a looked-up attribute so the element can be
                        ' found again by GetElementById with the same string after its contents
                        ' change.
                        newLink.SetAttribute(StringLookup.GetString(27492), StringLookup.GetString(27500))
                        If dlg.cboTarget.SelectedItem IsNot Nothing AndAlso dlg.cboTarget.SelectedItem.ToString.Trim <> "" Then
                            newLink.SetAttribute("target", dlg.cboTarget.SelectedItem)
                        Else
                            CallByName(newLink.DomElement, StringLookup.GetString(25304), CallType.Method, "target")
                        End If
                        ' The captured selection HTML becomes the anchor's contents, so the
                        ' selection is wrapped in the link.
                        newLink.InnerHtml = selectedHtml
                        ' The element is fetched again by the marker rather than reusing the
                        ' earlier reference.
                        newLink = _browser.Document.GetElementById(StringLookup.GetString(27500))
                        Try
                            newLink.SetAttribute("href", url.ToString)
                        Catch ex As UriFormatException
                            RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", StringLookup.GetString(27522) & ex.Message))
                            ' On a format error the anchor is replaced by the captured HTML, which
                            ' restores the original contents.
                            newLink.OuterHtml = selectedHtml
                            EndUndoUnit()
                            Exit Sub
                        End Try
                        ' The marker attribute is removed once the href is set, so it does not
                        ' stay in the saved HTML.
                        newLink.DomElement.removeAttribute(StringLookup.GetString(27492))
                    Catch ex As Exception
                        RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", "Could not set URL correctly, it may have been cancelled." & vbCrLf & ex.Message))
                        EndUndoUnit()
                        Exit Sub
                    End Try
                Else
                    ' Take the current selection as the anchor link's contents
                    Try
                        If CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(27396), CallType.Get) = "None" Then
                            selectedHtml = dlg.TextBox1.Text
                        ElseIf CallByName(CallByName(_browser.Document.DomDocument, StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(27396), CallType.Get) = "Control" Then
                            ' In the anchor-tab branch, a control selection is cast to
                            ' IHTMLControlRange and its common parent element's outer HTML is used
                            ' as contents.
                            selectedHtml = CType(CallByName(CallByName(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2), StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(12894), CallType.Get), mshtml.IHTMLControlRange).commonParentElement().outerHTML
                        Else
                            ' A text selection is cast to IHTMLTxtRange and a late-bound property
                            ' read from it becomes the contents.
                            selectedHtml = CStr(CallByName(CType(CallByName(CallByName(CType(_browser.Document.DomDocument, mshtml.IHTMLDocument2), StringLookup.GetString(12872), CallType.Get), StringLookup.GetString(12894), CallType.Get), mshtml.IHTMLTxtRange), StringLookup.GetString(20066), CallType.Get))
                        End If
                    Catch
                        selectedHtml = Nothing
                    End Try

                    ' The anchor-link insertion repeats the marker, set, re-fetch and unmark
                    ' sequence, but with a "#name" href and no target.
                    Dim newLink As HtmlElement = InsertHTMLElement("a")
                    Try
                        newLink.SetAttribute(StringLookup.GetString(27492), StringLookup.GetString(27500))
                        newLink.InnerHtml = selectedHtml
                        newLink = _browser.Document.GetElementById(StringLookup.GetString(27500))
                        Try
                            ' The chosen anchor name is written as a same-document reference.
                            newLink.SetAttribute("href", "#" & dlg.cboAnchorList.Text)
                        Catch ex As UriFormatException
                            RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", StringLookup.GetString(27522) & ex.Message))
                            newLink.OuterHtml = selectedHtml
                            EndUndoUnit()
                            Exit Sub
                        End Try
                        newLink.DomElement.removeAttribute(StringLookup.GetString(27492))
                    Catch ex As Exception
                        RaiseEvent OperationError(Me, New OperationErrorEventArgs("Insert Link", "Could not set URL correctly, it may have been cancelled." & vbCrLf & ex.Message))
                        EndUndoUnit()
                        Exit Sub
                    End Try
                End If
                ' As in the edit branch, the control is refreshed and marked dirty only after the
                ' insertion succeeds.
                EndUndoUnit()
                RefreshCurrentElement()
                IsDirty = True
            End If

            ' Drop dialog
            dlg.Close()

        End If

    End Sub
End Class
End Namespace
