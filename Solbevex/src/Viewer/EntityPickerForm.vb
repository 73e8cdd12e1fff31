' Shows a dialog that lists HTML entities in an embedded browser and lets the user click one and
' confirm it. Load builds table rows from the HTMLEntities resource, and DocumentCompleted hooks
' the loaded document's click event. A click stores the clicked cell's alt attribute and enables
' OK. After the dialog ends, the caller reads IsCancelled and GetSelectedUrl. Errors from menu
' configuration are re-raised as ErrorOccurred.
Namespace Viewer
    Partial Friend Class EntityPickerForm

        ''' <summary>
        ''' Only Cancel sets this, and both buttons end the dialog with a dialog result rather than
        ''' close it, so the caller can still read IsCancelled and GetSelectedUrl afterwards.
        ''' </summary>
        Private cancelled As Boolean

        Public Delegate Sub ErrorCallback(ErrSource As String, ErrDesc As String)

        Private selectedValue As String

        Private WithEvents iHTML As HtmlDocument

        Public Event ErrorOccurred As ErrorCallback

        Public Sub New(ConfigPath As String)
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' An empty path skips menu configuration entirely.
            If ConfigPath <> "" Then
                Dim menuLoader As New ToolbarConfig.MenuConfigLoader
                ' Loader errors are forwarded through this form's event. Handlers that a caller
                ' attaches after New returns do not see errors raised during construction.
                AddHandler menuLoader.ErrorOccurred, New ToolbarConfig.MenuConfigLoader.ErrorHandler(Sub(ErrSource As String, ErrDesc As String) RaiseEvent ErrorOccurred(ErrSource, ErrDesc))
                menuLoader.ApplyConfigToForm(ConfigPath, Me)
            End If
        End Sub

        Public Function IsCancelled() As Boolean
            Return cancelled
        End Function

        Public Function GetSelectedUrl() As String
            Return selectedValue
        End Function

        Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
            cancelled = True
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub EntityPickerForm_Load(sender As Object, e As EventArgs) Handles Me.Load
            Dim new_HTML As String = Nothing

            Try
                ' Each resource line is split on commas: field 0 is the displayed text with quotes
                ' removed, field 1 the entity name, and field 2 the middle cell. A line with fewer
                ' than three fields throws, which ends the loop but keeps the rows already built.
                For Each ENoun In My.Resources.HTMLEntities.Split(vbCrLf)
                    Dim EN As String = ENoun.Split(",")(0).Replace(Chr(34), Nothing).Replace("'", Nothing)
                    ' Each cell carries the entity's markup, which a click picks; "&amp;name;" reads
                    ' back as "&name;".
                    Dim Alt As String = " alt='&amp;" + ENoun.Split(",")(1) + ";'"
                    new_HTML = new_HTML + ("<tr><td width=30" + Alt + "> " + EN + " </td><td" + Alt + ">" + ENoun.Split(",")(2) + "</td><td" + Alt + ">" + EN) + "</td></tr>"
                Next
            Catch
            End Try

            ' Setting DocumentText loads the page asynchronously, and DocumentCompleted fires when
            ' it is ready.
            WebBrowser21.DocumentText = "<html><head><meta content = 'text/html; charset=UTF-8' /></head><body><table width=100%>" + new_HTML + "</table></body></html>"
        End Sub

        Private Sub WebBrowser21_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser21.DocumentCompleted
            Try
                ' Assigning the WithEvents field connects iHTML_Click to clicks anywhere in the
                ' loaded document.
                iHTML = WebBrowser21.Document
            Catch
            End Try
        End Sub

        Private Sub iHTML_Click(sender As Object, e As HtmlElementEventArgs) Handles iHTML.Click
            Try
                ' GetElementFromPoint finds the element under the mouse. OK stays disabled until
                ' the first click reaches this point without an exception.
                selectedValue = WebBrowser21.Document.GetElementFromPoint(e.ClientMousePosition).GetAttribute("alt")
                Label1.Text = WebBrowser21.Document.GetElementFromPoint(e.ClientMousePosition).InnerHtml
                Label2.Text = Chr(34) + selectedValue
                cmdOK.Enabled = True
            Catch
            End Try
        End Sub

        Private Sub OnErrorOccurred(ErrSource As String, ErrDesc As String)
            RaiseEvent ErrorOccurred(ErrSource, ErrDesc)
        End Sub

    End Class
End Namespace
