Imports Solbevex

' The dialogs as the control and the example program use them.
Public Class DialogTests

    <Fact>
    Public Sub TablePropertiesBuildsANewTableFromItsFields()
        Using dialog As New frmTableProperties("")
            dialog.Show()
            ' No TableObject is set, so OK builds markup for a new table: one TR per row and one
            ' TD per column. Here that is two rows of three empty cells, with the width written as
            ' the number followed by its unit.
            dialog.nupTableRows.Value = 2
            dialog.nupTableCols.Value = 3
            dialog.txtTableBorderWidth.Text = "1"
            dialog.txtTableWidth.Text = "50"
            dialog.cboTableWidthUnits.Text = "%"
            dialog.cmdOK.PerformClick()
            Assert.False(dialog.UserCancelled)
            Assert.Equal("<TABLE width=50% border=1><TR><TD></TD><TD></TD><TD></TD></TR><TR><TD></TD><TD></TD><TD></TD></TR></TABLE>", dialog.TableHTML)
        End Using
    End Sub

    <Fact>
    Public Sub TablePropertiesWritesAnExistingTablesAttributesAndRemovesEmptyOnes()
        Dim table As New FakeTable()
        table.width = "80%"
        table.border = "1"
        table.style.cssText = "color: red"
        Using dialog As New frmTableProperties("")
            ' TableObject is set before Show, so the fields are filled from the element when the
            ' dialog opens. The row counter is disabled because an existing table is edited in
            ' place.
            dialog.TableObject = table
            dialog.Show()
            Assert.Equal("80%", dialog.txtTableWidth.Text)
            Assert.Equal("color: red", dialog.txtTableCSSRules.Text)
            Assert.False(dialog.nupTableRows.Enabled)
            dialog.txtTableWidth.Text = "100"
            dialog.cboTableWidthUnits.Text = "%"
            dialog.txtTableBorderWidth.Text = ""
            dialog.txtTableCSSRules.Text = "color: blue"
            ' For an existing table, OK writes the fields back onto the element and returns no
            ' markup. Width becomes "100" plus "%". The cleared border is removed through
            ' removeattribute rather than being set to an empty value.
            dialog.cmdOK.PerformClick()
            Assert.Null(dialog.TableHTML)
        End Using
        ' The element outlives the disposed dialog, so these checks show that the changes were
        ' written at OK time.
        Assert.Equal("100%", table.width)
        Assert.Equal("color: blue", table.style.cssText)
        Assert.Contains("border", table.Removed)
    End Sub

    ' The attributes a table element offers the dialog, late bound as the engine's element is.
    Public Class FakeTable
        ''' <summary>
        ''' The field names must match the attribute names the dialog asks for, because getattribute
        ''' finds each one by name at run time.
        ''' </summary>
        Public ID, width, cellSpacing, cellPadding, border, bordercolor, bgcolor As String
        Public Removed As New List(Of String)
        Public style As New FakeStyle()
        Public Function getattribute(ByVal name As String) As String
            ' CallByName reads the public field with the given name, so getattribute("width")
            ' returns width. A name with no matching field fails at run time.
            Return CStr(CallByName(Me, name, CallType.Get))
        End Function
        Public Sub removeattribute(ByVal name As String)
            ' Removal only records the name. The field keeps its old value, which is why the test
            ' checks Removed rather than border.
            Removed.Add(name)
        End Sub
    End Class

    Public Class FakeStyle
        ''' <summary>
        ''' cssText is the style text the dialog shows in its CSS rules box and writes back from it.
        ''' </summary>
        Public cssText As String
    End Class

    <Fact>
    Public Sub HyperlinkDialogComposesTheLinkAndEnablesOkOnlyForAnAddressThatParses()
        Using dialog As New HyperlinkDialogs.HyperlinkDialog("")
            dialog.Show()
            ' The sample label shows the chosen protocol followed by the address. OK is enabled
            ' only while that combination parses, so an empty address, or "not an address" under
            ' mailto:, disables it.
            dialog.cboProtocol.SelectedItem = "http://"
            dialog.TextBox1.Text = ""
            Assert.False(dialog.cmdOK.Enabled)
            dialog.TextBox1.Text = "example.org/page.htm"
            Assert.True(dialog.cmdOK.Enabled)
            Assert.Equal("http://example.org/page.htm", dialog.lblSample.Text)
            dialog.cboProtocol.SelectedItem = "mailto:"
            dialog.TextBox1.Text = "not an address"
            Assert.False(dialog.cmdOK.Enabled)
            dialog.TextBox1.Text = "me@example.org"
            dialog.cmdOK.PerformClick()
            ' OK() reports that the dialog was closed with OK rather than cancelled.
            Assert.True(dialog.OK())
        End Using
    End Sub

    <Fact>
    Public Sub ImagePropertiesKeepsProportionsOnlyWhenBothSizesAreKnown()
        Using dialog As New frmImgProperties("")
            ' Both sizes are set before Show, so the dialog opens knowing them and with
            ' proportions constrained. Leaving height at 150 scales the width by 150/100: 200 ×
            ' 1.5 = 300.
            dialog.txtHeight.Text = "100"
            dialog.txtWidth.Text = "200"
            dialog.Show()
            dialog.txtHeight.Text = "150"
            Raise(dialog.txtHeight, "OnLeave", EventArgs.Empty)
            Assert.Equal("300", dialog.txtWidth.Text)
        End Using
        Using dialog As New frmImgProperties("")
            dialog.Show()
            ' Without a starting size, constraint is off and leaving the height box leaves the
            ' width empty.
            Assert.False(dialog.chkConstrainProportions.Checked)
            dialog.txtHeight.Text = "150"
            Raise(dialog.txtHeight, "OnLeave", EventArgs.Empty)
            Assert.Equal("", dialog.txtWidth.Text)
            dialog.cmdCancel.PerformClick()
            Assert.True(dialog.UserCancelled)
        End Using
    End Sub

    <Fact>
    Public Sub AnInsertedImageIsCopiedIntoTheStorageFolderAndRenamedOnAClash()
        ' A GUID-named folder keeps each run's files apart. The storage folder sits beside it
        ' under the same name.
        Dim source = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim store = source & "_store"
        IO.Directory.CreateDirectory(source)
        IO.Directory.CreateDirectory(store)
        Dim picture = IO.Path.Combine(source, "photo.png")
        IO.File.WriteAllBytes(picture, {1, 2, 3})
        Using editor As New HTMLEditControl()
            Dim errors As New List(Of String)
            AddHandler editor.OperationError, Sub(s, e) errors.Add(e.ErrorDescription)
            editor.ImageStorageLocation = store
            ' The first insert copies photo.png into the store. The second finds that name taken,
            ' so it copies the file under a name starting photo_LinkedSame with the same extension
            ' and raises OperationError with the description "FileExists".
            editor.Insert_Image(picture)
            editor.Insert_Image(picture)
            Assert.True(IO.File.Exists(IO.Path.Combine(store, "photo.png")))
            Assert.Single(IO.Directory.GetFiles(store, "photo_LinkedSame*.png"))
            Assert.Contains("FileExists", errors)
            ' A relative address goes in as given; here only the missing engine stops it.
            errors.Clear()
            ' A relative address is not copied: the store still holds exactly the two earlier
            ' files, and no error mentions "relative".
            editor.Insert_Image("pictures/photo.png")
            Assert.DoesNotContain("relative", String.Join(vbLf, errors))
            Assert.Equal(2, IO.Directory.GetFiles(store).Length)
        End Using
        IO.Directory.Delete(source, True)
        IO.Directory.Delete(store, True)
    End Sub

    <Fact>
    Public Sub SpellingPlaceholdersNeverBecomeTheReplacement()
        Using dialog As New SpellCheckUi.SpellCheckDialog()
            dialog.txtSpellingError.Text = "cta"
            dialog.lstSpellingSuggestions.Items.AddRange({"cat", "act", "<<More>>"})
            dialog.Show()
            ' Selecting the "<<More>>" entry at index 2 does not put it in the replacement box,
            ' which keeps "cat". Change still reports a change afterwards.
            dialog.lstSpellingSuggestions.SelectedIndex = 2
            Assert.Equal("cat", dialog.txtSpellingError.Text)
            dialog.cmdChange.PerformClick()
            Assert.True(dialog.Change)
        End Using
    End Sub

    <Fact>
    Public Sub ActivationRejectsAMissingEmailAndAnInvalidKey()
        Using form As New Activation.ActivationForm()
            form.Show()
            form.txtEmail.Text = ""
            form.txtKey.Text = "ABCDE-FGHIJ-KLMNO"
            ' What leaving each box does.
            Raise(form.txtEmail, "OnValidating", New ComponentModel.CancelEventArgs())
            Raise(form.txtKey, "OnValidating", New ComponentModel.CancelEventArgs())
            Assert.NotEqual("", form.ErrorProvider1.GetError(form.txtEmail))
            Assert.Equal("Invalid activation key", form.ErrorProvider1.GetError(form.txtKey))
            form.txtEmail.Text = "me@example.org"
            Raise(form.txtEmail, "OnValidating", New ComponentModel.CancelEventArgs())
            ' Validating again with a valid address clears that box's error back to an empty
            ' string.
            Assert.Equal("", form.ErrorProvider1.GetError(form.txtEmail))
        End Using
    End Sub

End Class
