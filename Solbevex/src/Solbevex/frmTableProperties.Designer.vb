Namespace Solbevex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTableProperties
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTableProperties))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.nupTableCols = New System.Windows.Forms.NumericUpDown
        Me.nupTableRows = New System.Windows.Forms.NumericUpDown
        Me.txtTableCSSRules = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cboTableWidthUnits = New System.Windows.Forms.ComboBox
        Me.txtTableWidth = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtTableCellPadding = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTableCellSpacing = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtTableBackgroundColor = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtTableBorderColor = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtTableBorderWidth = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTableID = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.cmdBackColor = New System.Windows.Forms.Button
        Me.cmdBorderColor = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.nupTableCols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupTableRows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(186, 346)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 31)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(74, 346)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(106, 31)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdBackColor)
        Me.GroupBox1.Controls.Add(Me.cmdBorderColor)
        Me.GroupBox1.Controls.Add(Me.nupTableCols)
        Me.GroupBox1.Controls.Add(Me.nupTableRows)
        Me.GroupBox1.Controls.Add(Me.txtTableCSSRules)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cboTableWidthUnits)
        Me.GroupBox1.Controls.Add(Me.txtTableWidth)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtTableCellPadding)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtTableCellSpacing)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtTableBackgroundColor)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtTableBorderColor)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtTableBorderWidth)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtTableID)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(357, 335)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'nupTableCols
        '
        Me.nupTableCols.Location = New System.Drawing.Point(110, 65)
        Me.nupTableCols.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupTableCols.Name = "nupTableCols"
        Me.nupTableCols.Size = New System.Drawing.Size(85, 20)
        Me.nupTableCols.TabIndex = 22
        Me.nupTableCols.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nupTableRows
        '
        Me.nupTableRows.Location = New System.Drawing.Point(110, 39)
        Me.nupTableRows.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupTableRows.Name = "nupTableRows"
        Me.nupTableRows.Size = New System.Drawing.Size(85, 20)
        Me.nupTableRows.TabIndex = 21
        Me.nupTableRows.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtTableCSSRules
        '
        Me.txtTableCSSRules.Location = New System.Drawing.Point(110, 257)
        Me.txtTableCSSRules.Multiline = True
        Me.txtTableCSSRules.Name = "txtTableCSSRules"
        Me.txtTableCSSRules.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTableCSSRules.Size = New System.Drawing.Size(241, 72)
        Me.txtTableCSSRules.TabIndex = 20
        Me.txtTableCSSRules.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 260)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Style Rules"
        '
        'cboTableWidthUnits
        '
        Me.cboTableWidthUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableWidthUnits.FormattingEnabled = True
        Me.cboTableWidthUnits.Items.AddRange(New Object() {"px", "%"})
        Me.cboTableWidthUnits.Location = New System.Drawing.Point(201, 90)
        Me.cboTableWidthUnits.Name = "cboTableWidthUnits"
        Me.cboTableWidthUnits.Size = New System.Drawing.Size(50, 21)
        Me.cboTableWidthUnits.TabIndex = 18
        '
        'txtTableWidth
        '
        Me.txtTableWidth.Location = New System.Drawing.Point(110, 91)
        Me.txtTableWidth.Name = "txtTableWidth"
        Me.txtTableWidth.Size = New System.Drawing.Size(85, 20)
        Me.txtTableWidth.TabIndex = 17
        Me.txtTableWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 94)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Width"
        '
        'txtTableCellPadding
        '
        Me.txtTableCellPadding.Location = New System.Drawing.Point(110, 205)
        Me.txtTableCellPadding.Name = "txtTableCellPadding"
        Me.txtTableCellPadding.Size = New System.Drawing.Size(85, 20)
        Me.txtTableCellPadding.TabIndex = 15
        Me.txtTableCellPadding.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Cell Padding"
        '
        'txtTableCellSpacing
        '
        Me.txtTableCellSpacing.Location = New System.Drawing.Point(110, 231)
        Me.txtTableCellSpacing.Name = "txtTableCellSpacing"
        Me.txtTableCellSpacing.Size = New System.Drawing.Size(85, 20)
        Me.txtTableCellSpacing.TabIndex = 13
        Me.txtTableCellSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 234)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Cell Spacing"
        '
        'txtTableBackgroundColor
        '
        Me.txtTableBackgroundColor.Location = New System.Drawing.Point(110, 179)
        Me.txtTableBackgroundColor.Name = "txtTableBackgroundColor"
        Me.txtTableBackgroundColor.Size = New System.Drawing.Size(85, 20)
        Me.txtTableBackgroundColor.TabIndex = 11
        Me.txtTableBackgroundColor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 182)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Background Color"
        '
        'txtTableBorderColor
        '
        Me.txtTableBorderColor.Location = New System.Drawing.Point(110, 153)
        Me.txtTableBorderColor.Name = "txtTableBorderColor"
        Me.txtTableBorderColor.Size = New System.Drawing.Size(85, 20)
        Me.txtTableBorderColor.TabIndex = 9
        Me.txtTableBorderColor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Border Color"
        '
        'txtTableBorderWidth
        '
        Me.txtTableBorderWidth.Location = New System.Drawing.Point(110, 127)
        Me.txtTableBorderWidth.Name = "txtTableBorderWidth"
        Me.txtTableBorderWidth.Size = New System.Drawing.Size(85, 20)
        Me.txtTableBorderWidth.TabIndex = 7
        Me.txtTableBorderWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Border Width"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Rows"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Columns"
        '
        'txtTableID
        '
        Me.txtTableID.Location = New System.Drawing.Point(110, 13)
        Me.txtTableID.Name = "txtTableID"
        Me.txtTableID.Size = New System.Drawing.Size(240, 20)
        Me.txtTableID.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ID"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.AnyColor = True
        Me.ColorDialog1.SolidColorOnly = True
        '
        'cmdBackColor
        '
        Me.cmdBackColor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdBackColor.Image = CType(resources.GetObject("cmdBackColor.Image"), System.Drawing.Image)
        Me.cmdBackColor.Location = New System.Drawing.Point(201, 178)
        Me.cmdBackColor.Name = "cmdBackColor"
        Me.cmdBackColor.Size = New System.Drawing.Size(31, 23)
        Me.cmdBackColor.TabIndex = 24
        Me.cmdBackColor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdBorderColor
        '
        Me.cmdBorderColor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdBorderColor.Image = CType(resources.GetObject("cmdBorderColor.Image"), System.Drawing.Image)
        Me.cmdBorderColor.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdBorderColor.Location = New System.Drawing.Point(201, 152)
        Me.cmdBorderColor.Name = "cmdBorderColor"
        Me.cmdBorderColor.Size = New System.Drawing.Size(31, 23)
        Me.cmdBorderColor.TabIndex = 23
        '
        'frmTableProperties
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(367, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmTableProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Table Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nupTableCols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupTableRows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTableID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTableBackgroundColor As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTableBorderColor As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTableBorderWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTableWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTableCellPadding As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTableCellSpacing As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboTableWidthUnits As System.Windows.Forms.ComboBox
    Friend WithEvents txtTableCSSRules As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents nupTableCols As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupTableRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdBackColor As System.Windows.Forms.Button
    Friend WithEvents cmdBorderColor As System.Windows.Forms.Button
End Class
End Namespace
