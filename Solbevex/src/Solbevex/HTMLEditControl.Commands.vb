Imports Solbevex.mshtml

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    Friend StartMarker As String = ""
    Friend EndMarker As String = ""
    Friend SavedStartMarker As String = ""
    Friend SavedEndMarker As String = ""
    Private _highlightEnabled As Boolean = False
    Private _blankPageUrl As String = ""
    Private _toolbarMenu As HtmlEntityMap.HtmlEntityDecoder
    Private _browser As Browsing.ExtendedWebBrowser
    Private _codeViewActive As Boolean
    Private _currentElement As HtmlElement
    Private _isAutoRefresh As Boolean = True
    Private _checkCounter As Integer = 45
    Private _refreshTimer As New Timer
    Private _defaultFormat As String = ""
    Private _isEnabled As Object = True
    Private _borderWidth As Integer = 0
    Private _defaultColor As String = ""
    Private _cleanPastedHtml As Boolean = True
    Private _allowScripts As Boolean = True
    Private _documentHeader As String
    Private _codeEditor As HTMLEditControl.CodeEdit
    Private _foundHandle As IntPtr = IntPtr.Zero

    Public Sub Remove_Link()
        ' On Error Resume Next skips any failing step, so RefreshCurrentElement and IsDirty = True
        ' still run even when the command did nothing. The formatting commands below follow the
        ' same pattern.
        On Error Resume Next
        _browser.Document.ExecCommand("unLink", False, True)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub undo_document()
        On Error Resume Next
        ' In code view the markup lives in RichTextBox1, so undo uses that box's own undo stack
        ' rather than the browser's.
        If _codeViewActive Then
            RichTextBox1.Undo()
        Else
            _browser.Document.ExecCommand("undo", False, True)
            RefreshCurrentElement()
        End If

        ' The document is marked modified even when there was nothing to undo.
        IsDirty = True
    End Sub

    Public Sub redo_document()
        On Error Resume Next
        If _codeViewActive Then
            RichTextBox1.Redo()
        Else
            _browser.Document.ExecCommand("redo", False, True)
            RefreshCurrentElement()
        End If

        IsDirty = True
    End Sub

    Public Sub numbered_list()
        On Error Resume Next
        _browser.Document.ExecCommand("insertorderedlist", False, True)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub unnumbered_list()
        On Error Resume Next
        _browser.Document.ExecCommand("insertunorderedlist", False, True)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' When DontShowDialog is True, printing starts at once with the browser's current settings.
    ''' Otherwise the print dialog is shown first.
    ''' </summary>
    Public Sub print_Document(Optional ByVal DontShowDialog As Boolean = False)
        On Error Resume Next
        If DontShowDialog = True Then
            _browser.Print()
        Else
            _browser.ShowPrintDialog()
        End If

    End Sub

    Public Sub print_Preview()
        On Error Resume Next
        _browser.ShowPrintPreviewDialog()

    End Sub


    Public Sub Justify_Left()
        On Error Resume Next
        ' JustifyLeft needs no value, so Nothing is passed; the other alignment and formatting
        ' commands below do the same.
        _browser.Document.ExecCommand("JustifyLeft", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Justify_Center()
        On Error Resume Next
        _browser.Document.ExecCommand("JustifyCenter", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Justify_Right()
        On Error Resume Next
        _browser.Document.ExecCommand("JustifyRight", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Justify_Full()
        On Error Resume Next
        _browser.Document.ExecCommand("JustifyFull", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Remove_Formatting()
        On Error Resume Next
        _browser.Document.ExecCommand("RemoveFormat", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Subscript_document()
        On Error Resume Next
        _browser.Document.ExecCommand("Subscript", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Superscript_document()
        On Error Resume Next
        _browser.Document.ExecCommand("Superscript", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Indent_document()
        On Error Resume Next
        _browser.Document.ExecCommand("Indent", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    Public Sub Outdent_document()
        On Error Resume Next
        _browser.Document.ExecCommand("Outdent", False, Nothing)
        RefreshCurrentElement()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Deletes the selection, or the character after the caret.
    ''' </summary>
    Private Sub HandleDeleteKey()
        ' Unlike the On Error methods above, a throw from ExecCommand skips both IsDirty and the
        ' refresh, and the failure is reported through OperationError instead.
        Try
            _browser.Document.ExecCommand("Delete", False, Nothing)
            IsDirty = True
            RefreshCurrentElement()
        Catch ex As Exception
            RaiseEvent OperationError(Me, New OperationErrorEventArgs(NameOf(HandleDeleteKey), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current element's tag and keeps its content in its place, as one undo step.
    ''' </summary>
    Private Sub RemoveParentElement(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteTagToolStripMenuItem.Click
        ' A True result from CheckLicense stops the action. Every click handler in this file reads
        ' it the same way.
        If CheckLicense(sender) Then Exit Sub
        ' Nothing happens when there is no focused element or when it is the body, so the body's
        ' own tag is never stripped.
        If _currentElement Is Nothing OrElse _currentElement.TagName.ToLower = "body" Then Exit Sub
        ' Replacing OuterHtml with InnerHtml drops the element's tag and attributes but keeps its
        ' content; for example, <b>hi</b> becomes hi. The old element object is then detached from
        ' the document, so the focus is moved to the body.
        ApplyEdit(Sub()
                      _currentElement.OuterHtml = _currentElement.InnerHtml
                      _currentElement = _browser.Document.Body
                  End Sub)
    End Sub

#Region "Component Designer generated code"
	Public Sub New()
		MyBase.New()


		InitializeComponent()

		'Add any initialization after the InitializeComponent() call.


        Me.SuspendLayout()
        ' The code-view box is set up before the browser exists, so word wrap is already off when
        ' markup is first loaded into it.
        Dim editor As New CodeEdit
        editor.Initialize(Me.RichTextBox1)

        Me._codeEditor = editor

        ' This call relies on InitializeComponent having already created SplitContainer1 and
        ' RichTextBox1.
        InitializeBrowser()

        _toolbarMenu = New HtmlEntityMap.HtmlEntityDecoder()
        ' The list-style handlers pick a style by the clicked item's position, so the order of
        ' this drop-down's items must match their styles arrays.
        tsbOrderedList.DropDown = New ListStyle.Menus.ListStyleDropDown(ListStyles.ListStyleKind.ListDropDown)
        tsbUnorderedList.DropDown = New ListStyle.Menus.ListStyleDropDown(ListStyles.ListStyleKind.BulletDropDown)
        ' The font box offers the installed font families until a host sets FontsList.
        FontsList = FontFamily.Families.Select(Function(family) family.Name).ToArray()

        ' False resumes layout without forcing an immediate layout pass.
        Me.ResumeLayout(False)
    End Sub
#End Region

	Private Sub InitializeBrowser()
        ' Any failing step is skipped and the rest of the setup still runs.
        On Error Resume Next
        _codeViewActive = False
        RichTextBox1.Parent = Me.SplitContainer1.Panel2
		' At design time no browser is created, so _browser stays Nothing and only the code-view
		' flag and the RichTextBox parent are set.
		If Me.DesignMode Then Exit Sub
		_documentHeader = "<html>"
		_browser = New Browsing.ExtendedWebBrowser With {.Dock = DockStyle.Fill, .TabIndex = 1, .Parent = Me.SplitContainer1.Panel2, .WebBrowserShortcutsEnabled = True, .Name = "DocWebBrowser1"}
        ' These handlers are attached before DocumentText is assigned, so the first load already
        ' raises DocumentCompleted to OnBrowserDocumentCompleted.
        AddHandler _browser.DocumentCompleted, AddressOf OnBrowserDocumentCompleted
        AddHandler _browser.LostFocus, AddressOf OnEditorLostFocus
		AddHandler _browser.GotFocus, AddressOf OnBrowserGotFocus
        AddHandler _browser.Navigating, AddressOf OnBrowserNavigating
        Me.SplitContainer1.Panel2.Controls.Add(_browser)
		_browser.ScriptErrorsSuppressed = True
        ' Assigning DocumentText starts loading a near-empty document; the load finishes
        ' asynchronously, not within this call.
        _browser.DocumentText = _documentHeader & ""
		_browser.CausesValidation = True
		' The browser's own context menu is turned off.
		_browser.IsWebBrowserContextMenuEnabled = False
		_browser.ScriptErrorsSuppressed = True
		_browser.WebBrowserShortcutsEnabled = True
        _browser.AllowWebBrowserDrop = True

        ' RichTextBox1 shares Panel2 with the browser, so bringing the browser to the front shows
        ' the rendered view first.
        _browser.BringToFront()
    End Sub

    Private Sub ToggleCodeView_Click(sender As Object, e As EventArgs) Handles tsbShowCode.Click
		' The toggle goes through the InCodeView property rather than the field, so the property's
		' switching code runs.
		If Not CheckLicense(sender) Then Me.InCodeView = Not _codeViewActive
	End Sub

	Private Sub JustifyLeft_Click(sender As Object, e As EventArgs) Handles tsbAlignLeft.Click
		If Not CheckLicense(sender) Then Me.Justify_Left()
	End Sub

	Private Sub JustifyCenter_Click(sender As Object, e As EventArgs) Handles tsbAlignCentre.Click
		If Not CheckLicense(sender) Then Me.Justify_Center()
	End Sub

	Private Sub JustifyRight_Click(sender As Object, e As EventArgs) Handles tsbAlignRight.Click
		If Not CheckLicense(sender) Then Me.Justify_Right()
	End Sub

	Private Sub Bold_Click(sender As Object, e As EventArgs) Handles tsbBold.Click
		If Not CheckLicense(sender) Then Me.bold_document()
	End Sub

	Private Sub Italic_Click(sender As Object, e As EventArgs) Handles tsbItalic.Click
		If Not CheckLicense(sender) Then Me.Italic_document()
	End Sub

	Private Sub Underline_Click(sender As Object, e As EventArgs) Handles tsbUnderline.Click
		If Not CheckLicense(sender) Then Me.Underline_document()
	End Sub

	Private Sub Strikeout_Click(sender As Object, e As EventArgs) Handles tsbStrikeout.Click
		If Not CheckLicense(sender) Then Me.Strikeout_document()
	End Sub

	Private Sub Undo_Click(sender As Object, e As EventArgs) Handles tsbUndo.Click
		If Not CheckLicense(sender) Then Me.undo_document()
	End Sub

	Private Sub Redo_Click(sender As Object, e As EventArgs) Handles tsbRedo.Click
		If Not CheckLicense(sender) Then Me.redo_document()
	End Sub

	Private Sub Subscript_Click(sender As Object, e As EventArgs) Handles tsbSubscript.Click
		If Not CheckLicense(sender) Then Me.Subscript_document()
	End Sub

	Private Sub Superscript_Click(sender As Object, e As EventArgs) Handles tsbSuperscript.Click
		If Not CheckLicense(sender) Then Me.Superscript_document()
	End Sub

	Private Sub Indent_Click(sender As Object, e As EventArgs) Handles tsbIndent.Click
		If Not CheckLicense(sender) Then Me.Indent_document()
	End Sub

	Private Sub Outdent_Click(sender As Object, e As EventArgs) Handles tsbOutdent.Click
		If Not CheckLicense(sender) Then Me.Outdent_document()
	End Sub

	Private Sub NumberedList_Click(sender As Object, e As EventArgs) Handles tsbOrderedList.ButtonClick
		If Not CheckLicense(sender) Then Me.numbered_list()
	End Sub

	Private Sub ListStyle_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsbOrderedList.DropDownItemClicked
		' When no ordered list encloses the current element, a list is created first. The current
		' element is then reset from the selection's parent so that the second lookup can find the
		' new list.
		Dim TargetStyleSheet As HtmlElement = FindLinkAncestor("OL")
		Dim o As mshtml.IHTMLTxtRange
        Try
            If TargetStyleSheet Is Nothing Then

                Me.numbered_list()

                o = Me._browser.Document.DomDocument.selection.createRange
                Me._currentElement = CreateHtmlElement(o.parentElement(), Me._browser)
                TargetStyleSheet = FindLinkAncestor("OL")
            End If
            BeginUndoUnit()
            ' The drop-down's icons in their order (ListStyleDropDown).
            Dim styles() As String = {"lower-alpha", "lower-roman", "lower-greek", "upper-alpha", "upper-roman", "decimal"}
            ' The clicked item's position in its drop-down picks the style; for example, the
            ' second item sets list-style-type to lower-roman. A position past the array's end
            ' throws, and the empty Catch drops the error.
            TargetStyleSheet.Style = SetStyleProperty(TargetStyleSheet.Style, "list-style-type", styles(e.ClickedItem.Owner.Items.IndexOf(e.ClickedItem)))
            EndUndoUnit()
        Catch
        End Try
        ' Focus, caret, refresh and IsDirty run whether or not the style was applied, because the
        ' Catch above swallows every error.
        Me._browser.Document.Body.Focus()
        ShowCaret()
		RefreshCurrentElement()
		IsDirty = True
	End Sub

	Private Sub UnnumberedList_Click(sender As Object, e As EventArgs) Handles tsbUnorderedList.ButtonClick
		If Not CheckLicense(sender) Then Me.unnumbered_list()
	End Sub

	Private Sub BulletStyle_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsbUnorderedList.DropDownItemClicked
		Dim TargetStyleSheet As HtmlElement = FindLinkAncestor("UL")
		Dim o As mshtml.IHTMLTxtRange
        Try
            If TargetStyleSheet Is Nothing Then
                Me.unnumbered_list()
				o = Me._browser.Document.DomDocument.selection.createRange
				Me._currentElement = CreateHtmlElement(o.parentElement(), Me._browser)
				TargetStyleSheet = FindLinkAncestor("UL")
			End If
			BeginUndoUnit()
			' Positions map in the same way as for numbered lists: the first item is disc and the
			' third is square.
			Dim styles() As String = {"disc", "circle", "square"}
			TargetStyleSheet.Style = SetStyleProperty(TargetStyleSheet.Style, "list-style-type", styles(e.ClickedItem.Owner.Items.IndexOf(e.ClickedItem)))
			EndUndoUnit()
		Catch
		End Try
		Me._browser.Document.Body.Focus()
		ShowCaret()
		RefreshCurrentElement()
		IsDirty = True
	End Sub

	Private Sub Print_Click(sender As Object, e As EventArgs) Handles tsbPrint.Click
		' In code view the print button applies syntax highlighting to RichTextBox1 instead of
		' printing; the Else belongs to the inner If.
		If Not CheckLicense(sender) Then If _codeViewActive Then RichTextExtensions.RichTextHelpers.ApplySyntaxHighlighting(RichTextBox1) Else Me.print_Document()
	End Sub

	Private Sub JustifyFull_Click(sender As Object, e As EventArgs) Handles tsbAlignJustify.Click
		If Not CheckLicense(sender) Then Me.Justify_Full()
	End Sub

	Private Sub RemoveFormatting_Click(sender As Object, e As EventArgs) Handles tsbRemoveFormatting.Click
		If Not CheckLicense(sender) Then Me.Remove_Formatting()
	End Sub

	Private Sub InsertLink_Click(sender As Object, e As EventArgs)
		If Not CheckLicense(sender) Then Me.Insert_Link()
	End Sub

	Private Sub RemoveLink_Click(sender As Object, e As EventArgs)
		If Not CheckLicense(sender) Then Me.Remove_Link()
	End Sub

	Private Sub OnHtmlElementError(sender As Object, e As HtmlElementErrorEventArgs)
		' Ignore the error and suppress the displaying of a script-error dialog.
		e.Handled = True
	End Sub

    ''' <summary>
    ''' Sets up the code-view box for editing markup: source lines are not wrapped.
    ''' </summary>
    Friend Class CodeEdit
        ''' <summary>
        ''' Holds the box passed to Initialize and stays Nothing until then.
        ''' </summary>
        Private _box As RichTextBox

        Friend Sub Initialize(ByVal box As RichTextBox)
            _box = box
            _box.WordWrap = False
        End Sub
    End Class

End Class
End Namespace
