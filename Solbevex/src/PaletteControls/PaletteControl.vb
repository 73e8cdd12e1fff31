' Draws a grid of outlined cells across the control, with a 20-pixel label strip along the bottom
' naming the cell under the pointer. Mouse moves store the pointer position and repaint. The paint
' pass works out the highlighted cell, stores its one-based row and column, updates the label, and
' raises ValueChanged when that cell changes. A click raises CellSelected with the stored cell and
' then clears it to zero, so painting and mouse handling share the selection fields.
Imports System.ComponentModel
Imports GridSelection

Namespace PaletteControls
<System.ComponentModel.DesignTimeVisible(False)> _
Friend Class PaletteControl
    Inherits System.Windows.Forms.Control

#Region "-     Variables     -"
    'Public event Delegate
    Public Delegate Sub CellSelectedHandler(ByVal sender As Object, ByVal e As GridSelection.CellSelectedEventArgs)
    Public Event CellSelected As CellSelectedHandler
    Public Event ValueChanged As CellSelectedHandler

    'Private Variables
    Private mItemHeight As Integer
    Private mItemWidth As Integer
    Private mItemSpacing As Integer
    Private mSelectedRow As Integer
    Private mSelectedCol As Integer
    Private mMoveloc As System.Drawing.Point
    Private mLabel As Label
#End Region

#Region "-     Properties     -"
    <Description("Indicates the height of each palette item in pixels."), _
     DefaultValue(16)> _
    Public Property ItemHeight() As Integer
        Set(ByVal value As Integer)
            mItemHeight = value
            Me.CalculateLayout()
        End Set
        Get
            Return mItemHeight
        End Get
    End Property

    <DefaultValue(16), _
     Description("Indicates the width of each palette item in pixels.")> _
    Public Property ItemWidth() As Integer
        Set(ByVal value As Integer)
            mItemWidth = value
            Me.CalculateLayout()
        End Set
        Get
            Return mItemWidth
        End Get
    End Property

    <Description("Determines the distance between palette items in pixels."), _
     DefaultValue(2)> _
    Public Property ItemSpacing() As Integer
        Set(ByVal value As Integer)
            mItemSpacing = value
            Me.CalculateLayout()
        End Set
        Get
            Return mItemSpacing
        End Get
    End Property
#End Region

#Region "-     Methods     -"

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        mItemHeight = 16
        mItemWidth = 16
        mItemSpacing = 2
        mSelectedRow = 0 ' Selected Row
        mSelectedCol = 0 ' Selected Col
        mMoveloc = New Point(0, 0)
        Me.AutoSize = True
        Me.DoubleBuffered = True
    End Sub

#End Region

#Region " Event Handlers "

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' Create and initialize a Label.
        mLabel = New Label
        With mLabel
            ' The label covers the bottom 20 pixels at full width, and OnPaint skips any cell that
            ' overlaps it.
            .Top = Me.Height - 20
            .Height = 20
            .Width = Me.Width
            .Visible = True
            .Padding = New Padding(5, 0, 0, 0)
            .TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        End With
        Me.Controls.Add(mLabel)
        CalculateLayout()
    End Sub

    Private Sub CalculateLayout()
        ' Before the handle exists there is nothing to repaint, so setters used during
        ' initialization do nothing here.
        If Me.IsHandleCreated Then
            Me.Invalidate()
        End If
    End Sub

#End Region

#Region " Visual Methods "

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim r As Rectangle = New Rectangle
        Dim r3 As Rectangle
        Dim CRow As Integer
        Dim CCol As Integer
        Dim lastRow As Integer = mSelectedRow, lastCol As Integer = mSelectedCol
        ' Cells that intersect this rectangle are highlighted; it starts at the clip origin and is
        ' sized by the pointer coordinates, so a full repaint spans from the top-left corner to
        ' the pointer.
        r3 = New Rectangle(e.ClipRectangle.X, e.ClipRectangle.Y, mMoveloc.X, mMoveloc.Y)

        ' The bounds round the cell count, and the inclusive loop can add an extra cell; the clip
        ' test below drops cells outside the repaint area.
        For CCol = 0 To CInt(Me.Width / (mItemWidth + mItemSpacing))
            For CRow = 0 To CInt(Me.Height / (mItemHeight + mItemSpacing))
                GetCellBounds(CCol, CRow, r)

                If e.ClipRectangle.IntersectsWith(r) And Not r.IntersectsWith(New Rectangle(mLabel.Location, mLabel.Size)) Then
                    ' Shrinking by one keeps the outline inside the cell, since DrawRectangle
                    ' draws one pixel beyond the width and height.
                    r.Width = r.Width - 1
                    r.Height = r.Height - 1
                    If r.IntersectsWith(r3) Then
                        e.Graphics.DrawRectangle(Pens.Red, r)
                        ' Each highlighted cell overwrites these, so the last one in
                        ' column-then-row order wins: with defaults and the pointer at (40, 30),
                        ' column 2 starts at x 38 and row 1 at y 20, giving Row 2 and Column 3.
                        mSelectedRow = CRow + 1
                        mSelectedCol = CCol + 1
                        mLabel.Text = "Cell Reference: " + mSelectedRow.ToString() + " x " + mSelectedCol.ToString()

                    Else
                        e.Graphics.DrawRectangle(Pens.Gray, r)
                    End If
                End If
            Next 'CRow 
        Next 'CCol 
        ' A new cell under the pointer is announced as the highlighted value.
        If mSelectedRow <> lastRow Or mSelectedCol <> lastCol Then RaiseEvent ValueChanged(Me, New CellSelectedEventArgs With {.Row = mSelectedRow, .Column = mSelectedCol})
        MyBase.OnPaint(e)
    End Sub

    '
    ' This method calculates the rectangle area for one item in the grid
    '
    Protected Sub GetCellBounds(ByVal Col As Integer, ByVal Row As Integer, ByRef ItemRect As Rectangle)
        ' Cells sit one pitch (size plus spacing) apart, with a margin the width of the spacing at
        ' the left and top; at defaults column 2 starts at 2 + 2 * 18 = 38.
        ItemRect.X = Me.ItemSpacing + Col * (mItemWidth + mItemSpacing)
        ItemRect.Y = Me.ItemSpacing + Row * (mItemHeight + mItemSpacing)
        ItemRect.Width = mItemWidth
        ItemRect.Height = mItemHeight
    End Sub

#End Region

#Region " Event Methods "

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        mMoveloc = e.Location
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Me.OnCellSelected(e.Location)
    End Sub

    Protected Sub OnCellSelected(ByVal MousePos As Point)
        ' The reported cell is whatever the last paint stored, not a hit test of MousePos.
        RaiseEvent CellSelected(Me, New CellSelectedEventArgs With {.Row = mSelectedRow, .Column = mSelectedCol})
        ' After this reset, the next paint after a pointer move sees a change from zero and raises
        ' ValueChanged again.
        mMoveloc = New Point(0, 0)
        mSelectedRow = 0
        mSelectedCol = 0
    End Sub

    Private Sub Control_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Control has been resized to update Label width and position.
        If mLabel IsNot Nothing Then
            With mLabel
                .Top = Me.Height - 20
                .Height = 20
                .Width = Me.Width
                .Visible = True
                .Padding = New Padding(5, 0, 0, 0)
                .TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            End With
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
