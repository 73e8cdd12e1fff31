Namespace Viewer
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Friend Class EntityPickerForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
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
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.WebBrowser21 = New Browsing.ExtendedWebBrowser()
            Me.cmdCancel = New System.Windows.Forms.Button()
            Me.cmdOK = New System.Windows.Forms.Button()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.WebBrowser21)
            Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
            Me.GroupBox1.Size = New System.Drawing.Size(504, 245)
            Me.GroupBox1.TabIndex = 3
            Me.GroupBox1.TabStop = False
            '
            'WebBrowser21
            '
            Me.WebBrowser21.AllowNavigation = False
            Me.WebBrowser21.Dock = System.Windows.Forms.DockStyle.Fill
            Me.WebBrowser21.IsWebBrowserContextMenuEnabled = False
            Me.WebBrowser21.SetPressedKey(Nothing)
            Me.WebBrowser21.SetCursorPosition(New System.Drawing.Point(259, 179))
            Me.WebBrowser21.Location = New System.Drawing.Point(2, 15)
            Me.WebBrowser21.Margin = New System.Windows.Forms.Padding(2)
            Me.WebBrowser21.MinimumSize = New System.Drawing.Size(20, 20)
            Me.WebBrowser21.Name = "WebBrowser21"
            Me.WebBrowser21.ScriptErrorsSuppressed = True
            Me.WebBrowser21.Size = New System.Drawing.Size(500, 228)
            Me.WebBrowser21.TabIndex = 0
            Me.WebBrowser21.WebBrowserShortcutsEnabled = False
            '
            'cmdCancel
            '
            Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdCancel.Location = New System.Drawing.Point(444, 263)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
            Me.cmdCancel.TabIndex = 6
            Me.cmdCancel.Text = "Cancel"
            '
            'cmdOK
            '
            Me.cmdOK.Enabled = False
            Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdOK.Location = New System.Drawing.Point(366, 263)
            Me.cmdOK.Name = "cmdOK"
            Me.cmdOK.Size = New System.Drawing.Size(72, 24)
            Me.cmdOK.TabIndex = 5
            Me.cmdOK.Text = "Ok"
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(13, 265)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(38, 20)
            Me.Label1.TabIndex = 7
            '
            'Label2
            '
            Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(60, 265)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(119, 20)
            Me.Label2.TabIndex = 8
            '
            'HTMLEntities
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
            Me.ClientSize = New System.Drawing.Size(528, 299)
            Me.ControlBox = False
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.cmdCancel)
            Me.Controls.Add(Me.cmdOK)
            Me.Controls.Add(Me.GroupBox1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Name = "HTMLEntities"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "HTML Entities"
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents cmdCancel As System.Windows.Forms.Button
        Friend WithEvents cmdOK As System.Windows.Forms.Button
        Friend WithEvents WebBrowser21 As Browsing.ExtendedWebBrowser
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
    End Class
End Namespace
