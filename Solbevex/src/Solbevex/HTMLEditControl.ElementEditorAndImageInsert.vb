' Lets the user edit a chosen page element's properties and insert images. Clicking an item in the
' DOM-path toolbar makes that item's element current. The element is wrapped in a tag-specific
' object and shown in the property grid, the item is bolded and a context menu opens. The class
' and style menus then act on that current element. Image insertion takes a path from a file
' dialog or from the caller and turns it into a URI. It copies local files into the base folder
' when they come from another folder, then inserts an img element. Failures are reported through
' error events, not exceptions.
Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised when the configured base path cannot be turned into a full path while inserting an
    ''' image.
    ''' </summary>
    Public Event ConfigurationError As ConfigurationErrorEventHandler
    Public Event BeforeInsertImage As BeforeInsertImageEventHandler

    ''' <summary>
    ''' Each toolDOM item's Tag holds its element. Under On Error Resume Next, a failing statement
    ''' is skipped and the highlighting and menu code below still runs.
    ''' </summary>
    Private Sub ShowElementEditor(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolDOM.ItemClicked
        On Error Resume Next
        ' A True result from CheckLicense ends the handler before any state changes. Every click
        ' handler in this file starts with this check.
        If CheckLicense(sender) Then Exit Sub
        _currentElement = e.ClickedItem.Tag

        ' With editing disabled, the element still becomes current and its item is highlighted,
        ' but the property grid keeps its old object.
        If _editingEnabled Then
            ' Lower-casing lets "IMG" and "img" reach the same case. Every branch sets BaseURL on
            ' the wrapper before HTMLElement.
            Select Case _currentElement.TagName.ToLower
                Case "img"
                    Dim HI As New HTML_Img
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "p"
                    Dim HI As New HTML_P
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "div"
                    Dim HI As New HTML_DIV
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "table"
                    Dim HI As New HTML_TABLE
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "tr"
                    Dim HI As New HTML_TR
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "td"
                    Dim HI As New HTML_TD
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                Case "a"
                    Dim HI As New HtmlAnchor
                    HI.BaseURL = _baseUrl
                    ' With URL conversion on, an attribute of the anchor is rewritten through
                    ' MakeRelativeUrl before the wrapper receives the element. The value is read
                    ' late-bound from the DOM element with CallByName.
                    If _convertUrls Then
                        _currentElement.SetAttribute(StringResources.StringLookup.GetString(13030), HI.MakeRelativeUrl(CStr(CallByName(_currentElement.DomElement, StringResources.StringLookup.GetString(30582), CallType.Get, StringResources.StringLookup.GetString(13030), 0))))
                    End If
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                ' All six heading levels share one wrapper type.
                Case "h1", "h2", "h3", "h4", "h5", "h6"
                    Dim HI As New HTML_Heading
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
                ' Any tag not listed above gets the base wrapper.
                Case Else
                    Dim HI As New HTML_BaseElement
                    HI.BaseURL = _baseUrl
                    HI.HTMLElement = _currentElement
                    PropertyGrid1.SelectedObject = HI
            End Select
        End If
        ' Every item is first reset to the strip's font, so after the next step only the clicked
        ' item shows bold.
        Dim i As ToolStripItem
        For Each i In toolDOM.Items
            i.Font = toolDOM.Font
        Next
        e.ClickedItem.Font = New System.Drawing.Font(Font, System.Drawing.FontStyle.Bold)
        ' The context menu opens at the clicked item's location and drops above and to the right.
        ContextDom.Show(sender, e.ClickedItem.Bounds.Location, ToolStripDropDownDirection.AboveRight)
    End Sub

    ''' <summary>
    ''' The clicked item's Tag must hold the class name. Assigning className replaces any classes
    ''' the element already had.
    ''' </summary>
    Private Sub ApplyMenuSetting(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If CheckLicense(sender) Then Exit Sub
        ' The picked class rule's class goes on the current element.
        ApplyEdit(Sub() _currentElement.DomElement.className = CStr(e.ClickedItem.Tag))
    End Sub

    ''' <summary>
    ''' The clicked item's Tag is passed as the value for the "APPLY_IMGRULES" property on the
    ''' selection. The current element is then refreshed and the control is marked changed.
    ''' </summary>
    Private Sub ApplyMenuStyle(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If CheckLicense(sender) Then Exit Sub
        setPropertyOnSelection("APPLY_IMGRULES", CStr(e.ClickedItem.Tag))
        RefreshCurrentElement()
        IsDirty = True
    End Sub


    ''' <summary>
    ''' Calls Insert_Image with no URL, so the user picks the file in a dialog.
    ''' </summary>
    Private Sub OnInsertImageClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertImageToolStripButton.Click
        If CheckLicense(sender) Then Exit Sub
        Insert_Image()
    End Sub

    ''' <summary>
    ''' Builds a comparable folder key by taking the Uri's local path, making it full, trimming
    ''' trailing separators and upper-casing it. For example, "C:\Pics\" and "c:/pics" both become
    ''' "C:\PICS". If any step throws, the input comes back unchanged.
    ''' </summary>
    Private Function NormalizeFolderPath(ByVal filename As String) As String

        Try
            Return System.IO.Path.GetFullPath(New System.Uri(filename).LocalPath).TrimEnd(System.IO.Path.DirectorySeparatorChar,
                                                                                      System.IO.Path.AltDirectorySeparatorChar).ToUpperInvariant()
        Catch
            Return filename

        End Try
    End Function

    ''' <summary>
    ''' Returns the inserted img element, or Nothing when the dialog or the host cancels or any step
    ''' fails.
    ''' </summary>
    Public Function Insert_Image(Optional ByVal ImageURL As String = Nothing) As System.Windows.Forms.HtmlElement
        Dim Dlg As New OpenFileDialog
        Dim ImageUri As Uri
        If ImageURL = Nothing Then
            With Dlg
                .CheckFileExists = True
                .AutoUpgradeEnabled = True
                .DefaultExt = ".jpg"
                .FileName = ""
                .Multiselect = False
                .Title = Resources.InsertImageButtonText
                .Filter = Resources.ImageFileFormats
                ' Marks a modal dialog as open only for the duration of ShowDialog.
                _isDialogOpen = True
                Dim Result As System.Windows.Forms.DialogResult = .ShowDialog(Me)
                _isDialogOpen = False
                If Result = System.Windows.Forms.DialogResult.OK Then
                    ImageURL = .FileName
                Else
                    Return Nothing
                End If
            End With
            ' Raised only for files picked in the dialog, never for a passed-in ImageURL. The host
            ' may change the file or cancel the insert.
            Dim before As New BeforeInsertImageEventArgs(ImageURL)
            RaiseEvent BeforeInsertImage(Me, before)
            ' A cancelled insert returns before the document or any file is touched.
            If before.Cancel Then Return Nothing
            ImageURL = before.ImageURL
            Try
                ' The path the host leaves in the event args must parse as an absolute Uri.
                ' Otherwise OperationError is raised and nothing is inserted.
                ImageUri = New Uri(ImageURL)
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkOpError", ex.Message))
                Return Nothing
            End Try

        Else
            Try
                ' Backslashes become slashes and relative input is allowed. For example,
                ' "images\a.png" becomes the relative URI "images/a.png", which is later inserted
                ' as given.
                If ImageURL.Contains("\") = True Then
                    ImageUri = New Uri(ImageURL.Replace("\"c, "/"c), UriKind.RelativeOrAbsolute)
                Else
                    ImageUri = New Uri(ImageURL, UriKind.RelativeOrAbsolute)
                End If
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkOpError", ex.Message))
                Return Nothing
            End Try
        End If
        Try
            ' Remote and relative URIs are inserted as given, with no copy.
            If Not ImageUri.IsAbsoluteUri OrElse (Not ImageUri.IsUnc AndAlso Not ImageUri.IsFile) Then
                ' Then this is a remote Server
            Else
                ' Local files are copied only when a base path is set. With no base path, the img
                ' links straight to the original file.
                If Not _basePath = "" Then
                    Dim DestFolder As String
                    DestFolder = _basePath

                    ' A relative base path is resolved against the process's current directory.
                    If Not System.IO.Path.IsPathRooted(DestFolder) Then
                        Try
                            DestFolder = System.IO.Path.GetFullPath(DestFolder)
                        Catch ex As Exception
                            RaiseEvent ConfigurationError(Me, New ConfigurationErrorEventArgs("TempImageConfigError", ex.Message))
                            Return Nothing
                        End Try
                    End If

                    ' Now if the destination folder is not the same as the source folder, copy the image there
                    If Not NormalizeFolderPath(DestFolder) = NormalizeFolderPath(New System.IO.FileInfo(ImageUri.LocalPath).DirectoryName) Then
                        ' On a name clash, OperationError is raised only as a notice and the
                        ' insert goes on. The copy gets "_LinkedSame" plus the current time before
                        ' the extension, so "a.jpg" becomes "a_LinkedSame" followed by the time
                        ' text and ".jpg".
                        If System.IO.File.Exists(System.IO.Path.Combine(DestFolder, System.IO.Path.GetFileName(ImageUri.LocalPath))) Then
                            RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkSaveError", "FileExists"))
                            Try
                                Dim RenamedFile As String = System.IO.Path.Combine(DestFolder,
                                                                                   System.IO.Path.GetFileNameWithoutExtension(ImageUri.LocalPath) &
                                                                                   "_LinkedSame" &
                                                                                   System.DateTime.Now.ToString("yyyy-MM-dd_hmmss") &
                                                                                   System.IO.Path.GetExtension(ImageUri.LocalPath))

                                System.IO.File.Copy(ImageUri.LocalPath, RenamedFile)

                                ' The URI now points at the renamed copy, not the source file.
                                ImageUri = New Uri(RenamedFile.Replace("\"c, "/"c))

                                ' Jumps past the plain-copy branch straight to insertion.
                                GoTo CopySuccess
                            Catch ex As Exception
                                RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkSaveError", ex.Message))
                                Return Nothing
                            End Try
                        Else
                            Try
                                ' With no clash, the file is copied under its own name and the URI
                                ' is repointed at the copy. Any copy failure aborts the insert.
                                System.IO.File.Copy(ImageUri.LocalPath, System.IO.Path.Combine(DestFolder, System.IO.Path.GetFileName(ImageUri.LocalPath)))
                                ImageUri = New Uri(System.IO.Path.Combine(DestFolder, System.IO.Path.GetFileName(ImageUri.LocalPath)).Replace("\"c, "/"c))

                            Catch ex As Exception
                                RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkSaveError", ex.Message))
                                Return Nothing
                            End Try
                        End If

                    End If
                End If
            End If
CopySuccess:
            BeginUndoUnit()

            Dim img As System.Windows.Forms.HtmlElement
            img = InsertHTMLElement("img")
            img.SetAttribute("SRC", ImageUri.ToString)
            EndUndoUnit()
            RefreshCurrentElement()
            IsDirty = True

            Return img

        Catch ex As Exception
            ' Any other exception during the copy or insert is reported as ImageLinkOpError, and
            ' Nothing is returned.
            RaiseEvent OperationError(Me, New OperationErrorEventArgs("ImageLinkOpError", ex.Message))
            Return Nothing
        End Try

    End Function

End Class
End Namespace
