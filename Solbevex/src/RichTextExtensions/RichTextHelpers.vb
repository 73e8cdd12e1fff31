' Wraps the given RichTextBox in a RichTextPrinter and opens that printer's print dialog.
Namespace RichTextExtensions

    Friend Module RichTextHelpers

        Public Sub ApplySyntaxHighlighting(pTextBox As RichTextBox)
            Dim editing As New RichTextPrinting.RichTextPrinter(pTextBox)
            editing.ShowPrintDialog()

        End Sub

    End Module

End Namespace
