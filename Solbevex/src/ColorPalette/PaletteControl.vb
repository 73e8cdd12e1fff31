' Shows a palette as a grid of colour cells and reports which one the user picks. LoadPalette
' fills _colors for the chosen PaletteKind, and RecalculateLayout derives the row count, size and
' scroll range from it. FillItemRect maps an index to its cell for painting, invalidation and
' scrolling, and ItemIndexAt inverts it for the mouse. Hover and navigation keys move the
' selection through ChangeSelection, which raises SelectionChanged; a click, Enter or the colour
' dialog raises ColorSelected instead.
Imports System.ComponentModel
Imports ColorPalette.Events

Namespace ColorPalette
    <DesignTimeVisible(False)>
    Friend Class PaletteControl : Inherits ScrollableControl

        Friend Event ColorSelected As PaletteEventHandler
        Friend Event SelectionChanged As PaletteEventHandler

#Region " Properties "

        ''' <summary>
        ''' Each layout setter stores the value and calls RecalculateLayout, which does nothing
        ''' until the handle exists, so values set earlier take effect once OnCreateControl runs.
        ''' </summary>
        <Description("Indicates the height of each palette item in pixels."), DefaultValue(16)>
        Friend Property CellHeight As Integer
            Get
                Return Me._cellHeight
            End Get
            Set
                Me._cellHeight = Value
                Me.RecalculateLayout()
            End Set
        End Property
        Protected _cellHeight As Integer = 16

        <Description("Indicates the width of each palette item in pixels."), DefaultValue(16)>
        Friend Property CellWidth As Integer
            Get
                Return Me._cellWidth
            End Get
            Set
                Me._cellWidth = Value
                Me.RecalculateLayout()
            End Set
        End Property
        Protected _cellWidth As Integer = 16

        <Description("Determines the number of palette items per row."), DefaultValue(8)>
        Friend Property Columns As Integer
            Get
                Return Me._columns
            End Get
            Set
                Me._columns = Value
                Me.RecalculateLayout()
            End Set
        End Property
        Protected _columns As Integer = 8

        <Description("Specifies the control's initial palette."), DefaultValue(1)>
        Friend Property PaletteStyle As PaletteKind
            Get
                Return Me._paletteKind
            End Get
            Set
                Me._paletteKind = Value
                ' Before the handle exists the palette stays empty, and OnCreateControl loads it
                ' from the stored kind.
                If Me.IsHandleCreated Then
                    Me.LoadPalette()
                End If

                Me.RecalculateLayout()
            End Set
        End Property
        Protected _paletteKind As PaletteKind = PaletteKind.Standard

        <Description("Determines the distance between palette items in pixels."), DefaultValue(2)>
        Friend Property CellSpacing As Integer
            Get
                Return Me._cellSpacing
            End Get
            Set
                Me._cellSpacing = Value
                Me.RecalculateLayout()
            End Set
        End Property
        Protected _cellSpacing As Integer = 2

        ''' <summary>
        ''' Zero, or any count at or above the number of rows, shows every row with no scrolling; a
        ''' smaller positive count makes the grid scroll.
        ''' </summary>
        <Description("Indicates the maximum number of visible rows. Use 0 to display all rows."), DefaultValue(0)>
        Friend Property MaxVisibleRows As Integer
            Get
                Return Me._maxVisibleRows
            End Get
            Set
                Me._maxVisibleRows = Value
                Me.RecalculateLayout()
            End Set
        End Property
        Protected _maxVisibleRows As Integer = 0

        ''' <summary>
        ''' The palette in display order; an item's index fixes its cell, so after the list changes
        ''' RecalculateLayout is needed for the row count and size to follow.
        ''' </summary>
        <Browsable(False),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Friend _colors As List(Of Color) = New List(Of Color)()

        ''' <summary>
        ''' Getting returns Black when nothing is selected. Setting selects the first equal entry
        ''' without scrolling and leaves the selection alone when none matches; Color equality also
        ''' compares the named state, so FromArgb(0, 0, 0) doesn't match the named Black.
        ''' </summary>
        <Browsable(False),
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Friend Property SelectedColor As Color
            Get

                If Me._selectedIndex >= 0 AndAlso Me._selectedIndex < Me._colors.Count Then
                    Return Me._colors(Me._selectedIndex)
                End If
                Return Color.Black
            End Get
            Set
                For x As Integer = 0 To Me._colors.Count - 1
                    If Me._colors(x) = Value Then
                        Me.SetSelectedIndex(x)
                        Exit For
                    End If
                Next
            End Set
        End Property

#End Region

#Region " Private Fields "

        ''' <summary>
        ''' Set by RecalculateLayout when MaxVisibleRows hides rows; only then does keyboard
        ''' movement scroll the selected cell into view.
        ''' </summary>
        Private _scrollable As Boolean = False
        ''' <summary>
        ''' -1 means no selection; otherwise an index into _colors.
        ''' </summary>
        Private _selectedIndex As Integer = -1
        ''' <summary>
        ''' Rows needed for the palette, counting a partly filled last row; used for hit tests and
        ''' paging.
        ''' </summary>
        Private _rowCount As Integer

#End Region

#Region " Constructor "

        ''' <summary>
        ''' AutoSize lets RecalculateLayout fit the client size to the grid; double buffering avoids
        ''' flicker as hovering repaints cells.
        ''' </summary>
        Friend Sub New()
            Me.AutoScroll = True
            Me.AutoSize = True
            Me.DoubleBuffered = True
        End Sub

#End Region

#Region " Protected Methods "

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ' Load first, since the row count comes from the palette's size.
            Me.LoadPalette()
            Me.RecalculateLayout()
        End Sub

#End Region

#Region " Internal Methods "

        ''' <summary>
        ''' Columns must be above zero, as the colour count is divided by it. With 16 colours, 8
        ''' columns, 16-pixel cells and spacing 2, the width is 8 * 18 + 2 = 146 and 2 rows give a
        ''' height of 38.
        ''' </summary>
        Friend Sub RecalculateLayout()
            If Me.IsHandleCreated Then
                Dim clientSize As New Size() With {
                    .Width = Me.Columns * (Me.CellWidth + Me.CellSpacing) + Me.CellSpacing
                }
                Me._rowCount = Me._colors.Count \ Me.Columns
                If Me._colors.Count Mod Me.Columns <> 0 Then
                    Me._rowCount += 1
                End If
                clientSize.Height = Me._rowCount * (Me.CellHeight + Me.CellSpacing) + Me.CellSpacing

                Dim rowCount As Integer = Me.MaxVisibleRows
                ' With 125 colours at 8 columns there are 16 rows; MaxVisibleRows 4 keeps the full
                ' 290-pixel height as the scroll range, shows 290 - 12 * 18 = 74 pixels, and
                ' widens by the scroll bar.
                If rowCount > 0 AndAlso rowCount < Me._rowCount Then
                    Me._scrollable = True
                    Me.AutoScrollMinSize = New Size(clientSize.Width, clientSize.Height)
                    Me.AutoScrollPosition = New Point(0, 0)
                    Me.VerticalScroll.SmallChange = Me.CellHeight + Me.CellSpacing
                    clientSize.Height -= (Me._rowCount - rowCount) * (Me.CellHeight + Me.CellSpacing)
                    clientSize.Width += SystemInformation.VerticalScrollBarWidth
                Else
                    Me._scrollable = False
                    Me.AutoScrollMinSize = clientSize
                End If

                ' With AutoSize off the control keeps its size and only the scroll range changes.
                If Me.AutoSize Then
                    Me.SetClientSizeCore(clientSize.Width, clientSize.Height)
                End If

                Me.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Clears and refills the list, so a selected index now points into the new palette, or is
        ''' cleared when the new palette is shorter; callers follow up with RecalculateLayout to
        ''' resize the grid.
        ''' </summary>
        Protected Sub LoadPalette()
            Me._colors.Clear()
            Select Case Me.PaletteStyle
                Case PaletteKind.Standard
                    Me._colors.AddRange({
                        Color.Black,
                        Color.Navy,
                        Color.Green,
                        Color.Teal,
                        Color.Maroon,
                        Color.Purple,
                        Color.Olive,
                        Color.Gray,
                        Color.Silver,
                        Color.Blue,
                        Color.Lime,
                        Color.Aqua,
                        Color.Red,
                        Color.Fuchsia,
                        Color.Yellow,
                        Color.White
                    })
                ' Web palettes hold 125, 729 and 4913 colours for steps 64, 32 and 16.
                Case PaletteKind.WebColors64
                    Me.AddWebColors(64)
                Case PaletteKind.WebColors32
                    Me.AddWebColors(32)
                Case PaletteKind.WebColors16
                    Me.AddWebColors(16)
                Case PaletteKind.GrayScale
                    ' Sixteen grays from black to white.
                    For level As Integer = 0 To 255 Step 17
                        Me._colors.Add(Color.FromArgb(level, level, level))
                    Next
                Case PaletteKind.Foreground
                    ' The text and highlight colours: the web colours at step 64, which the
                    ' drop-down scrolls within its visible rows.
                    Me.AddWebColors(64)
            End Select
            If Me._selectedIndex >= Me._colors.Count Then Me._selectedIndex = -1
        End Sub

        ''' <summary>
        ''' Builds an RGB cube, stepping each channel from 0 by distance and pulling 256 down to 255
        ''' so full intensity is included. At distance 64 each channel takes 0, 64, 128, 192, 255,
        ''' giving 5 * 5 * 5 = 125 colours with blue varying fastest; after 255, Next passes 256 and
        ''' the loop ends.
        ''' </summary>
        Protected Sub AddWebColors(ByVal distance As Integer)
            For red As Integer = 0 To 256 Step distance
                If red = 256 Then
                    red -= 1
                End If
                For green As Integer = 0 To 256 Step distance
                    If green = 256 Then
                        green -= 1
                    End If
                    For blue As Integer = 0 To 256 Step distance
                        If blue = 256 Then
                            blue -= 1
                        End If
                        Me._colors.Add(Color.FromArgb(red, green, blue))
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' The dialog opens on the current selection; its result is only reported through
        ''' ColorSelected, changing neither the palette nor the selection.
        ''' </summary>
        Friend Sub ShowColorDialog()
            Dim Dialog As New ColorDialog() With {
                .Color = Me.SelectedColor,
                .FullOpen = True
            }
            If Dialog.ShowDialog() = DialogResult.OK Then
                Me.RaiseColorSelected(Dialog.Color)
            End If
        End Sub

#End Region

#Region " Protected Event Overrides "

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            ' Cursor.Position is in screen coordinates, which ItemIndexAt converts. Hover selects
            ' without scrolling, and a pointer off the grid keeps the last selection.
            Dim itemIdx As Integer = Me.ItemIndexAt(Cursor.Position)
            If itemIdx >= 0 Then
                Me.SetSelectedIndex(itemIdx)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            ' Reports the cell under the pointer as chosen, whether or not it is selected.
            Dim itemIdx As Integer = Me.ItemIndexAt(Cursor.Position)
            If itemIdx >= 0 Then
                Me.RaiseColorSelected(Me._colors(itemIdx))
            End If
        End Sub

        ''' <summary>
        ''' Handles navigation keys itself and returns True so they go no further; keyData includes
        ''' modifiers, so Shift+Down and the like fall to the base class. With nothing selected,
        ''' Down, Right and PageDown start at the first cell and Up, Left and PageUp at the last.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean

            Dim itemIdx As Integer = Me._selectedIndex

            Select Case keyData
                ' Enter leaves itemIdx unchanged, so the ChangeSelection call below returns at
                ' once.
                Case Keys.Enter : If Me._selectedIndex >= 0 Then Me.CommitSelected()

                ' Vertical moves stop at the edges: with 16 colours in 8 columns, Down from index
                ' 10 would reach 18, so it stays at 10.
                Case Keys.Down : If itemIdx = -1 Then itemIdx = 0 _
                      Else If itemIdx + Me.Columns < Me._colors.Count Then _
                      itemIdx += Me.Columns

                Case Keys.Up : If itemIdx = -1 Then itemIdx = Me._colors.Count - 1 _
                      Else If itemIdx - Me.Columns >= 0 Then _
                      itemIdx -= Me.Columns

                Case Keys.Right : If itemIdx = -1 Then itemIdx = 0 _
                      Else If itemIdx < Me._colors.Count - 1 Then _
                      itemIdx += 1

                Case Keys.Left : If itemIdx = -1 Then itemIdx = Me._colors.Count - 1 _
                      Else If itemIdx > 0 Then _
                      itemIdx -= 1

                Case Keys.PageUp
                    If itemIdx = -1 Then
                        itemIdx = Me._colors.Count - 1
                    Else
                        ' A page is MaxVisibleRows rows, or all rows when that is 0, clamped to
                        ' the list: with 8 columns and 4 visible rows, PageDown from index 3 goes
                        ' to 35.
                        Dim r As Integer = If(Me._maxVisibleRows <> 0, Me._maxVisibleRows, Me._rowCount)
                        itemIdx = Math.Max(0, itemIdx - Me.Columns * r)
                    End If

                Case Keys.PageDown
                    If itemIdx = -1 Then
                        itemIdx = 0
                    Else
                        Dim r As Integer = If(Me._maxVisibleRows <> 0, Me._maxVisibleRows, Me._rowCount)
                        itemIdx = Math.Min(Me._colors.Count - 1, itemIdx + (Me.Columns * r))
                    End If

                Case Keys.Home : itemIdx = 0
                Case Keys.End : itemIdx = Me._colors.Count - 1

                Case Else : Return MyBase.ProcessCmdKey(msg, keyData)
            End Select

            ' Key moves scroll the new cell into view, unlike hover.
            Me.ChangeSelection(itemIdx, True)
            Return True
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            ' One rectangle is reused through the ByRef FillItemRect, and cells outside the clip
            ' area are skipped.
            Dim r As Rectangle = New Rectangle()
            For i As Integer = 0 To Me._colors.Count - 1
                Me.FillItemRect(i, r)
                If e.ClipRectangle.IntersectsWith(r) Then
                    ' DrawRectangle covers one pixel more than its size, so shrinking keeps the
                    ' outline inside the cell.
                    r.Width -= 1
                    r.Height -= 1
                    Using sb As SolidBrush = New SolidBrush(Me._colors(i))
                        e.Graphics.FillRectangle(sb, r)
                    End Using
                    If i = Me._selectedIndex Then
                        e.Graphics.DrawRectangle(Pens.Red, r)
                        r.Inflate(-1, -1)
                        e.Graphics.DrawRectangle(Pens.White, r)
                    Else
                        e.Graphics.DrawRectangle(Pens.Gray, r)
                    End If
                End If
            Next
            MyBase.OnPaint(e)
        End Sub

#End Region

#Region " Protected Methods "

        ''' <summary>
        ''' Callers check for a selection first, since SelectedColor falls back to Black.
        ''' </summary>
        Protected Sub CommitSelected()
            Me.RaiseColorSelected(Me.SelectedColor)
        End Sub

        Protected Sub RaiseColorSelected(ByVal color As Color)
            Dim args As New ColorEventArgs()
            args.SetColor(color)
            RaiseEvent ColorSelected(Me, args)
        End Sub

        Protected Sub SetSelectedIndex(ByVal index As Integer)
            Me.ChangeSelection(index, False)
        End Sub

        Protected Sub ChangeSelection(ByVal index As Integer, ByVal scrollToView As Boolean)
            ' Returning on an unchanged index keeps mouse moves within one cell from repainting or
            ' raising SelectionChanged again.
            If index = Me._selectedIndex Then Return

            If Me._selectedIndex >= 0 Then Me.Invalidate(Me.GetItemRect(Me._selectedIndex))
            If index >= 0 Then
                Dim rect As Rectangle = Me.GetItemRect(index)
                Me.Invalidate(rect)
                ' Rectangles are in client coordinates shifted by the scroll; AutoScrollPosition
                ' reads as a negative offset but is set with a positive one, hence the sign
                ' change.
                If Me._scrollable AndAlso scrollToView Then
                    If rect.Top < 0 Then
                        ' Scrolls up so the cell's top sits one spacing below the edge: at scroll
                        ' 50 with the top at -10, the position becomes 50 - 10 - 2 = 38.
                        Dim p As Point = New Point(0, -Me.AutoScrollPosition.Y)
                        p.Y += rect.Top - Me.CellSpacing
                        Me.AutoScrollPosition = p
                    ElseIf rect.Bottom >= Me.ClientRectangle.Bottom Then
                        Dim p As Point = New Point(0, -Me.AutoScrollPosition.Y)
                        p.Y += rect.Bottom - Me.ClientRectangle.Bottom + Me.CellSpacing
                        Me.AutoScrollPosition = p
                    End If
                End If
            End If

            Me._selectedIndex = index
            ' Clearing the selection to -1 raises no event.
            If Me._selectedIndex >= 0 Then
                Dim args As New ColorEventArgs()
                args.SetColor(Me._colors(Me._selectedIndex))
                RaiseEvent SelectionChanged(Me, args)
            End If
        End Sub

        Protected Function GetItemRect(ByVal index As Integer) As Rectangle
            Dim r As Rectangle = New Rectangle()
            Me.FillItemRect(index, r)
            Return r
        End Function

        ''' <summary>
        ''' With 8 columns, 16-pixel cells and spacing 2, index 10 lies in row 1, column 2, at X = 2
        ''' + 2 * 18 = 38 and Y = 2 + 18 = 20.
        ''' </summary>
        Protected Sub FillItemRect(ByVal itemIndex As Integer, ByRef r As Rectangle)
            Dim row As Integer = itemIndex \ Me.Columns
            Dim col As Integer = itemIndex Mod Me.Columns
            r.X = Me.CellSpacing + col * (Me.CellWidth + Me.CellSpacing)
            r.Y = Me.CellSpacing + row * (Me.CellHeight + Me.CellSpacing)
            r.Width = Me.CellWidth
            r.Height = Me.CellHeight
            ' AutoScrollPosition.Y is zero or negative, moving the cell up by the amount scrolled.
            r.Offset(0, Me.AutoScrollPosition.Y)
        End Sub

        ''' <summary>
        ''' Takes a screen point and returns the index of the cell under it, or -1.
        ''' </summary>
        Protected Function ItemIndexAt(ByVal p As Point) As Integer
            p = Me.PointToClient(p)
            If Me.ClientRectangle.Contains(p) Then
                ' Undoes the scroll offset, the reverse of FillItemRect.
                p.Offset(0, Me.AutoScrollPosition.Y * -1)
                ' Each cell owns the spacing to its right and below, so only the leading margin
                ' misses: with the settings above, X 55 gives (55 - 2) \ 18 = column 2.
                Dim x As Integer = p.X - Me.CellSpacing
                Dim w As Integer = Me.CellWidth + Me.CellSpacing
                Dim y As Integer = p.Y - Me.CellSpacing
                Dim h As Integer = Me.CellHeight + Me.CellSpacing
                If (x >= 0 AndAlso x \ w < Me.Columns) AndAlso (y >= 0 AndAlso y \ h < Me._rowCount) Then
                    x \= w
                    If x < Me.Columns Then
                        Dim index As Integer = ((y \ h) * Me.Columns) + x
                        ' A point in the last row's empty cells passes the row test but lies past
                        ' the end of the list.
                        If index >= 0 AndAlso index < Me._colors.Count Then Return index
                    End If
                End If
            End If
            Return -1
        End Function

#End Region

        ''' <summary>
        ''' Handler signature for both events, passing the colour and its hex text.
        ''' </summary>
        Friend Delegate Sub PaletteEventHandler(sender As Object, e As ColorEventArgs)

    End Class
End Namespace
