' A tool strip drop-down button that lets the user pick a color from a palette popup and keeps the
' last pick. The constructor creates a PaletteDropDown, installs it as the button's drop-down and
' takes its PaletteSettings. It then forwards the palette's click and hover events: a click stores
' the color, closes the popup and raises ColorSelected, while a hover only raises ColorHovered.
' The layout properties read and write that shared PaletteSettings object, so they depend on
' construction having run and on Dispose not yet having cleared it.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace ColorPalette.Controls
    <DesignTimeVisible(False)> _
    <DefaultProperty("Value")> _
    <ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip Or ToolStripItemDesignerAvailability.StatusStrip)> _
    Friend Class ColorPaletteButton
        Inherits ToolStripDropDownButton

        ''' <summary>
        ''' Raised after a palette click, once the color is stored and the popup closed, so handlers
        ''' that read SelectedColor see the new value.
        ''' </summary>
        Friend Event ColorSelected As ColorSelectedHandler
        ''' <summary>
        ''' Raised for each hover the palette reports; it never changes SelectedColor.
        ''' </summary>
        Friend Event ColorHovered As ColorSelectedHandler

        'Shadow variables
        Private _color As Color = Color.White

        ''' <summary>
        ''' The popup owned by this button; it also holds the ShowMoreColorsButton setting and
        ''' supplies the palette.
        ''' </summary>
        Private _pop As PaletteDropDown
        ''' <summary>
        ''' Palette settings taken from _pop at construction; the item size, row, spacing and style
        ''' properties delegate here, and both palette events are wired to it.
        ''' </summary>
        Private _palette As PaletteSettings

        <DefaultValue(164)> _
        <Description("Specifies the current color value.")> _
        Public Property SelectedColor() As Color
            Get
                Return _color
            End Get

            Set(ByVal value As Color)

                _color = value
                ' Requests a repaint so the button reflects the new value.
                Invalidate()

            End Set
        End Property

        <DefaultValue(164)> _
        <Description("Specifies the current color value as a string.")> _
        Public Property SelectedColorText() As String
            Get
                ' Only red, green and blue are written and alpha is dropped, so R=255, G=128, B=0
                ' reads as "{255,128,0}".
                Return "{" + CStr(_color.R) + "," + CStr(_color.G) + "," + CStr(_color.B) + "}"
            End Get

            Set(ByVal value As String)

                ' Text containing "Empty" leaves the color unchanged, though the button is still
                ' repainted.
                If Not value.Contains("Empty") Then

                    If value.Contains("{") Then
                        ' The getter's "{r,g,b}" form.
                        Dim parts() As String = value.Trim("{"c, "}"c).Split(","c)
                        ' "{255,128,0}" trims to "255,128,0" and splits into three parts; alpha
                        ' becomes 255, and a part that is not a number or lies outside 0..255
                        ' throws to the caller.
                        _color = Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
                    Else
                        ' Any other text is treated as a color name such as "Red".
                        _color = Color.FromName(value)
                    End If

                End If

                Invalidate()


            End Set
        End Property

        ''' <summary>
        ''' This property and the ones after it store nothing on the button; they pass straight
        ''' through to the shared palette settings that the popup uses.
        ''' </summary>
        <Description("Indicates the height of each palette item in pixels.")> _
        <DefaultValue(16)> _
        Public Property ItemHeight() As Integer
            Get
                Return _palette.ItemHeight
            End Get

            Set(ByVal value As Integer)
                _palette.ItemHeight = value
            End Set
        End Property

        <Description("Indicates the width of each palette item in pixels.")> _
        <DefaultValue(16)> _
        Public Property ItemWidth() As Integer
            Get
                Return _palette.ItemWidth
            End Get

            Set(ByVal value As Integer)
                _palette.ItemWidth = value
            End Set
        End Property

        <Description("Determines the number of palette items per row.")> _
        <DefaultValue(8)> _
        Public Property ItemsPerRow() As Integer
            Get
                Return _palette.ItemsPerRow
            End Get

            Set(ByVal value As Integer)
                _palette.ItemsPerRow = value
            End Set
        End Property

        <Description("Specifies the control's initial palette.")> _
        <DefaultValue(1)> _
        Public Property InitialPalette() As PaletteStyle
            Get
                Return _palette.Palette
            End Get

            Set(ByVal value As PaletteStyle)
                _palette.Palette = value
            End Set
        End Property

        <Description("Determines the distance between palette items in pixels.")> _
        <DefaultValue(2)> _
        Public Property ItemSpacing() As Integer
            Get
                Return _palette.PaletteDistance
            End Get

            Set(ByVal value As Integer)
                _palette.PaletteDistance = value
            End Set
        End Property

        <Description("Indicates the maximum number of visible rows. Use 0 to display all rows.")> _
        <DefaultValue(0)> _
        Public Property MaxVisibleRows() As Integer
            Get
                Return _palette.MaxVisibleRows
            End Get

            Set(ByVal value As Integer)
                _palette.MaxVisibleRows = value
            End Set
        End Property

        <Description("Determines if the palette displays a button to select additional colors.")> _
        <DefaultValue(True)> _
        Public Property ShowMoreColorsButton() As Boolean
            Get
                ' Unlike the layout properties, this setting lives on the popup itself, not on the
                ' palette settings.
                Return _pop.AllowCustom
            End Get

            Set(ByVal value As Boolean)
                _pop.AllowCustom = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()

            ' Order matters: the popup must exist before it becomes the DropDown and before its
            ' palette can be fetched and its events hooked.
            _pop = New PaletteDropDown
            DropDown = _pop
            _palette = _pop.GetPalette

            AddHandler _palette.PaletteItemMouseClick, AddressOf OnPaletteItemMouseClick
            AddHandler _palette.PaletteItemMouseOver, AddressOf OnPaletteItemMouseOver
        End Sub

        Private Sub OnPaletteItemMouseClick(ByVal sender As Object, ByVal e As ColorEventArgs)
            SelectedColor = e.Color
            ' The popup closes with the ItemClicked reason before listeners are told about the
            ' pick.
            _pop.Close(ToolStripDropDownCloseReason.ItemClicked)

            RaiseEvent ColorSelected(Me, e)
        End Sub

        Private Sub OnPaletteItemMouseOver(ByVal sender As Object, ByVal e As ColorEventArgs)
            RaiseEvent ColorHovered(Me, e)
        End Sub

        ''' <summary>
        ''' Reads the palette from the popup on each call rather than returning the cached _palette
        ''' field.
        ''' </summary>
        Public Function GetPalette() As PaletteSettings

            Return _pop.GetPalette()
        End Function

        ''' <summary>
        ''' Painting is left entirely to the base drop-down button; _color is not drawn here.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
           
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Lets each cleanup step still run if an earlier one throws, for example when a field
            ' is already Nothing.
            On Error Resume Next

            ' Detaches the handlers first so the palette's events no longer point back at this
            ' button once it is disposed.
            RemoveHandler _palette.PaletteItemMouseClick, AddressOf OnPaletteItemMouseClick
            RemoveHandler _palette.PaletteItemMouseOver, AddressOf OnPaletteItemMouseOver

            If _pop IsNot Nothing Then
                _pop.Dispose()
                _pop = Nothing
            End If

            If _palette IsNot Nothing Then
                _palette.Dispose()
                _palette = Nothing
            End If

            ' Base disposal runs last, after the owned popup and palette have been released.
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Shared by both events; the ColorEventArgs the palette raised is passed on unchanged.
        ''' </summary>
        Friend Delegate Sub ColorSelectedHandler(ByVal sender As Object, ByVal e As ColorEventArgs)

    End Class
End Namespace
