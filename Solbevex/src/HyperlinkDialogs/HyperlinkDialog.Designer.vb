Namespace HyperlinkDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HyperlinkDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkRelativeURL = New System.Windows.Forms.CheckBox()
        Me.lblBaseURL = New System.Windows.Forms.Label()
        Me.lblSample = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.cboTarget = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.lblDestination = New System.Windows.Forms.Label()
        Me.lblProtocol = New System.Windows.Forms.Label()
        Me.cboProtocol = New System.Windows.Forms.ComboBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.tabCHyperlinks = New System.Windows.Forms.TabControl()
        Me.tabHyperlink = New System.Windows.Forms.TabPage()
        Me.tabAnchor = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblSelectAnchor = New System.Windows.Forms.Label()
        Me.cboAnchorList = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.tabCHyperlinks.SuspendLayout()
        Me.tabHyperlink.SuspendLayout()
        Me.tabAnchor.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkRelativeURL)
        Me.GroupBox1.Controls.Add(Me.lblBaseURL)
        Me.GroupBox1.Controls.Add(Me.lblSample)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblTarget)
        Me.GroupBox1.Controls.Add(Me.cboTarget)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.lblDestination)
        Me.GroupBox1.Controls.Add(Me.lblProtocol)
        Me.GroupBox1.Controls.Add(Me.cboProtocol)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(436, 164)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'chkRelativeURL
        '
        Me.chkRelativeURL.AutoSize = True
        Me.chkRelativeURL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRelativeURL.Location = New System.Drawing.Point(231, 91)
        Me.chkRelativeURL.Name = "chkRelativeURL"
        Me.chkRelativeURL.Size = New System.Drawing.Size(101, 18)
        Me.chkRelativeURL.TabIndex = 11
        Me.chkRelativeURL.Text = "Relative URL"
        Me.chkRelativeURL.UseVisualStyleBackColor = True
        Me.chkRelativeURL.Visible = False
        '
        'lblBaseURL
        '
        Me.lblBaseURL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBaseURL.Location = New System.Drawing.Point(228, 22)
        Me.lblBaseURL.Name = "lblBaseURL"
        Me.lblBaseURL.Size = New System.Drawing.Size(195, 13)
        Me.lblBaseURL.TabIndex = 10
        Me.lblBaseURL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSample
        '
        Me.lblSample.Location = New System.Drawing.Point(98, 128)
        Me.lblSample.Name = "lblSample"
        Me.lblSample.Size = New System.Drawing.Size(332, 33)
        Me.lblSample.TabIndex = 9
        Me.lblSample.Text = "_top"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Sample"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(13, 93)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(38, 13)
        Me.lblTarget.TabIndex = 7
        Me.lblTarget.Text = "Target"
        '
        'cboTarget
        '
        Me.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget.FormattingEnabled = True
        Me.cboTarget.Items.AddRange(New Object() {"_blank", "_parent", "_search", "_self", "_top"})
        Me.cboTarget.Location = New System.Drawing.Point(101, 90)
        Me.cboTarget.Name = "cboTarget"
        Me.cboTarget.Size = New System.Drawing.Size(121, 21)
        Me.cboTarget.TabIndex = 6
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(101, 55)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(322, 20)
        Me.TextBox1.TabIndex = 5
        '
        'lblDestination
        '
        Me.lblDestination.AutoSize = True
        Me.lblDestination.Location = New System.Drawing.Point(13, 58)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.Size = New System.Drawing.Size(60, 13)
        Me.lblDestination.TabIndex = 4
        Me.lblDestination.Text = "Destination"
        '
        'lblProtocol
        '
        Me.lblProtocol.AutoSize = True
        Me.lblProtocol.Location = New System.Drawing.Point(13, 22)
        Me.lblProtocol.Name = "lblProtocol"
        Me.lblProtocol.Size = New System.Drawing.Size(46, 13)
        Me.lblProtocol.TabIndex = 3
        Me.lblProtocol.Text = "Protocol"
        '
        'cboProtocol
        '
        Me.cboProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProtocol.FormattingEnabled = True
        Me.cboProtocol.Items.AddRange(New Object() {"http://", "https://", "ftp://", "ftps://", "mailto:", "tel:", "file://", "telnet://", "Other"})
        Me.cboProtocol.Location = New System.Drawing.Point(101, 19)
        Me.cboProtocol.Name = "cboProtocol"
        Me.cboProtocol.Size = New System.Drawing.Size(121, 21)
        Me.cboProtocol.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(386, 219)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(308, 219)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'tabCHyperlinks
        '
        Me.tabCHyperlinks.Controls.Add(Me.tabHyperlink)
        Me.tabCHyperlinks.Controls.Add(Me.tabAnchor)
        Me.tabCHyperlinks.Location = New System.Drawing.Point(9, 12)
        Me.tabCHyperlinks.Name = "tabCHyperlinks"
        Me.tabCHyperlinks.SelectedIndex = 0
        Me.tabCHyperlinks.Size = New System.Drawing.Size(458, 201)
        Me.tabCHyperlinks.TabIndex = 5
        '
        'tabHyperlink
        '
        Me.tabHyperlink.Controls.Add(Me.GroupBox1)
        Me.tabHyperlink.Location = New System.Drawing.Point(4, 22)
        Me.tabHyperlink.Name = "tabHyperlink"
        Me.tabHyperlink.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHyperlink.Size = New System.Drawing.Size(450, 175)
        Me.tabHyperlink.TabIndex = 0
        Me.tabHyperlink.Text = "Hyperlink"
        Me.tabHyperlink.UseVisualStyleBackColor = True
        '
        'tabAnchor
        '
        Me.tabAnchor.Controls.Add(Me.GroupBox2)
        Me.tabAnchor.Location = New System.Drawing.Point(4, 22)
        Me.tabAnchor.Name = "tabAnchor"
        Me.tabAnchor.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAnchor.Size = New System.Drawing.Size(450, 175)
        Me.tabAnchor.TabIndex = 1
        Me.tabAnchor.Text = "Anchor"
        Me.tabAnchor.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblSelectAnchor)
        Me.GroupBox2.Controls.Add(Me.cboAnchorList)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(436, 164)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        '
        'lblSelectAnchor
        '
        Me.lblSelectAnchor.AutoSize = True
        Me.lblSelectAnchor.Location = New System.Drawing.Point(9, 75)
        Me.lblSelectAnchor.Name = "lblSelectAnchor"
        Me.lblSelectAnchor.Size = New System.Drawing.Size(74, 13)
        Me.lblSelectAnchor.TabIndex = 6
        Me.lblSelectAnchor.Text = "Select Anchor"
        '
        'cboAnchorList
        '
        Me.cboAnchorList.FormattingEnabled = True
        Me.cboAnchorList.Location = New System.Drawing.Point(97, 72)
        Me.cboAnchorList.Name = "cboAnchorList"
        Me.cboAnchorList.Size = New System.Drawing.Size(331, 21)
        Me.cboAnchorList.TabIndex = 5
        '
        'HyperlinkDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(475, 252)
        Me.ControlBox = False
        Me.Controls.Add(Me.tabCHyperlinks)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "HyperlinkDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Insert hyperlink"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabCHyperlinks.ResumeLayout(False)
        Me.tabHyperlink.ResumeLayout(False)
        Me.tabAnchor.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProtocol As System.Windows.Forms.Label
    Friend WithEvents cboProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents cboTarget As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDestination As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblSample As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBaseURL As System.Windows.Forms.Label
    Friend WithEvents chkRelativeURL As System.Windows.Forms.CheckBox
    Friend WithEvents tabCHyperlinks As System.Windows.Forms.TabControl
    Friend WithEvents tabHyperlink As System.Windows.Forms.TabPage
    Friend WithEvents tabAnchor As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectAnchor As System.Windows.Forms.Label
    Friend WithEvents cboAnchorList As System.Windows.Forms.ComboBox
End Class
End Namespace
