Imports System.ComponentModel

Namespace PaletteMenus
<System.ComponentModel.DesignTimeVisible(False)> _
Class PaletteDropDown
    Inherits ToolStripDropDown

    Friend _palette As PaletteControls.PaletteControl
    Public Sub New()
        MyBase.New()
        _palette = New PaletteControls.PaletteControl() With {.Size = New Size(200, 200)}
        ' A ToolStripDropDown holds only ToolStripItems, so the palette is wrapped in a
        ' ToolStripControlHost to appear as its content.
        Dim hostItem As New ToolStripControlHost(_palette)
        Me.Items.Add(hostItem)
    End Sub
    Protected Overrides Sub OnOpening(ByVal e As CancelEventArgs)
        MyBase.OnOpening(e)
    End Sub
    Public Function GetPalette() As PaletteControls.PaletteControl
        Return _palette
    End Function
    Protected Overrides Sub OnOpened(ByVal e As System.EventArgs)
        MyBase.OnOpened(e)
        ' Focus is given after the drop-down is shown, so keyboard input reaches the palette once
        ' it is visible.
        _palette.Focus()
    End Sub
End Class
End Namespace
