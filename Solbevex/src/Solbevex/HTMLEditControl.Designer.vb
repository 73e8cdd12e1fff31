Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HTMLEditControl))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbShowCode = New System.Windows.Forms.ToolStripButton()
        Me.tsbElementProperties = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrintPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCut = New System.Windows.Forms.ToolStripButton()
        Me.tsbCopy = New System.Windows.Forms.ToolStripButton()
        Me.tsbPaste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbUndo = New System.Windows.Forms.ToolStripButton()
        Me.tsbRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbBold = New System.Windows.Forms.ToolStripButton()
        Me.tsbItalic = New System.Windows.Forms.ToolStripButton()
        Me.tsbUnderline = New System.Windows.Forms.ToolStripButton()
        Me.tsbStrikeout = New System.Windows.Forms.ToolStripButton()
        Me.tsbSuperscript = New System.Windows.Forms.ToolStripButton()
        Me.tsbSubscript = New System.Windows.Forms.ToolStripButton()
        Me.tsbRemoveFormatting = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbForeColor = New ColorPalette.Controls.ColorPaletteDropDownButton()
        Me.tsbBackColor = New ColorPalette.Controls.ColorPaletteDropDownButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbAlignLeft = New System.Windows.Forms.ToolStripButton()
        Me.tsbAlignCentre = New System.Windows.Forms.ToolStripButton()
        Me.tsbAlignRight = New System.Windows.Forms.ToolStripButton()
        Me.tsbAlignJustify = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbOrderedList = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsbUnorderedList = New System.Windows.Forms.ToolStripSplitButton()
        Me.tsbOutdent = New System.Windows.Forms.ToolStripButton()
        Me.tsbIndent = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbInsertLink = New System.Windows.Forms.ToolStripButton()
        Me.tsbRemoveLink = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertImageToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.tsbInsertSymbol = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.FontToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.FontSizeComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.FormatSelectionCombo = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TableOptionsToolStripMenuItem = New PaletteButtons.PaletteDropDownButton()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.RichTextBox1 = New MarkupEditing.MarkupRichTextBox()
        Me.ContextWYSIWYG = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextWYSIWYGCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextWYSIWYGCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextWYSIWYGPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TablePropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertRowAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertRowBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertColumnAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertColumnBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertCellAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertCellBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteCellToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImagePropetiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpellingSuggestionsToolStripMenuItemSep = New System.Windows.Forms.ToolStripSeparator()
        Me.SpellingSuggestionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spelling_NoSuggestionsToolstripMeniItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolDOM = New System.Windows.Forms.ToolStrip()
        Me.ExtraButtonOne = New System.Windows.Forms.ToolStripButton()
        Me.ExtraButtonTwo = New System.Windows.Forms.ToolStripButton()
        Me.ContextDom = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSSClassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextWYSIWYG.SuspendLayout()
        Me.ContextDom.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.toolDOM)
        Me.SplitContainer1.Size = New System.Drawing.Size(771, 485)
        Me.SplitContainer1.SplitterDistance = 77
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.ToolStrip1)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(3)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(771, 77)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbShowCode, Me.tsbElementProperties, Me.tsbPrint, Me.tsbPrintPreview, Me.ToolStripSeparator1, Me.tsbCut, Me.tsbCopy, Me.tsbPaste, Me.ToolStripSeparator2, Me.tsbUndo, Me.tsbRedo, Me.ToolStripSeparator3, Me.tsbBold, Me.tsbItalic, Me.tsbUnderline, Me.tsbStrikeout, Me.tsbSuperscript, Me.tsbSubscript, Me.tsbRemoveFormatting, Me.ToolStripSeparator7, Me.tsbForeColor, Me.tsbBackColor, Me.ToolStripSeparator4, Me.tsbAlignLeft, Me.tsbAlignCentre, Me.tsbAlignRight, Me.tsbAlignJustify, Me.ToolStripSeparator5, Me.tsbOrderedList, Me.tsbUnorderedList, Me.tsbOutdent, Me.tsbIndent, Me.ToolStripSeparator6, Me.tsbInsertLink, Me.tsbRemoveLink, Me.ToolStripSeparator10, Me.InsertImageToolStripButton, Me.tsbInsertSymbol, Me.ToolStripSeparator8, Me.FontToolStripComboBox, Me.FontSizeComboBox, Me.FormatSelectionCombo, Me.ToolStripSeparator9, Me.TableOptionsToolStripMenuItem})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 3)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 2, 2, 3)
        Me.ToolStrip1.Size = New System.Drawing.Size(762, 57)
        Me.ToolStrip1.TabIndex = 1
        '
        'tsbShowCode
        '
        Me.tsbShowCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbShowCode.Image = Global.My.Resources.Resources.HTMLTagEnd_16x
        Me.tsbShowCode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbShowCode.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbShowCode.Name = "tsbShowCode"
        Me.tsbShowCode.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbShowCode.Size = New System.Drawing.Size(26, 26)
        Me.tsbShowCode.Text = StartMarker
        '
        'tsbElementProperties
        '
        Me.tsbElementProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbElementProperties.Image = CType(resources.GetObject("tsbElementProperties.Image"), System.Drawing.Image)
        Me.tsbElementProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbElementProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbElementProperties.Name = "tsbElementProperties"
        Me.tsbElementProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbElementProperties.Size = New System.Drawing.Size(26, 26)
        Me.tsbElementProperties.Text = "Element Properties"
        '
        'tsbPrint
        '
        Me.tsbPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrint.Image = Global.My.Resources.Resources.Print_Manual_16x16_scale_100
        Me.tsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrint.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbPrint.Size = New System.Drawing.Size(26, 26)
        Me.tsbPrint.Text = "Print"
        '
        'tsbPrintPreview
        '
        Me.tsbPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrintPreview.Image = CType(resources.GetObject("tsbPrintPreview.Image"), System.Drawing.Image)
        Me.tsbPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrintPreview.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbPrintPreview.Name = "tsbPrintPreview"
        Me.tsbPrintPreview.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbPrintPreview.Size = New System.Drawing.Size(26, 26)
        Me.tsbPrintPreview.Text = "Print Preview"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'tsbCut
        '
        Me.tsbCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCut.Image = Global.My.Resources.Resources.Cut_16x
        Me.tsbCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCut.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbCut.Name = "tsbCut"
        Me.tsbCut.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbCut.Size = New System.Drawing.Size(26, 26)
        Me.tsbCut.Text = "Cut"
        '
        'tsbCopy
        '
        Me.tsbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCopy.Image = Global.My.Resources.Resources.Copy_16x
        Me.tsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopy.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbCopy.Name = "tsbCopy"
        Me.tsbCopy.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbCopy.Size = New System.Drawing.Size(26, 26)
        Me.tsbCopy.Text = "Copy"
        '
        'tsbPaste
        '
        Me.tsbPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPaste.Image = Global.My.Resources.Resources.Paste_16x
        Me.tsbPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPaste.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbPaste.Name = "tsbPaste"
        Me.tsbPaste.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbPaste.Size = New System.Drawing.Size(26, 26)
        Me.tsbPaste.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 23)
        '
        'tsbUndo
        '
        Me.tsbUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUndo.Image = Global.My.Resources.Resources.Undo_grey_16x
        Me.tsbUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUndo.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbUndo.Name = "tsbUndo"
        Me.tsbUndo.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbUndo.Size = New System.Drawing.Size(26, 26)
        Me.tsbUndo.Text = "Undo"
        '
        'tsbRedo
        '
        Me.tsbRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRedo.Image = Global.My.Resources.Resources.Redo_grey_16x
        Me.tsbRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRedo.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbRedo.Name = "tsbRedo"
        Me.tsbRedo.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbRedo.Size = New System.Drawing.Size(26, 26)
        Me.tsbRedo.Text = "Redo"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 23)
        '
        'tsbBold
        '
        Me.tsbBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBold.Image = Global.My.Resources.Resources.Bold_16x16_scale_100
        Me.tsbBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBold.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbBold.Name = "tsbBold"
        Me.tsbBold.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbBold.Size = New System.Drawing.Size(26, 26)
        Me.tsbBold.Text = "Bold"
        '
        'tsbItalic
        '
        Me.tsbItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbItalic.Image = Global.My.Resources.Resources.Italic_16x16_scale_100
        Me.tsbItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbItalic.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbItalic.Name = "tsbItalic"
        Me.tsbItalic.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbItalic.Size = New System.Drawing.Size(26, 26)
        Me.tsbItalic.Text = "Italic"
        '
        'tsbUnderline
        '
        Me.tsbUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUnderline.Image = Global.My.Resources.Resources.Underline_16x16_scale_100
        Me.tsbUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUnderline.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbUnderline.Name = "tsbUnderline"
        Me.tsbUnderline.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbUnderline.Size = New System.Drawing.Size(26, 26)
        Me.tsbUnderline.Text = "Underline"
        '
        'tsbStrikeout
        '
        Me.tsbStrikeout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbStrikeout.Image = Global.My.Resources.Resources.Strikethrough_24x24_scale_100
        Me.tsbStrikeout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbStrikeout.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbStrikeout.Name = "tsbStrikeout"
        Me.tsbStrikeout.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbStrikeout.Size = New System.Drawing.Size(26, 26)
        Me.tsbStrikeout.Text = "Strikeout"
        '
        'tsbSuperscript
        '
        Me.tsbSuperscript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSuperscript.Image = Global.My.Resources.Resources.Superscript_16x16_scale_100
        Me.tsbSuperscript.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSuperscript.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbSuperscript.Name = "tsbSuperscript"
        Me.tsbSuperscript.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbSuperscript.Size = New System.Drawing.Size(26, 26)
        Me.tsbSuperscript.Text = "Superscript"
        '
        'tsbSubscript
        '
        Me.tsbSubscript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSubscript.Image = Global.My.Resources.Resources.Subscript_16x16_scale_100
        Me.tsbSubscript.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSubscript.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbSubscript.Name = "tsbSubscript"
        Me.tsbSubscript.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbSubscript.Size = New System.Drawing.Size(26, 26)
        Me.tsbSubscript.Text = "Subscript"
        '
        'tsbRemoveFormatting
        '
        Me.tsbRemoveFormatting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRemoveFormatting.Image = Global.My.Resources.Resources.Formatting_Clear_16x16_scale_100
        Me.tsbRemoveFormatting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRemoveFormatting.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbRemoveFormatting.Name = "tsbRemoveFormatting"
        Me.tsbRemoveFormatting.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbRemoveFormatting.Size = New System.Drawing.Size(26, 26)
        Me.tsbRemoveFormatting.Text = "Remove Formatting"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 23)
        '
        'tsbForeColor
        '
        Me.tsbForeColor.InitialPalette = Palettes.PaletteKind.Foreground
        Me.tsbForeColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbForeColor.Image = Global.My.Resources.Resources.ForegroundColor_16x
        Me.tsbForeColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbForeColor.Name = "tsbForeColor"
        Me.tsbForeColor.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbForeColor.Size = New System.Drawing.Size(35, 26)
        Me.tsbForeColor.SelectedColorText = "Foreground"
        Me.tsbForeColor.Text = "Foreground Colour"
        Me.tsbForeColor.SelectedColor = System.Drawing.Color.White
        Me.tsbForeColor.MaxVisibleRows = 4
        '
        'tsbBackColor
        '
        Me.tsbBackColor.InitialPalette = Palettes.PaletteKind.Foreground
        Me.tsbBackColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBackColor.Image = Global.My.Resources.Resources.BackgroundColor_16x
        Me.tsbBackColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbBackColor.Name = "tsbBackColor"
        Me.tsbBackColor.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbBackColor.Size = New System.Drawing.Size(35, 26)
        Me.tsbBackColor.SelectedColorText = "Foreground"
        Me.tsbBackColor.Text = "Background Colour"
        Me.tsbBackColor.SelectedColor = System.Drawing.Color.White
        Me.tsbBackColor.MaxVisibleRows = 4
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 23)
        '
        'tsbAlignLeft
        '
        Me.tsbAlignLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlignLeft.Image = Global.My.Resources.Resources.Align_Left_16x16_scale_100
        Me.tsbAlignLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlignLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbAlignLeft.Name = "tsbAlignLeft"
        Me.tsbAlignLeft.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbAlignLeft.Size = New System.Drawing.Size(26, 26)
        Me.tsbAlignLeft.Text = "Align Left"
        '
        'tsbAlignCentre
        '
        Me.tsbAlignCentre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlignCentre.Image = Global.My.Resources.Resources.Align_Center_16x16_scale_100
        Me.tsbAlignCentre.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlignCentre.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbAlignCentre.Name = "tsbAlignCentre"
        Me.tsbAlignCentre.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbAlignCentre.Size = New System.Drawing.Size(26, 26)
        Me.tsbAlignCentre.Text = "Align Centre"
        '
        'tsbAlignRight
        '
        Me.tsbAlignRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlignRight.Image = Global.My.Resources.Resources.Align_Right_16x16_scale_100
        Me.tsbAlignRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlignRight.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbAlignRight.Name = "tsbAlignRight"
        Me.tsbAlignRight.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbAlignRight.Size = New System.Drawing.Size(26, 26)
        Me.tsbAlignRight.Text = "Align Right"
        '
        'tsbAlignJustify
        '
        Me.tsbAlignJustify.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlignJustify.Image = Global.My.Resources.Resources.Align_Full_16x16_scale_100
        Me.tsbAlignJustify.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlignJustify.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbAlignJustify.Name = "tsbAlignJustify"
        Me.tsbAlignJustify.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbAlignJustify.Size = New System.Drawing.Size(26, 26)
        Me.tsbAlignJustify.Text = "Align Justified"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 23)
        '
        'tsbOrderedList
        '
        Me.tsbOrderedList.AutoSize = False
        Me.tsbOrderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOrderedList.Image = Global.My.Resources.Resources.Numbering_16x16_scale_100
        Me.tsbOrderedList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOrderedList.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbOrderedList.Name = "tsbOrderedList"
        Me.tsbOrderedList.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbOrderedList.Size = New System.Drawing.Size(38, 26)
        Me.tsbOrderedList.Text = "Insert Ordered List"
        '
        'tsbUnorderedList
        '
        Me.tsbUnorderedList.AutoSize = False
        Me.tsbUnorderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUnorderedList.Image = Global.My.Resources.Resources.Bullets_16x16_scale_100
        Me.tsbUnorderedList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUnorderedList.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbUnorderedList.Name = "tsbUnorderedList"
        Me.tsbUnorderedList.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbUnorderedList.Size = New System.Drawing.Size(38, 26)
        Me.tsbUnorderedList.Text = "Insert Unordered List"
        '
        'tsbOutdent
        '
        Me.tsbOutdent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOutdent.Image = Global.My.Resources.Resources.Indent_Decrease_16x16_scale_100
        Me.tsbOutdent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOutdent.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbOutdent.Name = "tsbOutdent"
        Me.tsbOutdent.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbOutdent.Size = New System.Drawing.Size(26, 26)
        Me.tsbOutdent.Text = "Outdent"
        '
        'tsbIndent
        '
        Me.tsbIndent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbIndent.Image = Global.My.Resources.Resources.Indent_Increase_16x16_scale_100
        Me.tsbIndent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIndent.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbIndent.Name = "tsbIndent"
        Me.tsbIndent.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbIndent.Size = New System.Drawing.Size(26, 26)
        Me.tsbIndent.Text = "Indent"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 23)
        '
        'tsbInsertLink
        '
        Me.tsbInsertLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbInsertLink.Image = Global.My.Resources.Resources.link_26
        Me.tsbInsertLink.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInsertLink.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbInsertLink.Name = "tsbInsertLink"
        Me.tsbInsertLink.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbInsertLink.Size = New System.Drawing.Size(26, 26)
        Me.tsbInsertLink.Text = "Insert Link"
        '
        'tsbRemoveLink
        '
        Me.tsbRemoveLink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRemoveLink.Image = Global.My.Resources.Resources.delete_link_26
        Me.tsbRemoveLink.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRemoveLink.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbRemoveLink.Name = "tsbRemoveLink"
        Me.tsbRemoveLink.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbRemoveLink.Size = New System.Drawing.Size(26, 26)
        Me.tsbRemoveLink.Text = "Remove Link"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 23)
        '
        'InsertImageToolStripButton
        '
        Me.InsertImageToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.InsertImageToolStripButton.Image = Global.My.Resources.Resources.Image_16x16_scale_100
        Me.InsertImageToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.InsertImageToolStripButton.Margin = New System.Windows.Forms.Padding(0)
        Me.InsertImageToolStripButton.Name = "InsertImageToolStripButton"
        Me.InsertImageToolStripButton.Padding = New System.Windows.Forms.Padding(3)
        Me.InsertImageToolStripButton.Size = New System.Drawing.Size(26, 26)
        Me.InsertImageToolStripButton.Text = "Insert Image"
        '
        'tsbInsertSymbol
        '
        Me.tsbInsertSymbol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbInsertSymbol.Image = Global.My.Resources.Resources.Symbol_Insert_24x24_scale_100
        Me.tsbInsertSymbol.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInsertSymbol.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbInsertSymbol.Name = "tsbInsertSymbol"
        Me.tsbInsertSymbol.Padding = New System.Windows.Forms.Padding(3)
        Me.tsbInsertSymbol.Size = New System.Drawing.Size(26, 26)
        Me.tsbInsertSymbol.Text = "Insert Symbol"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 23)
        '
        'FontToolStripComboBox
        '
        Me.FontToolStripComboBox.AutoSize = False
        Me.FontToolStripComboBox.DropDownWidth = 160
        Me.FontToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FontToolStripComboBox.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.FontToolStripComboBox.Name = "FontToolStripComboBox"
        Me.FontToolStripComboBox.Padding = New System.Windows.Forms.Padding(3)
        Me.FontToolStripComboBox.Size = New System.Drawing.Size(120, 23)
        '
        'FontSizeComboBox
        '
        Me.FontSizeComboBox.AutoSize = False
        Me.FontSizeComboBox.DropDownWidth = 160
        Me.FontSizeComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FontSizeComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.FontSizeComboBox.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.FontSizeComboBox.Name = "FontSizeComboBox"
        Me.FontSizeComboBox.Padding = New System.Windows.Forms.Padding(3)
        Me.FontSizeComboBox.Size = New System.Drawing.Size(120, 23)
        '
        'FormatSelectionCombo
        '
        Me.FormatSelectionCombo.AutoSize = False
        Me.FormatSelectionCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FormatSelectionCombo.Items.AddRange(New Object() {"<P>", "<H1>", "<H2>", "<H3>", "<H4>", "<H5>", "<H6>", "<Pre>", "<Blockquote>", "<htm>", "<Address>"})
        Me.FormatSelectionCombo.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.FormatSelectionCombo.Name = "FormatSelectionCombo"
        Me.FormatSelectionCombo.Padding = New System.Windows.Forms.Padding(3)
        Me.FormatSelectionCombo.Size = New System.Drawing.Size(120, 23)
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Padding = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 23)
        '
        'TableOptionsToolStripMenuItem
        '
        Me.TableOptionsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TableOptionsToolStripMenuItem.DropDownSize = New System.Drawing.Size(200, 200)
        Me.TableOptionsToolStripMenuItem.Image = Global.My.Resources.Resources.Table_16x16_scale_100
        Me.TableOptionsToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TableOptionsToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0)
        Me.TableOptionsToolStripMenuItem.Name = "TableOptionsToolStripMenuItem"
        Me.TableOptionsToolStripMenuItem.Padding = New System.Windows.Forms.Padding(3)
        Me.TableOptionsToolStripMenuItem.Size = New System.Drawing.Size(35, 26)
        Me.TableOptionsToolStripMenuItem.Text = "Insert Table"
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PropertyGrid1.Location = New System.Drawing.Point(560, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(211, 379)
        Me.PropertyGrid1.TabIndex = 3
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(546, 251)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(222, 108)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.AcceptsTab = True
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.ContextMenuStrip = Me.ContextWYSIWYG
        Me.RichTextBox1.DetectUrls = False
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(771, 379)
        Me.RichTextBox1.TabIndex = 1
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.WordWrap = False
        '
        'ContextWYSIWYG
        '
        Me.ContextWYSIWYG.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextWYSIWYGCut, Me.ContextWYSIWYGCopy, Me.ContextWYSIWYGPaste, Me.ToolStripMenuItem1, Me.TablePropertiesToolStripMenuItem, Me.ImagePropetiesToolStripMenuItem, Me.LinkPropertiesToolStripMenuItem, Me.SpellingSuggestionsToolStripMenuItemSep, Me.SpellingSuggestionsToolStripMenuItem})
        Me.ContextWYSIWYG.Name = "ContextMenuStrip1"
        Me.ContextWYSIWYG.Size = New System.Drawing.Size(184, 170)
        '
        'ContextWYSIWYGCut
        '
        Me.ContextWYSIWYGCut.Image = Global.My.Resources.Resources.Cut_16x
        Me.ContextWYSIWYGCut.Name = "ContextWYSIWYGCut"
        Me.ContextWYSIWYGCut.Size = New System.Drawing.Size(183, 22)
        Me.ContextWYSIWYGCut.Text = "Cut"
        '
        'ContextWYSIWYGCopy
        '
        Me.ContextWYSIWYGCopy.Image = Global.My.Resources.Resources.Copy_16x
        Me.ContextWYSIWYGCopy.Name = "ContextWYSIWYGCopy"
        Me.ContextWYSIWYGCopy.Size = New System.Drawing.Size(183, 22)
        Me.ContextWYSIWYGCopy.Text = "Copy"
        '
        'ContextWYSIWYGPaste
        '
        Me.ContextWYSIWYGPaste.Image = Global.My.Resources.Resources.Paste_16x
        Me.ContextWYSIWYGPaste.Name = "ContextWYSIWYGPaste"
        Me.ContextWYSIWYGPaste.Size = New System.Drawing.Size(183, 22)
        Me.ContextWYSIWYGPaste.Text = "Paste"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 6)
        '
        'TablePropertiesToolStripMenuItem
        '
        Me.TablePropertiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRowAfterToolStripMenuItem, Me.InsertRowBeforeToolStripMenuItem, Me.DeleteRowToolStripMenuItem, Me.ToolStripMenuItem4, Me.InsertColumnAfterToolStripMenuItem, Me.InsertColumnBeforeToolStripMenuItem, Me.DeleteColumnToolStripMenuItem, Me.ToolStripMenuItem2, Me.InsertCellAfterToolStripMenuItem, Me.InsertCellBeforeToolStripMenuItem, Me.DeleteCellToolStripMenuItem})
        Me.TablePropertiesToolStripMenuItem.Image = Global.My.Resources.Resources.Table_16x16_scale_100
        Me.TablePropertiesToolStripMenuItem.Name = "TablePropertiesToolStripMenuItem"
        Me.TablePropertiesToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.TablePropertiesToolStripMenuItem.Text = "Table Properties"
        '
        'InsertRowAfterToolStripMenuItem
        '
        Me.InsertRowAfterToolStripMenuItem.Image = Global.My.Resources.Resources.Rows_Insert_Below_24x24_scale_100
        Me.InsertRowAfterToolStripMenuItem.Name = "InsertRowAfterToolStripMenuItem"
        Me.InsertRowAfterToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertRowAfterToolStripMenuItem.Text = "Insert Row After"
        '
        'InsertRowBeforeToolStripMenuItem
        '
        Me.InsertRowBeforeToolStripMenuItem.Image = Global.My.Resources.Resources.Rows_Insert_Above_24x24_scale_100
        Me.InsertRowBeforeToolStripMenuItem.Name = "InsertRowBeforeToolStripMenuItem"
        Me.InsertRowBeforeToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertRowBeforeToolStripMenuItem.Text = "Insert Row Before"
        '
        'DeleteRowToolStripMenuItem
        '
        Me.DeleteRowToolStripMenuItem.Image = Global.My.Resources.Resources.Rows_Delete_24x24_scale_100
        Me.DeleteRowToolStripMenuItem.Name = "DeleteRowToolStripMenuItem"
        Me.DeleteRowToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.DeleteRowToolStripMenuItem.Text = "Delete Row"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(183, 6)
        '
        'InsertColumnAfterToolStripMenuItem
        '
        Me.InsertColumnAfterToolStripMenuItem.Image = Global.My.Resources.Resources.Columns_Insert_Right_24x24_scale_100
        Me.InsertColumnAfterToolStripMenuItem.Name = "InsertColumnAfterToolStripMenuItem"
        Me.InsertColumnAfterToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertColumnAfterToolStripMenuItem.Text = "Insert Column After"
        '
        'InsertColumnBeforeToolStripMenuItem
        '
        Me.InsertColumnBeforeToolStripMenuItem.Image = Global.My.Resources.Resources.Columns_Insert_Left_24x24_scale_100
        Me.InsertColumnBeforeToolStripMenuItem.Name = "InsertColumnBeforeToolStripMenuItem"
        Me.InsertColumnBeforeToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertColumnBeforeToolStripMenuItem.Text = "Insert Column Before"
        '
        'DeleteColumnToolStripMenuItem
        '
        Me.DeleteColumnToolStripMenuItem.Image = Global.My.Resources.Resources.Columns_Delete_24x24_scale_100
        Me.DeleteColumnToolStripMenuItem.Name = "DeleteColumnToolStripMenuItem"
        Me.DeleteColumnToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.DeleteColumnToolStripMenuItem.Text = "Delete Column"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(183, 6)
        '
        'InsertCellAfterToolStripMenuItem
        '
        Me.InsertCellAfterToolStripMenuItem.Name = "InsertCellAfterToolStripMenuItem"
        Me.InsertCellAfterToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertCellAfterToolStripMenuItem.Text = "Insert Cell After"
        '
        'InsertCellBeforeToolStripMenuItem
        '
        Me.InsertCellBeforeToolStripMenuItem.Name = "InsertCellBeforeToolStripMenuItem"
        Me.InsertCellBeforeToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.InsertCellBeforeToolStripMenuItem.Text = "Insert Cell Before"
        '
        'DeleteCellToolStripMenuItem
        '
        Me.DeleteCellToolStripMenuItem.Name = "DeleteCellToolStripMenuItem"
        Me.DeleteCellToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.DeleteCellToolStripMenuItem.Text = "Delete Cell"
        '
        'ImagePropetiesToolStripMenuItem
        '
        Me.ImagePropetiesToolStripMenuItem.Image = Global.My.Resources.Resources.Image_16x16_scale_100
        Me.ImagePropetiesToolStripMenuItem.Name = "ImagePropetiesToolStripMenuItem"
        Me.ImagePropetiesToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ImagePropetiesToolStripMenuItem.Text = "Image Properties"
        '
        'LinkPropertiesToolStripMenuItem
        '
        Me.LinkPropertiesToolStripMenuItem.Image = Global.My.Resources.Resources.link_26
        Me.LinkPropertiesToolStripMenuItem.Name = "LinkPropertiesToolStripMenuItem"
        Me.LinkPropertiesToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.LinkPropertiesToolStripMenuItem.Text = "Link Properties"
        '
        'SpellingSuggestionsToolStripMenuItemSep
        '
        Me.SpellingSuggestionsToolStripMenuItemSep.Name = "SpellingSuggestionsToolStripMenuItemSep"
        Me.SpellingSuggestionsToolStripMenuItemSep.Size = New System.Drawing.Size(180, 6)
        '
        'SpellingSuggestionsToolStripMenuItem
        '
        Me.SpellingSuggestionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Spelling_NoSuggestionsToolstripMeniItem})
        Me.SpellingSuggestionsToolStripMenuItem.Name = "SpellingSuggestionsToolStripMenuItem"
        Me.SpellingSuggestionsToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.SpellingSuggestionsToolStripMenuItem.Text = "Suggestions"
        '
        'Spelling_NoSuggestionsToolstripMeniItem
        '
        Me.Spelling_NoSuggestionsToolstripMeniItem.Enabled = False
        Me.Spelling_NoSuggestionsToolstripMeniItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.Spelling_NoSuggestionsToolstripMeniItem.Name = "Spelling_NoSuggestionsToolstripMeniItem"
        Me.Spelling_NoSuggestionsToolstripMeniItem.Size = New System.Drawing.Size(200, 22)
        Me.Spelling_NoSuggestionsToolstripMeniItem.Text = "(no suggestions)"
        '
        'toolDOM
        '
        Me.toolDOM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolDOM.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolDOM.Location = New System.Drawing.Point(0, 379)
        Me.toolDOM.Name = "toolDOM"
        Me.toolDOM.Padding = New System.Windows.Forms.Padding(0)
        Me.toolDOM.Size = New System.Drawing.Size(771, 25)
        Me.toolDOM.TabIndex = 0
        Me.toolDOM.Text = "toolDOM"
        '
        'ExtraButtonOne
        '
        Me.ExtraButtonOne.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtraButtonOne.Name = "ExtraButtonOne"
        Me.ExtraButtonOne.Size = New System.Drawing.Size(85, 19)
        Me.ExtraButtonOne.Text = "ExtraButtonOne"
        Me.ExtraButtonOne.ToolTipText = "ExtraButtonOne"
        '
        'ExtraButtonTwo
        '
        Me.ExtraButtonTwo.Margin = New System.Windows.Forms.Padding(2)
        Me.ExtraButtonTwo.Name = "object_ee01ba73_ef37_400c_b843_8531ff2fa2b4"
        Me.ExtraButtonTwo.Size = New System.Drawing.Size(85, 19)
        Me.ExtraButtonTwo.Text = "ExtraButtonOne"
        Me.ExtraButtonTwo.ToolTipText = "ExtraButtonOne"
        '
        'ContextDom
        '
        Me.ContextDom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteTagToolStripMenuItem, Me.CSSClassToolStripMenuItem})
        Me.ContextDom.Name = "ContextDom"
        Me.ContextDom.Size = New System.Drawing.Size(125, 48)
        '
        'DeleteTagToolStripMenuItem
        '
        Me.DeleteTagToolStripMenuItem.Name = "DeleteTagToolStripMenuItem"
        Me.DeleteTagToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.DeleteTagToolStripMenuItem.Text = "Delete Tag"
        '
        'CSSClassToolStripMenuItem
        '
        Me.CSSClassToolStripMenuItem.Name = "CSSClassToolStripMenuItem"
        Me.CSSClassToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.CSSClassToolStripMenuItem.Text = "CSS Class"
        '
        'HTMLEditControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ContextMenuStrip = Me.ContextWYSIWYG
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "HTMLEditControl"
        Me.Size = New System.Drawing.Size(771, 485)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextWYSIWYG.ResumeLayout(False)
        Me.ContextDom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
