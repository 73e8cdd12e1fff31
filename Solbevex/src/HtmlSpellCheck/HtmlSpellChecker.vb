' Walks the words of an HTML document one at a time and selects each one in the editor. For each
' word it raises WordFound, so a handler can inspect the word, replace its text or stop the walk,
' and afterwards it raises Completed. CheckSpelling drives the loop with a word index and asks
' GetWordAtOffset for the range at that index. GetWordAtOffset rebuilds markup pointers from the
' start of the body on every call. It returns Nothing when no further word can be selected or an
' error occurs, and that Nothing ends the loop.
Namespace HtmlSpellCheck
Class HtmlSpellChecker
    Public Event WordFound As WordFoundHandler
    Public Event Completed As SpellCheckCompletedHandler
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> <System.Security.SecurityCritical()> Public Function CheckSpelling(e As HtmlDocument)
        Dim iWordIndex As Integer

        On Error GoTo ErrorHandler
        Dim bCancelFurtherSpelling As Boolean

        Dim tBodyWords As Object = Nothing
        ' An empty body reports completion at once, without selecting anything.
        If e.Body.InnerText = "" Then
            RaiseEvent Completed()
            Exit Function
        End If

        tBodyWords = e.DomDocument.Selection.createRange()
        Call tBodyWords.select()

        If tBodyWords IsNot Nothing Then
            'Do while there are more words to check spelling on
            tBodyWords = GetWordAtOffset(iWordIndex, 1, e)
            Do While tBodyWords IsNot Nothing

                Call tBodyWords.select()
                If Not (tBodyWords.text Is Nothing) Then
                    Dim wordArgs As New Solbevex.SpellCheckWordEventArgs(tBodyWords, tBodyWords.text, bCancelFurtherSpelling)
                    RaiseEvent WordFound(Me, wordArgs)
                    ' A handler sets NewWord to replace the word. Writing to the range's text
                    ' changes the document in place.
                    If Not (wordArgs.NewWord Is Nothing) Then
                        tBodyWords.text = wordArgs.NewWord
                    End If
                    If wordArgs.CancelFurtherSpelling = True Then Exit Do
                End If
                'Increment to move to next word
                Call Application.DoEvents()
                iWordIndex = iWordIndex + 1
                tBodyWords = GetWordAtOffset(iWordIndex, 1, e)
            Loop
            ' Completed is raised both when the words run out and when a handler cancels. An error
            ' jumps past this line to CleanUp, so a failed walk raises no Completed.
            RaiseEvent Completed()
        End If
CleanUp:
        tBodyWords = Nothing
        Exit Function
ErrorHandler:
        Resume CleanUp
    End Function
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> <System.Security.SecurityCritical()> Public Function GetWordAtOffset(_offset As Long, _length As Long, e As HtmlDocument)
        On Error GoTo ErrorHandler

        Dim markupServices As Solbevex.mshtml.IMarkupServices = Nothing
        Dim Selection As Object = Nothing
        Dim selStart As Solbevex.mshtml.IMarkupPointer = Nothing
        Dim selEnd As Solbevex.mshtml.IMarkupPointer = Nothing
        Dim selCaret As Solbevex.mshtml.IHTMLCaret = Nothing
        Dim displayPointer As Solbevex.mshtml.IDisplayPointer = Nothing
        Dim Scope As Object = Nothing
        Dim selDisplay As Solbevex.mshtml.IDisplayServices = e.DomDocument

        markupServices = e.DomDocument
        ' Each call starts from a cleared selection and from pointers placed just before the body,
        ' so the offset always counts words from the start of the body.
        Call e.DomDocument.Selection.clearSelection()
        Selection = e.DomDocument.Selection.createRange()

        selDisplay.GetCaret(selCaret)
        selDisplay.CreateDisplayPointer(displayPointer)

        markupServices.CreateMarkupPointer(selStart)
        markupServices.CreateMarkupPointer(selEnd)
        selStart.MoveToContainer(markupServices, True)
        selEnd.MoveToContainer(markupServices, True)

        'Position Start point
        selStart.MoveAdjacentToElement(e.Body.DomElement, Solbevex.HTMLEditControl.ELEM_ADJ.ELEM_ADJ_BeforeBegin)
        selEnd.MoveAdjacentToElement(e.DomDocument.body, Solbevex.HTMLEditControl.ELEM_ADJ.ELEM_ADJ_BeforeBegin)

        'Move to start of word
        Dim i As Long
        ' Each pass moves the start pointer to the beginning of the next word and the end pointer
        ' to the end of the next word. An offset of 0 skips the loop and leaves both pointers
        ' before the body.
        For i = 0 To _offset - 1
            markupServices.MoveRangeToPointers(selStart, selEnd, Selection)
            selStart.MoveUnit(Solbevex.mshtml.TextUnits.MoveUnit.MOVEUNIT_NEXTWORDBEGIN)
            'Move the end pointer one word to the right
            selEnd.MoveUnit(Solbevex.mshtml.TextUnits.MoveUnit.MOVEUNIT_NEXTWORDEND)

        Next

        'Move to end of word
        If _offset + _length <= Len(e.Body.InnerText) - 1 Then
            For i = 0 To _length - 1
                selEnd.MoveUnit(Solbevex.mshtml.TextUnits.MoveUnit.MOVEUNIT_NEXTWORDEND)
                selEnd.CurrentScope(Scope)
                ' If the pointer has no scope after a move, the function returns Nothing.
                If Scope Is Nothing Then
                    GoTo CleanUp
                End If
            Next
        Else
            ' When the offset plus the length passes the body's character count less one, the end
            ' pointer goes just inside the end of the body. The range then runs from the word
            ' start to the end of the content.
            selEnd.MoveAdjacentToElement(e.DomDocument.body, Solbevex.HTMLEditControl.ELEM_ADJ.ELEM_ADJ_BeforeEnd)
        End If

        'Modify the current selection in the document
        selStart.SetGravity(Solbevex.mshtml._POINTER_GRAVITY.POINTER_GRAVITY_Right)
        displayPointer.MoveToMarkupPointer(selStart, Nothing)
        selCaret.MoveCaretToPointer(displayPointer, True, Solbevex.mshtml.CARET_DIRECTION.CARET_DIRECTION_SAME)
        selCaret.Show(True)
        ' Moving the start pointer to the caret that was placed at it lines the range start up
        ' with where the editor itself puts a caret.
        selCaret.MoveMarkupPointerToCaret(selStart)
        markupServices.MoveRangeToPointers(selStart, selEnd, Selection)
        ' Past the last word both pointers stand at the end and the range holds no text, which
        ' ends the walk.
        If CObj(Selection).text = "" Then GoTo CleanUp

        'Return the selected range of text
        GetWordAtOffset = Selection

' Clearing the locals does not affect the returned range, because the function's return value
' holds its own reference.
CleanUp:
        markupServices = Nothing
        Selection = Nothing
        selStart = Nothing
        selEnd = Nothing
        selCaret = Nothing
        displayPointer = Nothing
        Exit Function
ErrorHandler:
        GetWordAtOffset = Nothing
        Resume CleanUp
    End Function
    Public Delegate Sub SpellCheckCompletedHandler()
    Public Delegate Sub WordFoundHandler(sender As Object, e As Solbevex.SpellCheckWordEventArgs)
End Class
End Namespace
