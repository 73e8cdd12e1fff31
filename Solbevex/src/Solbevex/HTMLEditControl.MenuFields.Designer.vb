Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ContextWYSIWYGPaste As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents TablePropertiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImagePropetiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LinkPropertiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsbRemoveFormatting As ToolStripButton
    Friend WithEvents InsertRowAfterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InsertRowBeforeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InsertColumnAfterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InsertColumnBeforeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents tsbBackColor As ColorPalette.Controls.ColorPaletteDropDownButton
    Friend WithEvents tsbForeColor As ColorPalette.Controls.ColorPaletteDropDownButton
    Friend WithEvents ExtraButtonOne As ToolStripButton
    Friend WithEvents ExtraButtonTwo As ToolStripButton
    Friend WithEvents CSSClassToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PropertyGrid1 As PropertyGrid
    Friend WithEvents tsbElementProperties As ToolStripButton
    Friend WithEvents DeleteRowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents InsertCellAfterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InsertCellBeforeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents DeleteColumnToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteCellToolStripMenuItem As ToolStripMenuItem
    Private WithEvents ContextWYSIWYG As ContextMenuStrip
    Friend WithEvents tsbPrintPreview As ToolStripButton
    Friend WithEvents SpellingSuggestionsToolStripMenuItemSep As ToolStripSeparator
    Friend WithEvents SpellingSuggestionsToolStripMenuItem As ToolStripMenuItem
    Private WithEvents Spelling_NoSuggestionsToolstripMeniItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents tsbInsertSymbol As ToolStripButton
    Friend WithEvents tsbOrderedList As ToolStripSplitButton
    Friend WithEvents tsbUnorderedList As ToolStripSplitButton
End Class
End Namespace
