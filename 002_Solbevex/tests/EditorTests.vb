Imports Solbevex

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
    Public Sub CodeViewActionsReachTheHostsHandlers()
        Using editor As New HTMLEditControl()
            Dim interactions As New List(Of String)
            Dim errors As New List(Of String)
            AddHandler editor.UserInteraction, Sub(s, e) interactions.Add(e.Description)
            AddHandler editor.OperationError, Sub(s, e) errors.Add(e.ErrorSource)
            editor.InCodeView = True
            editor.cut_document()
            Assert.Equal({"cut_document"}, interactions)
            Assert.Equal({"cut_document"}, errors)
        End Using
    End Sub

End Class
