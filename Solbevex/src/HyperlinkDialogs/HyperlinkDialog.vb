' Builds a hyperlink target in a modal dialog. On the hyperlink tab it joins the chosen protocol,
' an optional base URL and the typed destination into a Uri, then shows the result or the parse
' error in a sample label and enables OK only when parsing succeeds. On the other tab, OK needs
' only non-empty anchor text. The change handlers all call SampleText, so the preview and OK state
' are recomputed after each edit. Error events from loading the configuration are passed on
' through ErrorHandler.
Imports System.Net.Mail
Namespace HyperlinkDialogs
Friend Class HyperlinkDialog
    Dim m_Ok As Boolean
    ''' <summary>
    ''' Holds the target chosen before a protocol at index 4 or above forced the target combo to its
    ''' last item, so it can be restored later.
    ''' </summary>
    Dim sPreviousTarget As String
    Dim m_baseURL As String
    Public Delegate Sub ErrorReportHandler(ByVal ErrSource As String, ByVal ErrDesc As String)
    Public Event ErrorHandler As ErrorReportHandler
    Public Sub New(ByVal ErrSource As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' The handler is attached before ApplyConfigToForm so that errors raised while the
        ' configuration is applied reach ErrorHandler.
        If ErrSource <> "" Then
            Dim objError As New ToolbarConfig.MenuConfigLoader
            AddHandler objError.ErrorOccurred, AddressOf ErrorLog_handler
            objError.ApplyConfigToForm(ErrSource, Me)
        End If
    End Sub

    Public Property BaseURL() As String
        Get
            Return m_baseURL
        End Get
        Set(ByVal value As String)
            m_baseURL = value
            Try
                ' A trailing slash lets a relative path join directly, so "example.com/docs"
                ' becomes "example.com/docs/". A Nothing value throws here and is caught, so the
                ' label keeps its old text.
                If Not m_baseURL.EndsWith("/") Then
                    m_baseURL &= "/"
                End If
                lblBaseURL.Text = m_baseURL
            Catch ex As Exception
            End Try
            ' The preview is rebuilt because relative links include the base URL.
            SampleText()
        End Set
    End Property
    Public ReadOnly Property OK() As Boolean
        Get
            Return m_Ok
        End Get
    End Property
    Private Sub SampleText()
        If tabCHyperlinks.SelectedTab Is tabHyperlink Then
            ' Empty text disables OK but leaves the sample label unchanged.
            If TextBox1.Text = Nothing Then
                cmdOK.Enabled = False
            Else
                Try
                    Dim genuri As Uri
                    If cboProtocol.SelectedItem = "mailto:" Then
                        ' The MailAddress constructor throws on a malformed address and sends it
                        ' to the Catch below. The object itself is not used.
                        Dim sNEE = New MailAddress(TextBox1.Text)
                        genuri = New Uri(cboProtocol.SelectedItem + TextBox1.Text)
                    ElseIf cboProtocol.SelectedItem = "tel:" Or
                    cboProtocol.SelectedItem = "file://" Or
                    cboProtocol.SelectedItem = "telnet://" Or
                    cboProtocol.SelectedItem = "Other" Then
                        genuri = New Uri(cboProtocol.SelectedItem + TextBox1.Text)
                    Else
                        ' Relative mode joins protocol, base URL and text in that order, and only
                        ' while the checkbox is visible.
                        If chkRelativeURL.Visible = True AndAlso chkRelativeURL.Checked Then
                            genuri = New Uri(cboProtocol.SelectedItem & BaseURL & TextBox1.Text)
                        Else
                            genuri = New Uri(cboProtocol.SelectedItem & TextBox1.Text)
                        End If
                    End If
                    lblSample.Text = genuri.ToString
                    cmdOK.Enabled = True
                    lblSample.ForeColor = SystemColors.GrayText
                Catch exFailure As Exception
                    lblSample.Text = "Error in the Path to the page, or the Destination, in the text-box: " & exFailure.Message
                    cmdOK.Enabled = False
                    lblSample.ForeColor = Color.Red
                End Try
            End If
        Else
            ' On the anchor tab, any non-empty anchor text is enough.
            cmdOK.Enabled = (cboAnchorList.Text <> Nothing)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        m_Ok = True
        ' A dialog result ends the modal dialog and keeps the form, so the caller can still read
        ' OK and the fields.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_Ok = False
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub cboProtocol_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProtocol.SelectedIndexChanged
        Try
            ' Protocols listed before index 4 keep a free choice of target, and any remembered
            ' choice is restored.
            If cboProtocol.SelectedIndex < 4 Then
                cboTarget.Enabled = True
                If sPreviousTarget <> "" Then
                    cboTarget.SelectedItem = sPreviousTarget
                End If
            Else
                ' Saves the current choice before the last item is forced.
                sPreviousTarget = cboTarget.SelectedItem
                cboTarget.SelectedIndex = cboTarget.Items.Count - 1
                cboTarget.Enabled = False
            End If
        Catch ex As Exception
        End Try
        SampleText()
    End Sub
    Private Sub cboTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTarget.SelectedIndexChanged
        Try
            ' Only a focused, user-driven change records the preferred target, so the programmatic
            ' selections above do not overwrite it.
            If CType(sender, ComboBox).Focused Then
                sPreviousTarget = cboTarget.SelectedItem
            End If
        Catch ex As Exception
        End Try
        SampleText()
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        SampleText()
    End Sub

    Private Sub HyperlinkDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        SampleText()
    End Sub

    Private Sub tabCHyperlinks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabCHyperlinks.SelectedIndexChanged
        SampleText()
    End Sub

    Private Sub cboAnchorList_TextChanged(sender As Object, e As EventArgs) Handles cboAnchorList.TextChanged
        ' Unfocused text changes, such as ones set from code, skip the preview.
        If cboAnchorList.Focused Then
            SampleText()
        End If
    End Sub

    Private Sub chkRelativeURL_CheckStateChanged(sender As Object, e As EventArgs) Handles chkRelativeURL.CheckStateChanged
        SampleText()
        If chkRelativeURL.Checked Then
            Try
                Dim baseUri As Uri = New Uri(m_baseURL)
                cboProtocol.Text = baseUri.Scheme & "://"
            Catch
                cboProtocol.Text = "https://"
            End Try

            cboProtocol.Enabled = False
        Else
            cboProtocol.Enabled = True
        End If
    End Sub
    Private Sub ErrorLog_handler(ByVal ErrSource As String, ByVal ErrDesc As String)
        ' Re-raises errors from the configuration loader to this dialog's subscribers.
        RaiseEvent ErrorHandler(ErrSource, ErrDesc)
    End Sub
End Class
End Namespace
