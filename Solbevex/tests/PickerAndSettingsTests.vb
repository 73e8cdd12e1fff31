Imports System.Reflection
Imports Solbevex

' The host's settings (language file, hidden buttons) and the colour and table pickers.
Public Class PickerAndSettingsTests

    <Fact>
    Public Sub ALanguageFileRenamesTheToolbarTheMenusTheShowCodeButtonAndTheDialogs()
        Dim path = IO.Path.GetTempFileName()
        ' Each FORM section names a form or menu, and each c element names a control with its
        ' caption and, optionally, its tooltip.
        IO.File.WriteAllText(path, "<LANGUAGE>" &
            "<FORM name=""HTMLEditControl""><c name=""tsbBold"" caption=""Fett"" tooltip=""Fett setzen""/><c name=""tsbShowCode"" caption=""Quelltext"" tooltip=""Quelltext zeigen""/></FORM>" &
            "<FORM name=""ContextMenuStrip""><c name=""ContextWYSIWYGCut"" caption=""Ausschneiden""/><c name=""DeleteTagToolStripMenuItem"" caption=""Tag entfernen""/></FORM>" &
            "<FORM name=""frmTableProperties""><c name=""cmdOK"" caption=""Übernehmen""/></FORM></LANGUAGE>")
        Using editor As New HTMLEditControl()
            Dim errors As New List(Of String)
            AddHandler editor.ConfigurationError, Sub(s, e) errors.Add(e.ErrorDescription)
            ' Setting LanguageFile applies the captions at once. Any problem is raised as
            ' ConfigurationError, and none is expected here.
            editor.LanguageFile = path
            Assert.True(errors.Count = 0, String.Join(vbLf, errors))
            Assert.Equal("Fett", editor.tsbBold.Text)
            Assert.Equal("Fett setzen", editor.tsbBold.ToolTipText)
            Assert.Equal("Quelltext", editor.tsbShowCode.Text)
            Assert.Equal("Ausschneiden", editor.ContextWYSIWYGCut.Text)
            Assert.Equal("Tag entfernen", editor.DeleteTagToolStripMenuItem.Text)
            ' The dialog takes the same file path and reads its own FORM section from it.
            Using dialog As New frmTableProperties(editor.LanguageFile)
                Assert.Equal("Übernehmen", dialog.cmdOK.Text)
            End Using
            ' A path with no file behind it is reported through ConfigurationError rather than
            ' thrown.
            editor.LanguageFile = path & ".missing"
            Assert.NotEmpty(errors)
        End Using
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub HiddenButtonsHidesTheNamedButtonAndReportsAnUnknownName()
        Using form As New Form(), editor As New HTMLEditControl()
            form.Controls.Add(editor)
            form.Show()
            Dim errors As New List(Of String)
            AddHandler editor.ConfigurationError, Sub(s, e) errors.Add(e.ErrorDescription)
            ' HiddenButtons takes a button name. Setting a new value shows the previously hidden
            ' button again, and an unknown name yields exactly one error.
            editor.HiddenButtons = "tsbBold"
            Assert.False(editor.tsbBold.Visible)
            Assert.True(editor.tsbItalic.Visible)
            Assert.Empty(errors)
            editor.HiddenButtons = "tsbNone"
            Assert.True(editor.tsbBold.Visible)
            Assert.Single(errors)
        End Using
    End Sub

    <Fact>
    Public Sub AColourPickClosesTheDropDownAndReachesTheEditorAndAPaletteSwitchClearsIt()
        Using form As New Form(), editor As New HTMLEditControl()
            form.Controls.Add(editor)
            form.Show()
            editor.tsbForeColor.ShowDropDown()
            Dim grid = editor.tsbForeColor.GetPaletteGrid()
            ' DoEvents lets the dropped-down grid lay out before cell positions are worked out
            ' from its sizes.
            Application.DoEvents()
            Dim picked As New List(Of Color)
            AddHandler editor.tsbForeColor.DropDown.Closed, Sub(s, e) picked.Add(editor.tsbForeColor.SelectedColor)
            ' The fifth cell of the third row: web colour 2 * 8 + 4, selected as the pointer reaches it.
            Cursor.Position = grid.PointToScreen(New Point(grid.CellSpacing + 4 * (grid.CellWidth + grid.CellSpacing) + 3, grid.CellSpacing + 2 * (grid.CellHeight + grid.CellSpacing) + 3))
            ' The event's own coordinates are zero, so the selection follows Cursor.Position, set
            ' above.
            Raise(grid, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
            ' The colour then goes to the engine, which Mono doesn't have.
            Dim engine = Assert.Throws(Of TargetInvocationException)(Sub() Raise(grid, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Contains("OnForeColorChanged", engine.InnerException.StackTrace)
            ' The drop-down closes and SelectedColor is set before the engine call throws, so
            ' Closed saw green exactly once.
            Assert.Equal({Color.FromArgb(0, 255, 0)}, picked)
            Assert.Equal(Color.FromArgb(0, 255, 0), editor.tsbForeColor.SelectedColor)
            Assert.False(editor.tsbForeColor.DropDown.Visible)
            ' A host's switch to the sixteen standard colours clears the selected cell beyond
            ' them, so Left from no selection goes to the last one.
            editor.tsbForeColor.InitialPalette = Palettes.PaletteKind.Standard
            ' ProcessCmdKey is protected, so the Left key is passed to it by reflection with an
            ' empty message.
            GetType(ColorPalette.PaletteControl).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New Message(), Keys.Left})
            Assert.Equal(Color.White, grid.SelectedColor)
        End Using
    End Sub

    <Fact>
    Public Sub TheFontBoxOffersTheInstalledFontsUntilTheHostSetsItsList()
        Using editor As New HTMLEditControl()
            ' Until the host sets a list, the box holds the installed families in
            ' FontFamily.Families order.
            Assert.Equal(FontFamily.Families.Select(Function(family) family.Name), editor.FontToolStripComboBox.Items.Cast(Of String)())
            Assert.NotEmpty(editor.FontsList)
            editor.FontsList = {"Arial", "Verdana"}
            Assert.Equal({"Arial", "Verdana"}, editor.FontsList)
            ' Setting Nothing leaves the previous list in place.
            editor.FontsList = Nothing
            Assert.Equal({"Arial", "Verdana"}, editor.FontsList)
        End Using
    End Sub

    <Fact>
    Public Sub TheTableGridReportsRowsAndColumnsTheRightWayRound()
        Using form As New Form(), editor As New HTMLEditControl()
            form.Controls.Add(editor)
            form.Show()
            Dim grid = editor.TableOptionsToolStripMenuItem.GetPalette()
            editor.TableOptionsToolStripMenuItem.ShowDropDown()
            Application.DoEvents()
            ' Over the third column of the second row.
            Dim pointer As New Point(2 + 2 * (grid.ItemWidth + grid.ItemSpacing) + 3, 2 + (grid.ItemHeight + grid.ItemSpacing) + 3)
            Dim highlighted As New List(Of String)
            AddHandler editor.TableOptionsToolStripMenuItem.ColorHighlighted, Sub(s, e) highlighted.Add(e.Row & " x " & e.Column)
            Raise(grid, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pointer.X, pointer.Y, 0))
            ' Painting into an offscreen bitmap runs the grid's paint path without a screen. The
            ' last report after both the move and the paint is checked.
            Using canvas As New Bitmap(grid.Width, grid.Height), g = Graphics.FromImage(canvas)
                Raise(grid, "OnPaint", New PaintEventArgs(g, grid.ClientRectangle))
            End Using
            Assert.Equal("2 x 3", highlighted.Last())
            ' The pick reaches InsertTable, whose document Mono doesn't have.
            Dim engine = Assert.Throws(Of TargetInvocationException)(Sub() Raise(grid, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, pointer.X, pointer.Y, 0)))
            Assert.Contains("InsertTable", engine.InnerException.StackTrace)
            ' The row and column are stored before InsertTable throws, so they are kept.
            Assert.Equal(2, editor.TableOptionsToolStripMenuItem.SelectedRow)
            Assert.Equal(3, editor.TableOptionsToolStripMenuItem.SelectedColumn)
        End Using
    End Sub

End Class
