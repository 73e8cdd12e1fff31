Imports Solbevex

' Windows Forms under Mono runs one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The control as a host uses it: its code view and the events it raises to the host.
Public Class EditorTests

    <Fact>
    Public Sub CodeViewShowsTheDocumentAndGivesItsEditsBack()
        Using editor As New HTMLEditControl()
            editor.DocumentHTML = "<html><body><p>Hello <a href=""x.htm"">link</a> Café C:\docs</p></body></html>"
            ' Entering code view copies DocumentHTML into RichTextBox1. The accented letter and
            ' the backslash appear exactly as written, not as escapes.
            editor.InCodeView = True
            Assert.Contains("<a href=""x.htm"">link</a> Café C:\docs", editor.RichTextBox1.Text)
            Assert.Contains("Hello", editor.DocumentHTML)
            editor.RichTextBox1.Text = editor.RichTextBox1.Text.Replace("Hello", "Bye")
            ' Leaving code view reads the box's text back into the document, so the edit made in
            ' the box shows up in DocumentHTML.
            editor.InCodeView = False
            Assert.Contains("Bye", editor.DocumentHTML)
        End Using
    End Sub

    <Fact>
    Public Sub CodeViewActionsReachTheHostWhichMayCancelThem()
        Using editor As New HTMLEditControl()
            Dim interactions As New List(Of String)
            AddHandler editor.UserInteraction, Sub(s, e) interactions.Add(e.Description)
            ' The first handler only records the action's name. The second cancels it, so the cut
            ' never happens: the text stays and IsDirty stays False.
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
            ' Toolbar item clicks are passed on to the host as CommandsToolbarButtonClicked,
            ' carrying the clicked item.
            AddHandler editor.CommandsToolbarButtonClicked, Sub(s, e) clicked.Add(e.ClickedItem)
            ' Each click on the element properties button flips the grid's visibility: the first
            ' click hides it and the second shows it again.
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
            ' The dirty flag is reset so that only the cut below can set it again.
            editor.IsDirty = False
            editor.RichTextBox1.Select(editor.RichTextBox1.Text.IndexOf("Hello"), 5)
            ' The toolbar's cut works on the selected source text. It removes the text from the
            ' document, puts it on the clipboard and marks the control dirty.
            editor.tsbCut.PerformClick()
            Assert.DoesNotContain("Hello", editor.DocumentHTML)
            Assert.True(editor.IsDirty)
            Assert.Equal("Hello", Clipboard.GetText())
            editor.RichTextBox1.Select(0, 0)
            editor.tsbPaste.PerformClick()
            ' The paste at caret 0 lands in front of "<p>", and DocumentHTML shows it while still
            ' in code view.
            Assert.StartsWith("Hello<p>", editor.DocumentHTML)
        End Using
    End Sub

    <Fact>
    Public Sub AfterTheControlsDialogsAreCancelledTheHostTakesInputAgain()
        ' The timer keeps firing while each modal dialog runs its own message loop, so it can
        ' close the dialog that PerformClick opened.
        Using form As New Form(), editor As New HTMLEditControl(), timer As New Timer() With {.Interval = 50}
            form.Controls.Add(editor)
            form.Show()
            Dim cancelled As New List(Of String)
            ' A user's click on the open dialog's Cancel (the activation form's is Button1).
            AddHandler timer.Tick, Sub()
                                       ' ToList takes a snapshot because clicking Cancel closes
                                       ' the form, which changes OpenForms during the loop.
                                       For Each dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToList()
                                           cancelled.Add(dialog.Name)
                                           ' Find with searchAllChildren set looks through nested
                                           ' containers. cmdCancel matches come first, then
                                           ' Button1 for the activation form.
                                           CType(dialog.Controls.Find("cmdCancel", True).Concat(dialog.Controls.Find("Button1", True)).First(), Button).PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            ' The licence check shows the activation form on the sixth counted action.
            For i = 1 To 6
                editor.tsbInsertLink.PerformClick()
                ' After each cancelled dialog the host form must be enabled again. A form left
                ' disabled would fail here on that iteration.
                Assert.True(form.Enabled)
            Next
            ' Only six dialogs appear in total: five link dialogs, then the activation form in
            ' place of the sixth link dialog.
            Assert.Equal({"HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "HyperlinkDialog", "ActivationForm"}, cancelled)
        End Using
    End Sub

    <Fact>
    Public Sub TheBrowsersSiteHandsTheEngineASnapHandlerThatKeepsAnImagesProportions()
        Using browser As New Browsing.ExtendedWebBrowser()
            ' CreateWebBrowserSiteBase is protected, so it is invoked by reflection. The site it
            ' returns is asked for services through IServiceProvider.
            Dim site = CType(browser.GetType().GetMethod("CreateWebBrowserSiteBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(browser, Nothing), App.Settings.NativeMethods.IServiceProvider)
            Dim editHost As Guid = GetType(Solbevex.mshtml.IHTMLEditHost).GUID
            Dim handle As IntPtr
            ' A random service GUID gets a non-zero result. The edit host GUID gets 0 and a
            ' pointer to the snap handler.
            Assert.NotEqual(0, site.QueryService(Guid.NewGuid(), editHost, handle))
            Assert.Equal(0, site.QueryService(editHost, editHost, handle))
            ' The pointer is an IUnknown, turned back into a managed object that exposes
            ' IHTMLEditHost.
            Dim snap = CType(Runtime.InteropServices.Marshal.GetObjectForIUnknown(handle), Solbevex.mshtml.IHTMLEditHost)
            Dim image As New FakeImage()
            ' The transparent proxy routes every IHTMLElement member call to FakeImage.Invoke,
            ' which reads and writes Values.
            Dim element = CType(image.GetTransparentProxy(), Solbevex.mshtml.IHTMLElement)
            ' 200 x 100, dragged to 150 wide: 75 high.
            Dim rect As New Solbevex.mshtml.RECT With {.right = 150, .bottom = 10}
            snap.SnapRect(element, rect, Solbevex.mshtml.SnapEdge.Right)
            Assert.Equal({150, 75}, {rect.right, rect.bottom})
            Assert.Equal({150, 75}, {image.Values("width"), image.Values("height")})
            ' Dragged to 80 high: 160 wide; past its first size, it stays at that size.
            rect = New Solbevex.mshtml.RECT With {.right = 10, .bottom = 80}
            snap.SnapRect(element, rect, Solbevex.mshtml.SnapEdge.Bottom)
            Assert.Equal({160, 80}, {rect.right, rect.bottom})
            rect = New Solbevex.mshtml.RECT With {.right = 10, .bottom = 300}
            snap.SnapRect(element, rect, Solbevex.mshtml.SnapEdge.BottomRight)
            Assert.Equal({200, 100}, {rect.right, rect.bottom})
        End Using
    End Sub

    ' An image element as the engine hands it over, whose members are read and written by name.
    Public Class FakeImage
        Inherits Runtime.Remoting.Proxies.RealProxy
        Implements Runtime.Remoting.IRemotingTypeInfo

        ''' <summary>
        ''' The values the handler reads by property name. Width and height are Integers, so the
        ''' snap arithmetic works on numbers.
        ''' </summary>
        Public Values As New Dictionary(Of String, Object) From {{"id", "photo"}, {"src", "photo.png"}, {"width", 200}, {"height", 100}}

        Public Sub New()
            MyBase.New(GetType(Solbevex.mshtml.IHTMLElement))
        End Sub

        Public Overrides Function Invoke(ByVal message As Runtime.Remoting.Messaging.IMessage) As Runtime.Remoting.Messaging.IMessage
            Dim methodCall = CType(message, Runtime.Remoting.Messaging.IMethodCallMessage)
            ' Property accessors are named get_X and set_X, so dropping the first four characters
            ' leaves the property name used as the key.
            Dim name = methodCall.MethodName.Substring(4)
            ' A setter stores its first argument. A getter returns the stored value, and reading a
            ' key that is not listed throws.
            If methodCall.MethodName.StartsWith("set_") Then Values(name) = methodCall.Args(0)
            ' Calls other than getters return Nothing. No out arguments and no call context are
            ' passed back.
            Return New Runtime.Remoting.Messaging.ReturnMessage(If(methodCall.MethodName.StartsWith("get_"), Values(name), Nothing), Nothing, 0, Nothing, methodCall)
        End Function

        Public Property TypeName As String Implements Runtime.Remoting.IRemotingTypeInfo.TypeName

        ''' <summary>
        ''' Returning True lets the proxy be cast to any interface that the code under test asks
        ''' for.
        ''' </summary>
        Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements Runtime.Remoting.IRemotingTypeInfo.CanCastTo
            Return True
        End Function
    End Class

End Class
