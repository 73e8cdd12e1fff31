Imports System.Windows.Forms.Design

Imports System.ComponentModel

Namespace PaletteButtons
<System.ComponentModel.DesignTimeVisible(False)> _
<ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip Or ToolStripItemDesignerAvailability.StatusStrip)> _
Class PaletteDropDownButton
    Inherits ToolStripDropDownButton
    ''' <summary>
    ''' Stays 0 until the palette reports its first choice; afterwards it holds the column from the
    ''' palette's last CellSelected event, which the palette counts from 1.
    ''' </summary>
    Private _selectedColumn As Int32
    Private _selectedRow As Int32
    ''' <summary>
    ''' Kept here because the setter can run before a palette exists; in that case the size is only
    ''' stored.
    ''' </summary>
    Private _dropDownSize As Size
    Private _dropDown As PaletteMenus.PaletteDropDown
    Private _palette As PaletteControls.PaletteControl

    <Description("Indicates the height and width of the dropdown in pixels.")> _
    Public Property DropDownSize() As Size
        Get
            Return _dropDownSize
        End Get
        Set(ByVal value As Size)
            _dropDownSize = value
            ' The size reaches the palette only once the palette is attached. In the constructor
            ' the setter runs before _palette is assigned, so the first 200 x 200 is only stored.
            If (_palette IsNot Nothing) Then
                _palette.Size = value
            End If
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property SelectedColumn() As Int32
        Get
            Return _selectedColumn
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property SelectedRow() As Int32
        Get
            Return _selectedRow
        End Get
    End Property
    Public Event ColorChosen As PaletteDropDownButton.PaletteSelectionHandler
    Public Event ColorHighlighted As PaletteDropDownButton.PaletteSelectionHandler

    ''' <summary>
    ''' ItemHeight, ItemWidth and ItemSpacing keep no state of their own. They read and write the
    ''' palette, which repaints itself, so they need the palette the constructor attaches.
    ''' </summary>
    <Description("Indicates the height of each palette item in pixels."), DefaultValue(16)> Public Property ItemHeight() As Int32
        Get
            Return _palette.ItemHeight
        End Get
        Set(ByVal value As Int32)
            _palette.ItemHeight = value
        End Set
    End Property

    <DefaultValue(16), Description("Indicates the width of each palette item in pixels.")> Public Property ItemWidth() As Int32
        Get
            Return _palette.ItemWidth
        End Get
        Set(ByVal value As Int32)
            _palette.ItemWidth = value
        End Set
    End Property
    <DefaultValue(2), Description("Determines the distance between palette items in pixels.")> Public Property ItemSpacing() As Int32
        Get
            Return _palette.ItemSpacing
        End Get
        Set(ByVal value As Int32)
            _palette.ItemSpacing = value
        End Set
    End Property
    ''' <summary>
    ''' The order matters: the drop-down must exist before its palette can be fetched, and the
    ''' handlers can only be wired to that palette once it has been fetched.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DropDownSize = New Size(200, 200)
        _dropDown = New PaletteMenus.PaletteDropDown
        Me.DropDown = _dropDown
        _palette = _dropDown.GetPalette()
        AddHandler _palette.CellSelected, AddressOf Palette_CellSelected
        AddHandler _palette.ValueChanged, AddressOf Palette_ValueChanged
    End Sub
    ''' <summary>
    ''' The palette raises this on a mouse click, carrying the cell recorded by its last paint. The
    ''' drop-down is closed before ColorChosen is raised, so handlers run with the menu already
    ''' gone, and they receive the palette's own event args.
    ''' </summary>
    Private Sub Palette_CellSelected(ByVal sender As Object, ByVal e As GridSelection.CellSelectedEventArgs)
        _selectedRow = e.Row
        _selectedColumn = e.Column
        _dropDown.Close(ToolStripDropDownCloseReason.ItemClicked)
        RaiseEvent ColorChosen(Me, e)
    End Sub
    ''' <summary>
    ''' The palette raises ValueChanged while painting, when the cell under the pointer differs from
    ''' the one before. It is passed on unchanged as ColorHighlighted.
    ''' </summary>
    Private Sub Palette_ValueChanged(ByVal sender As Object, ByVal e As GridSelection.CellSelectedEventArgs)
        RaiseEvent ColorHighlighted(Me, e)
    End Sub
    Friend Function GetPalette() As PaletteControls.PaletteControl
        Return _dropDown.GetPalette()
    End Function
    ''' <summary>
    ''' Handlers are removed first, so the palette cannot call back into a button that is being torn
    ''' down. The drop-down is disposed before the palette it supplied.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler _palette.CellSelected, AddressOf Palette_CellSelected
        RemoveHandler _palette.ValueChanged, AddressOf Palette_ValueChanged
        If (_dropDown IsNot Nothing) Then
            _dropDown.Dispose()
            _dropDown = Nothing
        End If
        If (_palette IsNot Nothing) Then
            _palette.Dispose()
            _palette = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Shared by ColorChosen and ColorHighlighted, so both carry the palette's row and column args.
    ''' </summary>
    Public Delegate Sub PaletteSelectionHandler(ByVal sender As Object, ByVal e As GridSelection.CellSelectedEventArgs)
End Class
End Namespace
