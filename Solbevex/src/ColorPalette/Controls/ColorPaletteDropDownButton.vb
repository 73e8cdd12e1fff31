' Hosts a color-picking drop-down on a tool strip button and passes its palette grid's settings
' and events through. The constructor installs the drop-down, gets the grid from it and subscribes
' to two grid events. When a cell is chosen, the button stores the color, closes the drop-down and
' raises ColorPicked. SelectionChanged is passed on as ExtraColorsRequested. The layout properties
' have no storage of their own and depend on the grid fetched in the constructor. Dispose unhooks
' both handlers before disposing the drop-down and the grid.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports ColorPalette.Events
Imports ColorPicking
Imports Palettes

Namespace ColorPalette.Controls
	<DefaultProperty("Value")>
	<ToolStripItemDesignerAvailabilityAttribute(ToolStripItemDesignerAvailability.ToolStrip Or ToolStripItemDesignerAvailability.StatusStrip)>
	<DesignTimeVisible(False)>
	Friend Class ColorPaletteDropDownButton
		Inherits ToolStripDropDownButton

		''' <summary>
		''' Raised after a palette cell is chosen, once SelectedColor holds the new color and the
		''' drop-down has closed.
		''' </summary>
		Friend Event ColorPicked As ColorEventHandler

		''' <summary>
		''' Raised with the grid's SelectionChanged arguments, passed on unchanged.
		''' </summary>
		Friend Event ExtraColorsRequested As ColorEventHandler

		<Description("Specifies the current color value.")>
		<DefaultValue(KnownColor.White)>
		Public Property SelectedColor As Color
			Get
				Return _selectedColor
			End Get
			Set
				_selectedColor = value
				' Each assignment asks for a repaint of the item, even when the color is the same.
				Invalidate()
			End Set
		End Property

		<DefaultValue(KnownColor.White)>
		<Description("Specifies the current color value as a string.")>
		Public Property SelectedColorText As String
			Get
				' Joins the red, green and blue channels with looked-up resource strings; alpha is
				' left out, so a translucent color comes back opaque through the setter.
				Return StringResources.StringLookup.GetString(4978) + CStr(_selectedColor.R) + StringResources.StringLookup.GetString(4990) + CStr(_selectedColor.G) + StringResources.StringLookup.GetString(4990) + CStr(_selectedColor.B) + StringResources.StringLookup.GetString(4996)
			End Get
			Set
				' Text that contains resource string 5002 leaves the color as it was, but the
				' repaint below still runs.
				If Not (value.Contains(StringResources.StringLookup.GetString(5002))) Then
					' Text that contains resource string 4972 is parsed as channel values; any
					' other text is treated as a color name.
					If (value.Contains(StringResources.StringLookup.GetString(4972))) Then
						' The getter's form: the three channels between its opening and closing marks.
						Dim opening As Integer = Len(StringResources.StringLookup.GetString(4978))
						' Cuts off the getter's prefix and suffix by their lengths and splits on
						' the separator; all three parts must convert with CInt, and a channel
						' outside 0 to 255 makes FromArgb throw.
						Dim parts() As String = value.Substring(opening, value.Length - opening - Len(StringResources.StringLookup.GetString(4996))).Split(New String() {StringResources.StringLookup.GetString(4990)}, StringSplitOptions.None)
						_selectedColor = Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
					Else
						' FromName does not fail on an unrecognised name; it returns a color that
						' is not a known color, with all channels at zero.
						_selectedColor = Color.FromName(value)
					End If
				End If
				Invalidate()
			End Set
		End Property

		<Description("Indicates the height of each palette item in pixels.")>
		<DefaultValue(16)>
		Public Property ItemHeight As Integer
			Get
				' ItemHeight and the properties after it read and write the grid cached in
				' _palette, so they need the constructor to have run.
				Return _palette.CellHeight
			End Get
			Set
				_palette.CellHeight = value
			End Set
		End Property

		<DefaultValue(16)>
		<Description("Indicates the width of each palette item in pixels.")>
		Public Property ItemWidth As Integer
			Get
				Return _palette.CellWidth
			End Get
			Set
				_palette.CellWidth = value
			End Set
		End Property

		<Description("Determines the number of palette items per row.")>
		<DefaultValue(8)>
		Public Property ItemsPerRow As Integer
			Get
				Return _palette.Columns
			End Get
			Set
				_palette.Columns = value
			End Set
		End Property

		<Description("Specifies the control's initial palette.")>
		<DefaultValue(PaletteKind.GrayScale)>
		Public Property InitialPalette As PaletteKind
			Get
				Return _palette.PaletteStyle
			End Get
			Set
				_palette.PaletteStyle = value
			End Set
		End Property

		<Description("Determines the distance between palette items in pixels.")>
		<DefaultValue(2)>
		Public Property ItemSpacing As Integer
			Get
				Return _palette.CellSpacing
			End Get
			Set
				_palette.CellSpacing = value
			End Set
		End Property

		<DefaultValue(0)>
		<Description("Indicates the maximum number of visible rows. Use 0 to display all rows.")>
		Public Property MaxVisibleRows As Integer
			Get
				Return _palette.MaxVisibleRows
			End Get
			Set
				_palette.MaxVisibleRows = value
			End Set
		End Property

		<Description("Determines if the palette displays a button to select additional colors.")>
		<DefaultValue(True)>
		Public Property ShowMoreColorsButton As Boolean
			Get
				' The visibility of the extra-colors button is kept on the drop-down, not on the
				' grid.
				Return _colorPicker.IsConfirmItemVisible()
			End Get
			Set
				_colorPicker.SetConfirmItemVisible(value)
			End Set
		End Property

		Public Sub New()
			MyBase.New()
			' _colorPicker is created by its field initializer, which runs after MyBase.New and
			' before these lines, so it already exists here.
			DropDown = _colorPicker
			' The grid is cached so that the properties and Dispose can reach it without asking
			' the drop-down.
			_palette = _colorPicker.GetColorPicker()
			AddHandler _palette.ColorSelected, AddressOf Palette_ColorSelected
			AddHandler _palette.SelectionChanged, AddressOf Palette_SelectionChanged
		End Sub

		Private Sub Palette_ColorSelected(sender As Object, e As ColorEventArgs)
			' The color is set before the close and the event, so ColorPicked handlers already see
			' the new SelectedColor.
			SelectedColor = e.GetColor()
			_colorPicker.Close(ToolStripDropDownCloseReason.ItemClicked)
			RaiseEvent ColorPicked(Me, e)
		End Sub

		Private Sub Palette_SelectionChanged(sender As Object, e As ColorEventArgs)
			RaiseEvent ExtraColorsRequested(Me, e)
		End Sub

		Public Function GetPaletteGrid() As PaletteControl
			' Asks the drop-down on each call instead of returning the cached _palette field.
			Return _colorPicker.GetColorPicker()
		End Function

		Protected Overrides Sub OnPaint(e As PaintEventArgs)
			MyBase.OnPaint(e)
		End Sub

		Protected Overrides Sub Dispose(disposing As Boolean)
			' Lets disposal carry on past a step that fails, such as RemoveHandler on a second
			' Dispose call, when _palette is already Nothing.
			On Error Resume Next
			' The handlers are removed before disposal so that the grid keeps no delegates that
			' point back to this button.
			RemoveHandler _palette.ColorSelected, AddressOf Palette_ColorSelected
			RemoveHandler _palette.SelectionChanged, AddressOf Palette_SelectionChanged
			If Not (_colorPicker Is Nothing) Then
				_colorPicker.Dispose()
				_colorPicker = Nothing
			End If
			If Not (_palette Is Nothing) Then
				_palette.Dispose()
				_palette = Nothing
			End If
			MyBase.Dispose(disposing)
		End Sub

		''' <summary>
		''' Signature shared by ColorPicked and ExtraColorsRequested.
		''' </summary>
		Friend Delegate Sub ColorEventHandler(sender As Object, e As ColorEventArgs)

		''' <summary>
		''' Matches the KnownColor.White default declared on SelectedColor.
		''' </summary>
		Private _selectedColor As Color = Color.White

		Private _colorPicker As New ColorPickerDropDown()

		Private _palette As PaletteControl

	End Class

End Namespace
