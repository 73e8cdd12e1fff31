' Spell checks text in the HTML editor, either for the word just finished at the caret or for a
' given text range. Both paths create a SegmentTracker when none exists yet and ask it for an
' error type and suggestions. The result then goes either to a SpellCheckDialog or to the
' SpellCheckHandler callback. CheckWord can apply the callback's reply directly to the document.
' ReplacementTable, IgnoredWords and the saved dialog bounds last across calls, and _isBusy with
' _lastRange decides CanAddToDictionary. Errors are not thrown; On Error handlers pass them to
' _errorHandler.
Namespace Solbevex
    Partial Public Class HTMLEditControl
        Inherits System.Windows.Forms.UserControl

        Partial Friend Class HighlightContext

            Friend ShowAllSuggestions As Boolean
            ''' <summary>
            ''' Maps a word's exact text to its Change All replacement. A word found here is
            ''' replaced without showing the dialog again.
            ''' </summary>
            Private ReplacementTable As New Hashtable
            Friend HighlightPending As Boolean
            ''' <summary>
            ''' Copied into a SegmentTracker only when one is created, so a tracker that already
            ''' exists keeps its old tag.
            ''' </summary>
            Private LanguageTag As String
            ''' <summary>
            ''' The dialog's last bounds, saved after each dialog closes so the next dialog opens in
            ''' the same place.
            ''' </summary>
            Private DialogLeft As Integer
            Private DialogTop As Integer
            Private DialogWidth As Integer
            Private DialogHeight As Integer
            Friend SelectionRange As Solbevex.mshtml.IHTMLTxtRange
            Public MarkupServices As Solbevex.mshtml.IMarkupServices
            Private Host As Browsing.ExtendedWebBrowser
            ''' <summary>
            ''' Each ignored word is stored with the resource 10272 delimiter on both sides.
            ''' Searching for delimiter + word + delimiter then matches whole entries only, not a
            ''' word inside a longer one.
            ''' </summary>
            Private IgnoredWords As String
            Private SpellCheckHandler As SpellCheckCallback
            Private _errorHandler As ErrorCallback

            ''' <summary>
            ''' Returns the replacement text chosen by a table hit, Change or Change All, and
            ''' Nothing otherwise. Cancel sets StopNow so that a caller looping over the document
            ''' can stop. ReplyState is only filled by the callback, so on the dialog path the final
            ''' highlight decision rests on SpellErrorType alone.
            ''' </summary>
            <System.Security.SecurityCritical()>
            <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
            Private Function CheckRange(ByVal TxtRange As Solbevex.mshtml.IHTMLTxtRange, ByVal impStart As Solbevex.mshtml.IMarkupPointer, ByVal impEnd As Solbevex.mshtml.IMarkupPointer, Optional ByVal CheckingAllDocument As Boolean = False, Optional ByVal ShowDialog As Boolean = False, Optional ByRef StopNow As Boolean = False) As String
                On Error GoTo EndCheckRange

                Dim MobjSpell As SpellCheckUi.SpellCheckDialog
                Dim Spell As String
                Dim ReplyState As EditAction
                Dim ReplyText As String
                If GetSegmentTracker() Is Nothing Then
                    SetSegmentTracker(New SegmentTracker)
                    GetSegmentTracker().LanguageTag = LanguageTag
                End If

                Dim SpellErrorType As EditAction
                ' Empty or missing text leaves the function at once and returns Nothing.
                If CObj(TxtRange).text = Nothing Then Exit Function

                GetSegmentTracker().CheckText(CStr(CObj(TxtRange).text), SpellErrorType, Spell)
                UpdateBusyState(GetSegmentTracker().IsBusy)

                If ShowDialog And SpellErrorType <> EditAction.None Then
                    MobjSpell = New SpellCheckUi.SpellCheckDialog

                    ' Ignore All and earlier Change All choices are checked before the dialog
                    ' opens, so an ignored or already mapped word never shows the dialog again.
                    If Len(IgnoredWords) > 0 And InStr(IgnoredWords, StringResources.StringLookup.GetString(10272) & CObj(TxtRange).text & StringResources.StringLookup.GetString(10272)) > 0 Then
                        SpellErrorType = EditAction.None
                    ElseIf ReplacementTable.ContainsKey(CObj(TxtRange).text) Then
                        CheckRange = CStr(ReplacementTable(CObj(TxtRange).text))
                        SpellErrorType = EditAction.None
                    Else
                        'highlight the spelling error
                        TxtRange.select()
                        ' A trailing delimiter is added first so that a single suggestion still
                        ' splits into two elements. For example, "a" becomes "a" + delimiter,
                        ' which splits to { "a", "" } with UBound 1. An empty Spell splits to one
                        ' element with UBound 0, which gives "<No Suggestions>".
                        If Len(Spell) > 0 Then Spell = Spell & StringResources.StringLookup.GetString(10272)
                        Dim arrSpellSuggestions() As String
                        arrSpellSuggestions = Split(Spell, StringResources.StringLookup.GetString(10272))

                        MobjSpell.txtSpellingError.Text = CStr(CObj(TxtRange).text)
                        MobjSpell.Tag = MobjSpell.txtSpellingError.Text

                        If UBound(arrSpellSuggestions) > 0 Then
                            Dim intsuggestion As Integer
                            For intsuggestion = 0 To UBound(arrSpellSuggestions)
                                ' Blank elements, such as the trailing one from the added
                                ' delimiter, are skipped but still count toward the index limit
                                ' below.
                                If arrSpellSuggestions(intsuggestion).Trim <> Nothing Then
                                    MobjSpell.lstSpellingSuggestions.Items.Add(arrSpellSuggestions(intsuggestion))
                                End If
                                ' Without ShowAllSuggestions the list stops after index 2.
                                ' Suggestions a, b, c, d give a, b, c and then "<<More>>".
                                If Not ShowAllSuggestions Then
                                    If intsuggestion = 2 Then
                                        MobjSpell.lstSpellingSuggestions.Items.Add("<<More>>")
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            MobjSpell.lstSpellingSuggestions.Items.Add("<No Suggestions>")
                            MobjSpell.lstSpellingSuggestions.Enabled = False
                            MobjSpell.lstSpellingSuggestions.Font = New Drawing.Font(MobjSpell.lstSpellingSuggestions.Font, Drawing.FontStyle.Italic)
                        End If

                        ' DialogLeft is read as a Boolean, so a saved left of 0 counts as no saved
                        ' bounds and the dialog keeps its default placement.
                        If DialogLeft Then
                            MobjSpell.Left = DialogLeft
                            MobjSpell.Top = DialogTop
                            MobjSpell.Width = DialogWidth
                            MobjSpell.Height = DialogHeight
                        End If
                        MobjSpell.cmdAddToDictionary.Visible = True

                        MobjSpell.ShowDialog()

                        DialogLeft = CInt(MobjSpell.Left)
                        DialogTop = CInt(MobjSpell.Top)
                        DialogWidth = CInt(MobjSpell.Width)
                        DialogHeight = CInt(MobjSpell.Height)

                        If MobjSpell.GetCancelled() Then
                            SpellErrorType = EditAction.None
                            StopNow = True
                        ElseIf MobjSpell.AddToDictionary Then
                            GetSegmentTracker().AddToDictionary(CStr(CObj(TxtRange).text))
                        ElseIf MobjSpell.Change Then
                            CheckRange = MobjSpell.txtSpellingError.Text
                            SpellErrorType = EditAction.None
                        ElseIf MobjSpell.GetChangeAllRequested() Then
                            If ReplacementTable Is Nothing Then ReplacementTable = New Hashtable
                            ' Hashtable.Add throws on a duplicate key. Words already in the table
                            ' were handled before the dialog, so they never reach this line.
                            ReplacementTable.Add(CObj(TxtRange).text, MobjSpell.txtSpellingError.Text)
                            CheckRange = MobjSpell.txtSpellingError.Text
                            SpellErrorType = EditAction.None
                        ElseIf MobjSpell.GetIgnoreAllRequested() Then
                            IgnoredWords = IgnoredWords & StringResources.StringLookup.GetString(10272) & CObj(TxtRange).text & StringResources.StringLookup.GetString(10272)
                        Else
                            ' Plain Ignore changes no state here, so the same word can be flagged
                            ' again later.
                            MobjSpell.GetIgnoreRequested()
                        End If
                    End If

                    MobjSpell.Close()
                Else
                    If Not SpellCheckHandler Is Nothing Then
                        ' The callback gets the tracker's verdict and may set ReplyState and
                        ' ReplyText. A Replace or Delete reply is treated like a correct word
                        ' below.
                        SpellCheckHandler.Invoke(NotifyKind.ResultOnly, CStr(CObj(TxtRange).text), SpellErrorType, Spell, ReplyState, ReplyText)
                    End If
                End If

                ' Whole-document checks leave highlighting alone for correct words. A cursor check
                ' calls CheckHighlight with True for correct words. For misspelled words, a True
                ' result from CheckHighlight with False ends the method without highlighting.
                If SpellErrorType = EditAction.None Or ReplyState = EditAction.Replace Or ReplyState = EditAction.Delete Then
                    If CheckingAllDocument Then
                        Exit Function
                    Else
                        CheckHighlight(impStart, impEnd, True)
                        Exit Function
                    End If
                Else
                    If Not CheckingAllDocument Then
                        If CheckHighlight(impStart, impEnd, False) Then Exit Function
                    End If
                    HighlightRange(TxtRange, impStart, impEnd)
                    Exit Function
                End If
EndCheckRange:
                ' Any runtime error in the body arrives here, and the function returns whatever it
                ' held at that moment.
                If Not _errorHandler Is Nothing Then _errorHandler.Invoke("Error while checking a range of text", Err.GetException().Message)
            End Function

            ''' <summary>
            ''' Runs after a key press. Only Space or Return triggers a check, and the word just
            ''' before the caret is the one checked. The callback's reply can replace or delete that
            ''' word in the document.
            ''' </summary>
            <System.Security.SecurityCritical()>
            <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
            Friend Sub CheckWord(ByVal LastKeyCode As Integer)
                On Error GoTo EndCheckWord
                Dim Spell As String, ReplyText As String
                Dim ReplyState As EditAction
                If GetSegmentTracker() Is Nothing Then
                    Dim tracker As New SegmentTracker
                    tracker.LanguageTag = LanguageTag
                    SetSegmentTracker(tracker)
                End If
                ' A control selection, such as a selected element rather than text, has no word to
                ' check.
                If TypeOf CObj(CType(Host.Document.DomDocument, Solbevex.mshtml.IHTMLDocument2)).selection.createRange Is Solbevex.mshtml.IHTMLControlRange Then Exit Sub

                SelectionRange = CType(CObj(CType(Host.Document.DomDocument, Solbevex.mshtml.IHTMLDocument2)).selection.createRange, Solbevex.mshtml.IHTMLTxtRange)
                ' The caret range is collapsed, so moving its start back one word covers the word
                ' just typed together with the separator after it.
                SelectionRange.moveStart("Word", -1)
                Dim LastLetter As String = Strings.Right(CStr(CObj(SelectionRange).text), 1)

                'check the spelling of the word only if the last character is a space or return
                If LastKeyCode = Keys.Space Or LastKeyCode = Keys.Return Then

                    ' When the last character appears in string resource 34466, the range is
                    ' widened one more word back, and its end is pulled in by one unit of the kind
                    ' named by resource 30008.
                    If InStr(StringResources.StringLookup.GetString(34466), LastLetter) > 0 Then
                        SelectionRange.moveStart("Word", -1)
                        SelectionRange.moveEnd(StringResources.StringLookup.GetString(30008), -1)
                    End If

                    'get handles to the start and end markup pointers of the word
                    Dim impStart As Solbevex.mshtml.IMarkupPointer, impEnd As Solbevex.mshtml.IMarkupPointer
                    MarkupServices.CreateMarkupPointer(impStart)
                    MarkupServices.CreateMarkupPointer(impEnd)
                    ' MoveToContainer places the new pointers in the document so that
                    ' MovePointersToRange can then position them over SelectionRange.
                    impStart.MoveToContainer(MarkupServices, -1)
                    impEnd.MoveToContainer(MarkupServices, -1)

                    'perform the actual move of the pointers to the supplied range to set the position
                    MarkupServices.MovePointersToRange(SelectionRange, impStart, impEnd)

                    Dim SpellState As EditAction
                    GetSegmentTracker().CheckText(CStr(CObj(SelectionRange).text), SpellState, Spell)
                    UpdateBusyState(GetSegmentTracker().IsBusy)
                    If Not SpellCheckHandler Is Nothing Then
                        SpellCheckHandler.Invoke(NotifyKind.LostFocus, CStr(CObj(SelectionRange).text), SpellState, Spell, ReplyState, ReplyText)
                    End If

                    If SpellState = EditAction.None Or ReplyState = EditAction.Replace Or ReplyState = EditAction.Delete Then
                        CheckHighlight(impStart, impEnd, True)

                        If ReplyState = EditAction.Replace Then
                            ' A pending highlight takes priority: the word is highlighted, the
                            ' flag is cleared, and ReplyText is not inserted.
                            If HighlightPending Then
                                HighlightRange(SelectionRange, impStart, impEnd)
                                HighlightPending = False
                            Else
                                ' Inside a font element the reply is parsed in a detached DIV and
                                ' only its plain InnerText is written. Elsewhere the reply is
                                ' pasted as HTML.
                                If SelectionRange.parentElement().tagName.ToLower = "font" Then
                                    Dim el As System.Windows.Forms.HtmlElement = Host.Document.CreateElement("DIV")
                                    el.InnerHtml = ReplyText
                                    CObj(SelectionRange).text = el.InnerText
                                    el = Nothing
                                Else
                                    SelectionRange.pasteHTML(ReplyText)
                                End If
                            End If
                        ElseIf ReplyState = EditAction.Delete Then
                            CObj(SelectionRange).text = Nothing
                        End If
                    Else
                        If Not CheckHighlight(impStart, impEnd, False) Then HighlightRange(SelectionRange, impStart, impEnd)
                    End If
                End If
                ' Keeps the normal path from falling into the error handler below.
                Exit Sub
EndCheckWord:
                If Not _errorHandler Is Nothing Then _errorHandler.Invoke("Error while checking a word of text", Err.GetException().Message)
            End Sub

            ''' <summary>
            ''' Used both as the tracker's verdict on a word (None means no error) and as the
            ''' callback's reply (Replace and Delete act on the word).
            ''' </summary>
            Public Enum EditAction
                None = 0
                GetSuggestions = 1
                Replace = 2
                Delete = 3
            End Enum

            Public Enum NotifyKind
                ResultOnly
                LostFocus
                InsertingHTMLAndText
            End Enum

            Private _segmentTracker As SegmentTracker
            Private _isBusy As Boolean
            Friend _toX, _toY, _clickButton As Integer

            Friend Function GetSegmentTracker() As SegmentTracker
                Return _segmentTracker
            End Function

            Friend Sub SetSegmentTracker(ByVal tracker As SegmentTracker)
                _segmentTracker = tracker
            End Sub

            ''' <summary>
            ''' Keeps the tracker's busy flag after a check: set while the last word needs a
            ''' correction.
            ''' </summary>
            Friend Sub UpdateBusyState(ByVal busy As Boolean)
                _isBusy = busy
            End Sub

            ''' <summary>
            ''' The word range that the last check at the cursor looked at.
            ''' </summary>
            Friend Function GetCurrentWord() As Solbevex.mshtml.IHTMLTxtRange
                Return _lastRange
            End Function

            Friend Function CanAddToDictionary() As Boolean
                ' True only after a check left the tracker busy and a range has been recorded.
                ' AddToDictionary clears the busy flag again.
                Return _isBusy AndAlso _lastRange IsNot Nothing
            End Function

            ''' <summary>
            ''' Creates the tracker if needed, adds the word through it, and clears _isBusy so that
            ''' CanAddToDictionary stays False until the next UpdateBusyState.
            ''' </summary>
            <System.Security.SecurityCritical()>
            <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
            Friend Sub AddToDictionary(ByVal Word As String)
                If GetSegmentTracker() Is Nothing Then
                    SetSegmentTracker(New SegmentTracker)
                    GetSegmentTracker().LanguageTag = LanguageTag
                End If
                GetSegmentTracker().AddToDictionary(Word)
                _isBusy = False
            End Sub

            ''' <summary>
            ''' Checks one range at the cursor, with markup pointers at its two ends.
            ''' </summary>
            <System.Security.SecurityCritical()>
            <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
            Friend Function CheckTxtRange(ByVal TxtRange As Solbevex.mshtml.IHTMLTxtRange) As String
                ' Builds markup pointers over TxtRange for CheckRange's highlighting. The range is
                ' recorded before the check, so GetCurrentWord returns it even if the check fails.
                ' With the default arguments CheckRange uses the callback path, not the dialog.
                Dim impStart As Solbevex.mshtml.IMarkupPointer, impEnd As Solbevex.mshtml.IMarkupPointer
                MarkupServices.CreateMarkupPointer(impStart)
                MarkupServices.CreateMarkupPointer(impEnd)
                impStart.MoveToContainer(MarkupServices, -1)
                impEnd.MoveToContainer(MarkupServices, -1)
                MarkupServices.MovePointersToRange(TxtRange, impStart, impEnd)
                _lastRange = TxtRange
                Return CheckRange(TxtRange, impStart, impEnd)
            End Function

            ''' <summary>
            ''' Matches a tag name against the list that Array.Exists walks.
            ''' </summary>
            Friend Class TagNameFilter
                Friend _targetWord As String

                Friend Function MatchesTarget(ByVal tagName As String) As Boolean
                    ' Ordinal comparison that ignores case, so "FONT" matches "font". Two Nothing
                    ' values count as equal, and Nothing against a string does not match.
                    Return String.Equals(tagName, _targetWord, StringComparison.OrdinalIgnoreCase)
                End Function
            End Class

        End Class

    End Class
End Namespace
