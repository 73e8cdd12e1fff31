Namespace Solbevex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImgProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.cboHeightUnits = New System.Windows.Forms.ComboBox
        Me.cboWidthUnits = New System.Windows.Forms.ComboBox
        Me.lblHeight = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.chkConstrainProportions = New System.Windows.Forms.CheckBox
        Me.cmdReset = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cboAlign = New System.Windows.Forms.ComboBox
        Me.lblAlign = New System.Windows.Forms.Label
        Me.txtBorder = New System.Windows.Forms.TextBox
        Me.lblBorder = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtAltText = New System.Windows.Forms.TextBox
        Me.lblAltText = New System.Windows.Forms.Label
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.lblSource = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(404, 128)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(404, 160)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtHeight)
        Me.GroupBox1.Controls.Add(Me.txtWidth)
        Me.GroupBox1.Controls.Add(Me.cboHeightUnits)
        Me.GroupBox1.Controls.Add(Me.cboWidthUnits)
        Me.GroupBox1.Controls.Add(Me.lblHeight)
        Me.GroupBox1.Controls.Add(Me.lblWidth)
        Me.GroupBox1.Controls.Add(Me.chkConstrainProportions)
        Me.GroupBox1.Controls.Add(Me.cmdReset)
        Me.GroupBox1.Location = New System.Drawing.Point(4, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 88)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(212, 17)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(80, 20)
        Me.txtHeight.TabIndex = 1
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(54, 17)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(80, 20)
        Me.txtWidth.TabIndex = 0
        '
        'cboHeightUnits
        '
        Me.cboHeightUnits.Items.AddRange(New Object() {"px", "%"})
        Me.cboHeightUnits.Location = New System.Drawing.Point(294, 17)
        Me.cboHeightUnits.Name = "cboHeightUnits"
        Me.cboHeightUnits.Size = New System.Drawing.Size(40, 21)
        '
        'cboWidthUnits
        '
        Me.cboWidthUnits.Items.AddRange(New Object() {"px", "%"})
        Me.cboWidthUnits.Location = New System.Drawing.Point(136, 17)
        Me.cboWidthUnits.Name = "cboWidthUnits"
        Me.cboWidthUnits.Size = New System.Drawing.Size(40, 21)
        '
        'lblHeight
        '
        Me.lblHeight.Location = New System.Drawing.Point(164, 20)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(48, 24)
        Me.lblHeight.TabIndex = 5
        Me.lblHeight.Text = "Height"
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(10, 20)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(48, 16)
        Me.lblWidth.TabIndex = 4
        Me.lblWidth.Text = "Width"
        '
        'chkConstrainProportions
        '
        Me.chkConstrainProportions.Checked = True
        Me.chkConstrainProportions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConstrainProportions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkConstrainProportions.Location = New System.Drawing.Point(56, 54)
        Me.chkConstrainProportions.Name = "chkConstrainProportions"
        Me.chkConstrainProportions.Size = New System.Drawing.Size(136, 16)
        Me.chkConstrainProportions.TabIndex = 3
        Me.chkConstrainProportions.Text = "Constrain Proportions"
        '
        'cmdReset
        '
        Me.cmdReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdReset.Location = New System.Drawing.Point(212, 50)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(84, 24)
        Me.cmdReset.TabIndex = 2
        Me.cmdReset.Text = "Reset"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboAlign)
        Me.GroupBox2.Controls.Add(Me.lblAlign)
        Me.GroupBox2.Controls.Add(Me.txtBorder)
        Me.GroupBox2.Controls.Add(Me.lblBorder)
        Me.GroupBox2.Location = New System.Drawing.Point(325, -2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(158, 88)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'cboAlign
        '
        Me.cboAlign.Items.AddRange(New Object() {"absbottom", "absmiddle", "baseline", "bottom", "left", "middle", "right", "texttop", "top"})
        Me.cboAlign.Location = New System.Drawing.Point(62, 53)
        Me.cboAlign.Name = "cboAlign"
        Me.cboAlign.Size = New System.Drawing.Size(80, 21)
        Me.cboAlign.TabIndex = 9
        '
        'lblAlign
        '
        Me.lblAlign.Location = New System.Drawing.Point(14, 56)
        Me.lblAlign.Name = "lblAlign"
        Me.lblAlign.Size = New System.Drawing.Size(48, 24)
        Me.lblAlign.TabIndex = 8
        Me.lblAlign.Text = "Align"
        '
        'txtBorder
        '
        Me.txtBorder.Location = New System.Drawing.Point(61, 17)
        Me.txtBorder.Name = "txtBorder"
        Me.txtBorder.Size = New System.Drawing.Size(80, 20)
        Me.txtBorder.TabIndex = 6
        '
        'lblBorder
        '
        Me.lblBorder.Location = New System.Drawing.Point(13, 20)
        Me.lblBorder.Name = "lblBorder"
        Me.lblBorder.Size = New System.Drawing.Size(48, 24)
        Me.lblBorder.TabIndex = 7
        Me.lblBorder.Text = "Border"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtAltText)
        Me.GroupBox3.Controls.Add(Me.lblAltText)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 112)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(388, 80)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'txtAltText
        '
        Me.txtAltText.Location = New System.Drawing.Point(44, 13)
        Me.txtAltText.Multiline = True
        Me.txtAltText.Name = "txtAltText"
        Me.txtAltText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAltText.Size = New System.Drawing.Size(333, 59)
        Me.txtAltText.TabIndex = 0
        '
        'lblAltText
        '
        Me.lblAltText.Location = New System.Drawing.Point(8, 16)
        Me.lblAltText.Name = "lblAltText"
        Me.lblAltText.Size = New System.Drawing.Size(40, 56)
        Me.lblAltText.TabIndex = 1
        Me.lblAltText.Text = "Alt. Text"
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(48, 93)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(432, 20)
        Me.txtSource.TabIndex = 6
        '
        'lblSource
        '
        Me.lblSource.Location = New System.Drawing.Point(9, 96)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(48, 16)
        Me.lblSource.TabIndex = 7
        Me.lblSource.Text = "Source"
        '
        'frmImgProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 198)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtSource)
        Me.Controls.Add(Me.lblSource)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmImgProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBorder As System.Windows.Forms.Label
    Friend WithEvents lblAlign As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents cboHeightUnits As System.Windows.Forms.ComboBox
    Friend WithEvents cboWidthUnits As System.Windows.Forms.ComboBox
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents chkConstrainProportions As System.Windows.Forms.CheckBox
    Friend WithEvents txtBorder As System.Windows.Forms.TextBox
    Friend WithEvents cboAlign As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents txtAltText As System.Windows.Forms.TextBox
    Friend WithEvents lblAltText As System.Windows.Forms.Label

End Class
End Namespace
