Namespace SpellCheckUi
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class SpellCheckDialog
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
        Me.cmdIgnore = New System.Windows.Forms.Button()
        Me.cmdIgnoreAll = New System.Windows.Forms.Button()
        Me.cmdAddToDictionary = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.cmdChangeAll = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtSpellingError = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstSpellingSuggestions = New System.Windows.Forms.ListBox()
        Me.cmdUndoEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        'cmdIgnore
        Me.cmdIgnore.Location = New System.Drawing.Point(313, 25)
        Me.cmdIgnore.Name = "cmdIgnore"
        Me.cmdIgnore.Size = New System.Drawing.Size(110, 28)
        Me.cmdIgnore.TabIndex = 0
        Me.cmdIgnore.Text = "&Ignore"
        Me.cmdIgnore.UseVisualStyleBackColor = True
        'cmdIgnoreAll
        Me.cmdIgnoreAll.Location = New System.Drawing.Point(313, 59)
        Me.cmdIgnoreAll.Name = "cmdIgnoreAll"
        Me.cmdIgnoreAll.Size = New System.Drawing.Size(110, 28)
        Me.cmdIgnoreAll.TabIndex = 1
        Me.cmdIgnoreAll.Text = "I&gnore All"
        Me.cmdIgnoreAll.UseVisualStyleBackColor = True
        'cmdAddToDictionary
        Me.cmdAddToDictionary.Location = New System.Drawing.Point(313, 93)
        Me.cmdAddToDictionary.Name = "cmdAddToDictionary"
        Me.cmdAddToDictionary.Size = New System.Drawing.Size(110, 28)
        Me.cmdAddToDictionary.TabIndex = 2
        Me.cmdAddToDictionary.Text = "A&dd To Dictionary"
        Me.cmdAddToDictionary.UseVisualStyleBackColor = True
        'cmdChange
        Me.cmdChange.Location = New System.Drawing.Point(313, 127)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(110, 28)
        Me.cmdChange.TabIndex = 3
        Me.cmdChange.Text = "&Change"
        Me.cmdChange.UseVisualStyleBackColor = True
        'cmdChangeAll
        Me.cmdChangeAll.Location = New System.Drawing.Point(313, 161)
        Me.cmdChangeAll.Name = "cmdChangeAll"
        Me.cmdChangeAll.Size = New System.Drawing.Size(110, 28)
        Me.cmdChangeAll.TabIndex = 4
        Me.cmdChangeAll.Text = "Change A&ll"
        Me.cmdChangeAll.UseVisualStyleBackColor = True
        'cmdCancel
        Me.cmdCancel.Location = New System.Drawing.Point(313, 199)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 28)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        'txtSpellingError
        Me.txtSpellingError.Location = New System.Drawing.Point(12, 25)
        Me.txtSpellingError.Multiline = True
        Me.txtSpellingError.Name = "txtSpellingError"
        Me.txtSpellingError.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSpellingError.Size = New System.Drawing.Size(284, 62)
        Me.txtSpellingError.TabIndex = 6
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Spelling Error:"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Suggestions"
        'lstSpellingSuggestions
        Me.lstSpellingSuggestions.FormattingEnabled = True
        Me.lstSpellingSuggestions.Location = New System.Drawing.Point(12, 119)
        Me.lstSpellingSuggestions.Name = "lstSpellingSuggestions"
        Me.lstSpellingSuggestions.Size = New System.Drawing.Size(283, 108)
        Me.lstSpellingSuggestions.TabIndex = 9
        'cmdUndoEdit
        Me.cmdUndoEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdUndoEdit.Location = New System.Drawing.Point(313, 25)
        Me.cmdUndoEdit.Name = "cmdUndoEdit"
        Me.cmdUndoEdit.Size = New System.Drawing.Size(110, 28)
        Me.cmdUndoEdit.TabIndex = 21
        Me.cmdUndoEdit.Text = "Undo Edit"
        Me.cmdUndoEdit.UseVisualStyleBackColor = True
        Me.cmdUndoEdit.Visible = False
        'SpellCheckDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(435, 238)
        Me.Controls.Add(Me.cmdUndoEdit)
        Me.Controls.Add(Me.lstSpellingSuggestions)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSpellingError)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdChangeAll)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.cmdAddToDictionary)
        Me.Controls.Add(Me.cmdIgnoreAll)
        Me.Controls.Add(Me.cmdIgnore)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpellCheckDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Spelling"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdIgnore As Button
    Friend WithEvents cmdIgnoreAll As Button
    Friend WithEvents cmdAddToDictionary As Button
    Friend WithEvents cmdChange As Button
    Friend WithEvents cmdChangeAll As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents txtSpellingError As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lstSpellingSuggestions As ListBox
    Friend WithEvents cmdUndoEdit As Button
End Class
End Namespace
