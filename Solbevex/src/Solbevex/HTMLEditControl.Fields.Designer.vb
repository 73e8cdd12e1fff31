Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsbShowCode As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStrikeout As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSuperscript As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSubscript As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbAlignLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAlignCentre As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAlignRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAlignJustify As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbOutdent As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbIndent As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDOM As System.Windows.Forms.ToolStrip
    Friend WithEvents RichTextBox1 As Global.MarkupEditing.MarkupRichTextBox
    Friend WithEvents ContextDom As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbInsertLink As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRemoveLink As System.Windows.Forms.ToolStripButton
    Friend WithEvents InsertImageToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TableOptionsToolStripMenuItem As Global.PaletteButtons.PaletteDropDownButton
    Friend WithEvents FontToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FontSizeComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FormatSelectionCombo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ContextWYSIWYGCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextWYSIWYGCopy As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
