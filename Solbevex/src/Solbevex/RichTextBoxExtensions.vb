Option Strict On
Namespace Solbevex
Module RichTextBoxExtensions

    ''' <summary>
    ''' Print a RichTextbox control.
    ''' </summary>
    Public Sub RTFPrint(ByVal control As System.Windows.Forms.RichTextBox)
        ' The helper does the printing, so this module only exposes it as an extension call on any
        ' RichTextBox.
        Dim rh As New RichTextBoxPrintHelper(control)
        rh.PrintRTF()
    End Sub
End Module
End Namespace
