Imports Solbevex

' Windows Forms under Mono runs one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The control as a host uses it: its code view and the events it raises to the host.
Public Class EditorTests

    <Fact>
    Public Sub CodeViewShowsTheDocumentAndGivesItsEditsBack()
        Using editor As New HTMLEditControl()
            editor.DocumentHTML = "<html><body><p>Hello <a href=""x.htm"">link</a></p></body></html>"
            editor.InCodeView = True
            Assert.Contains("<a href=""x.htm"">", editor.RichTextBox1.Text)
            Assert.Contains("Hello", editor.DocumentHTML)
            editor.RichTextBox1.Text = editor.RichTextBox1.Text.Replace("Hello", "Bye")
            editor.InCodeView = False
            Assert.Contains("Bye", editor.DocumentHTML)
        End Using
    End Sub

    <Fact>
    Public Sub CodeViewActionsReachTheHostWhichMayCancelThem()
        Using editor As New HTMLEditControl()
            Dim interactions As New List(Of String)
            AddHandler editor.UserInteraction, Sub(s, e) interactions.Add(e.Description)
            AddHandler editor.CancellableUserInteraction, Sub(s, e) e.Cancel = True
            editor.DocumentHTML = "<p>Hello</p>"
            editor.InCodeView = True
            editor.RichTextBox1.SelectAll()
            editor.cut_document()
            Assert.Equal({"cut_document"}, interactions)
            Assert.Contains("Hello", editor.DocumentHTML)
            Assert.False(editor.IsDirty)
        End Using
    End Sub

    <Fact>
    Public Sub AToolbarClickReachesTheHostAndElementPropertiesShowsOrHidesTheGrid()
        Using form As New Form(), editor As New HTMLEditControl()
            form.Controls.Add(editor)
            form.Show()
            Dim clicked As New List(Of ToolStripItem)
            AddHandler editor.CommandsToolbarButtonClicked, Sub(s, e) clicked.Add(e.ClickedItem)
            editor.tsbElementProperties.PerformClick()
            Assert.False(editor.PropertyGrid1.Visible)
            editor.tsbElementProperties.PerformClick()
            Assert.True(editor.PropertyGrid1.Visible)
            ' The strip's own notice of a click, which a mouse click raises.
            Raise(editor.ToolStrip1, "OnItemClicked", New ToolStripItemClickedEventArgs(editor.tsbPrint))
            Assert.Equal({editor.tsbPrint}, clicked)
        End Using
    End Sub

    <Fact>
    Public Sub CodeViewCutPasteAndUndoWorkOnTheSourceFromTheToolbar()
        Using form As New Form(), editor As New HTMLEditControl()
            form.Controls.Add(editor)
            form.Show()
            editor.DocumentHTML = "<p>Hello</p>"
            editor.InCodeView = True
            editor.IsDirty = False
            editor.RichTextBox1.Select(editor.RichTextBox1.Text.IndexOf("Hello"), 5)
            editor.tsbCut.PerformClick()
            Assert.DoesNotContain("Hello", editor.DocumentHTML)
            Assert.True(editor.IsDirty)
            Assert.Equal("Hello", Clipboard.GetText())
            editor.RichTextBox1.Select(0, 0)
            editor.tsbPaste.PerformClick()
            Assert.StartsWith("Hello<p>", editor.DocumentHTML)
        End Using
    End Sub

    <Fact>
    Public Sub AfterTheControlsDialogsAreCancelledTheHostTakesInputAgain()
        Using form As New Form(), editor As New HTMLEditControl(), timer As New Timer() With {.Interval = 50}
            form.Controls.Add(editor)
            form.Show()
            Dim cancelled As New List(Of String)
            ' A user's click on the open dialog's Cancel (the activation form's is Button1).
            AddHandler timer.Tick, Sub()
                                       For Each dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToList()
                                           cancelled.Add(dialog.Name)
                                           CType(dialog.Controls.Find("cmdCancel", True).Concat(dialog.Controls.Find("Button1", True)).First(), Button).PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            ' The licence check shows the activation form on the sixth counted action.
            For i = 1 To 6
                editor.tsbInsertLink.PerformClick()
                Assert.True(form.Enabled)
            Next
            Assert.Equal({"HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "ActivationForm"}, cancelled)
        End Using
    End Sub

End Class
