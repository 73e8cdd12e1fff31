' Draws tool strips like the system renderer but leaves out the border on plain ToolStrip
' instances.
Namespace ColorPalette.Rendering
	Friend Class BorderlessToolStripRenderer
		Inherits ToolStripSystemRenderer

		Public Sub New()
			MyBase.New()
		End Sub

		Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
			' Compares the exact type, so derived strips such as drop-downs or menu strips still
			' get the base border.
			If Not (e.ToolStrip.GetType Is GetType(ToolStrip)) Then
				MyBase.OnRenderToolStripBorder(e)
			End If
		End Sub

	End Class

End Namespace
