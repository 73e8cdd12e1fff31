' Spell-check highlighting for the nested HighlightContext of the HTML edit control.
' ExtractRangeHtml takes the current selection, widens it to a line, trims trailing characters,
' and sends the text through the segment tracker and the spell-check handler. It places markup
' pointers at the ends of the range and passes them to CheckHighlight, which finds the first
' stored highlight that overlaps them and can remove it; when none is found, HighlightRange adds a
' new one. The methods share the _highlights collection, the rendering services and the click
' coordinates, which are read when the selection ends in a line feed. The colour helpers turn OLE
' colour integers into HTML colour strings.
Imports System.Security
Imports System.Security.Permissions

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits System.Windows.Forms.UserControl

    Partial Friend Class HighlightContext


        ''' <summary>
        ''' ExtractRangeHtml treats this string as a set of characters: any trailing character of
        ''' the range found anywhere in it is trimmed off.
        ''' </summary>
        Private _htmlSource As String
        Private _document As HtmlDocument
        ''' <summary>
        ''' A 1-based VB Collection of HighlightEntry items, each holding start and end markup
        ''' pointers and a rendering segment; CheckHighlight reads and removes entries by index.
        ''' </summary>
        Private _highlights As Collection

        Private _renderingServices As mshtml.IHighlightRenderingServices
        ''' <summary>
        ''' The range most recently checked, stored after trimming and before the spell check runs.
        ''' </summary>
        Private _lastRange As mshtml.IHTMLTxtRange
        ''' <summary>
        ''' Copied onto a segment tracker only when ExtractRangeHtml has to create one.
        ''' </summary>
        Private _languageTag As String
        ''' <summary>
        ''' Client coordinates of the last click. When the selection ends in a line feed, they are
        ''' used to move the range to the clicked element.
        ''' </summary>
        Friend _clickX, _clickY As Integer

        <SecurityCritical>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Friend Function ExtractRangeHtml() As String
            ' Any failure, including a COM error from the range or markup calls, jumps to Handler.
            ' The function then returns whatever value was assigned before the error.
            On Error GoTo Handler
            Dim pStart As mshtml.IMarkupPointer
            Dim pEnd As mshtml.IMarkupPointer

            Dim sSearchLeft As String
            Dim sResultHTML As String
            Dim ResultHTML As String
            Dim ResultCode As EditAction
            Dim UserAction As EditAction

            ' The tracker is created lazily, so CheckText below always has an instance to call.
            If GetSegmentTracker() Is Nothing Then
                SetSegmentTracker(New SegmentTracker)
                GetSegmentTracker().LanguageTag = _languageTag
            End If


            ' A selection that begins with a line feed is not checked. The stored range is cleared
            ' and an empty result is returned.
            If Strings.Left(_document.DomDocument.selection.createRange().text, 1) = vbLf Then
                SelectionRange = Nothing
                Return vbNullString
            End If

            If Strings.Left(_document.DomDocument.selection.createRange().text, 1) <> vbLf Then
                SelectionRange = _document.DomDocument.selection.createRange()

                ' A selection ending in a line feed is moved to the click point, but only if the
                ' click lies within the body width and hits an element with content whose tag is
                ' not in the ignored list.
                If Strings.Right(_document.DomDocument.selection.createRange().text, 1) = vbLf Then
                    If _document.Body.ClientRectangle.Width >= _clickX Then
                        If _document.GetElementFromPoint(New Point(_clickX, _clickY)).InnerHtml <> Nothing AndAlso IsIgnoredTag(_document.GetElementFromPoint(New Point(_clickX, _clickY)).TagName) = False Then
                            SelectionRange.moveToPoint(_clickX, _clickY)
                        End If
                    End If
                End If
                ' Expanding by TextUnit_Line makes the check cover the whole visual line around
                ' the selection or click.
                SelectionRange.expand(mshtml.Constants.TextUnit.TextUnit_Line)
            End If

            If SelectionRange Is Nothing Then
                'but in this case there is no selected text
                ResultCode = Nothing
                sResultHTML = Nothing
                SpellCheckHandler?.Invoke(NotifyKind.InsertingHTMLAndText, "", ResultCode, sResultHTML, UserAction, ResultHTML)
                Return vbNullString
            End If

            'Strip trailing characters that are in the list
            sSearchLeft = Microsoft.VisualBasic.Strings.Right(SelectionRange.text, 1)
            ' Example: with _htmlSource containing "." and ",", the text "word.," loses "," and
            ' then "." and stops at "word". An emptied range compares equal to Nothing under VB
            ' string rules, so the function returns early instead of looping forever.
            Do While InStr(_htmlSource, sSearchLeft) > 0
                If InStr(_htmlSource, sSearchLeft) > 0 Then
                    SelectionRange.moveEnd(mshtml.Constants.TextUnit.TextUnit_Char, -1)
                End If
                If SelectionRange.text = Nothing Then
                    Return vbNullString
                End If
                sSearchLeft = Microsoft.VisualBasic.Strings.Right(SelectionRange.text, 1)
            Loop

            _lastRange = SelectionRange


            'now get start and end markup pointers for this highlight
            MarkupServices.CreateMarkupPointer(pStart)
            ' Both pointers are created before being positioned. MovePointersToRange then sets
            ' them to the exact ends of the range, and those ends are what CheckHighlight
            ' compares.
            MarkupServices.CreateMarkupPointer(pEnd)

            'now move the pointers to the container
            pStart.MoveToContainer(MarkupServices, -1)
            pEnd.MoveToContainer(MarkupServices, -1)

            'This finds the start and end of the range selected within the contenteditable
            MarkupServices.MovePointersToRange(SelectionRange, pStart, pEnd)

            ' CheckText fills ResultCode and sResultHTML by reference. These are passed on to the
            ' handler together with the trimmed text.
            GetSegmentTracker().CheckText(SelectionRange.text, ResultCode, sResultHTML)

            ' The control's busy state follows the tracker after every check.
            UpdateBusyState(GetSegmentTracker().IsBusy)

            SpellCheckHandler?.Invoke(NotifyKind.InsertingHTMLAndText, SelectionRange.text, ResultCode, sResultHTML, UserAction, ResultHTML)

            ' A zero result only removes an overlapping highlight. In that case no return value is
            ' set.
            If ResultCode = 0 Then
                CheckHighlight(pStart, pEnd, True)
            Else
                ' UserAction value 2 pastes ResultHTML over the range and exits without setting a
                ' return value, so the caller gets Nothing and the highlights are left as they
                ' are.
                If UserAction = 2 Then
                    'replace the range with the returned HTML
                    SelectionRange.pasteHTML(ResultHTML)
                    Exit Function
                ElseIf UserAction = 3 Then
                    'clear the text of the range
                    SelectionRange.text = Nothing
                End If

                ' After UserAction 3, this text has just been cleared, so the returned string is
                ' empty.
                ExtractRangeHtml = SelectionRange.text

                'Now go through the highlights and remove anyone we need to
                If CheckHighlight(pStart, pEnd, False) = False Then
                    'ok. More complicated so deal with it manually
                    HighlightRange(SelectionRange, pStart, pEnd)
                End If


            End If


            Exit Function
Handler:
            ' The error is reported through the callback rather than rethrown.
            _errorHandler?.Invoke("ShowErrorsForm", Err.GetException.Message)
        End Function

        ''' <summary>
        ''' Tells whether the element under the click point has a tag from the fixed list, in which
        ''' case the range is not moved there.
        ''' </summary>
        Private Function IsIgnoredTag(ByVal sTagName As String) As Boolean
            Dim lambdaargs As New TagNameFilter With {._targetWord = sTagName}
            ' The comparison is done by TagNameFilter.MatchesTarget against _targetWord; any
            ' exception counts as not ignored.
            Dim Elements() As String = New String() {"B", "BASE", "BASEFONT", "BDO", "BELL", "BIG", "BLOCKQUOTE", "BR", "HR", "I", "IMG", "INPUT", "MENU", "OBJECT", "OL", "OPTION", "P", "PARAM", "PICTURE", "PLAINTEXT"}
            Try
                Return Array.Exists(Elements, AddressOf lambdaargs.MatchesTarget)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Finds the first stored highlight whose pointers overlap the range from BS to BE. It
        ''' returns True if one exists and, when Remove is True, deletes it from the rendering
        ''' services and the collection. Only one highlight is handled per call.
        ''' </summary>
        <SecurityCritical>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Friend Function CheckHighlight(ByVal BS As mshtml.IMarkupPointer, ByVal BE As mshtml.IMarkupPointer, ByVal Remove As Boolean) As Boolean
            Dim lStartLeftOfBS As Long
            Dim lStartRightOrEqualBS As Long
            Dim lStartRightOfBS As Long
            Dim lStartLeftOrEqualBS As Long
            Dim lStartLeftOfBE As Long
            Dim lStartRightOfBE As Long
            Dim lStartRightOrEqualBE As Long
            Dim lStartLeftOrEqualBE As Long
            Dim lEndLeftOrEqualBS As Long
            Dim lEndRightOfBS As Long
            Dim lEndLeftOfBS As Long
            Dim lEndRightOrEqualBS As Long
            Dim lEndLeftOrEqualBE As Long
            Dim lEndRightOrEqualBE As Long
            Dim lEndLeftOfBE As Long
            Dim lEndRightOfBE As Long
            Dim lStartEqualBS As Long
            Dim lStartEqualBE As Long
            Dim lEndEqualBS As Long
            Dim lEndEqualBE As Long
            Dim Segment As HighlightEntry

            ' Without a collection, nothing can overlap, so a caller such as ExtractRangeHtml will
            ' add a new highlight.
            If _highlights Is Nothing Then
                Return False
            End If

            'I need to go through the highlights. Am only doing one at a time here so we could
            'have a lot of different ones
            For p = _highlights.Count To 1 Step -1

                ' The loop runs from Count down to 1 because Collection indices are 1-based, and
                ' going backwards keeps earlier indices valid after Remove(p).
                Segment = _highlights(p)

                ' Each comparison writes its answer into a flag, and the tests below treat 1 as
                ' true. A failure in any comparison reports the error and returns False, as if no
                ' highlight overlapped.
                Try
                    'this should cycle through the highlights looking for some range end point between our start and end
                    'This is the easy bit - is there one covering our range?
                    Segment.StartPointer.IsLeftOf(BS, lStartLeftOfBS)
                    Segment.StartPointer.IsLeftOfOrEqualTo(BS, lStartLeftOrEqualBS)
                    Segment.StartPointer.IsRightOf(BS, lStartRightOfBS)
                    Segment.StartPointer.IsRightOfOrEqualTo(BS, lStartRightOrEqualBS)
                    Segment.StartPointer.IsEqualTo(BS, lStartEqualBS)

                    Segment.StartPointer.IsLeftOf(BE, lStartLeftOfBE)
                    Segment.StartPointer.IsLeftOfOrEqualTo(BE, lStartLeftOrEqualBE)
                    Segment.StartPointer.IsRightOf(BE, lStartRightOfBE)
                    Segment.StartPointer.IsRightOfOrEqualTo(BE, lStartRightOrEqualBE)
                    Segment.StartPointer.IsEqualTo(BE, lStartEqualBE)

                    Segment.EndPointer.IsLeftOf(BS, lEndLeftOfBS)
                    Segment.EndPointer.IsLeftOfOrEqualTo(BS, lEndLeftOrEqualBS)
                    Segment.EndPointer.IsRightOf(BS, lEndRightOfBS)
                    Segment.EndPointer.IsRightOfOrEqualTo(BS, lEndRightOrEqualBS)
                    Segment.EndPointer.IsEqualTo(BS, lEndEqualBS)

                    Segment.EndPointer.IsLeftOf(BE, lEndLeftOfBE)
                    Segment.EndPointer.IsLeftOfOrEqualTo(BE, lEndLeftOrEqualBE)
                    Segment.EndPointer.IsRightOf(BE, lEndRightOfBE)
                    Segment.EndPointer.IsRightOfOrEqualTo(BE, lEndRightOrEqualBE)
                    Segment.EndPointer.IsEqualTo(BE, lEndEqualBE)


                Catch ex As Exception
                    _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                    Return False
                End Try

                ' The cases are tried in order and the first match wins. Example: a highlight from
                ' 5 to 15 against a range from 10 to 30 fails this test but matches the next one.
                ' A highlight from 10 to 20 against a range from 20 to 30 only touches the range
                ' and matches no case.
                If lStartEqualBS = 1 Or lEndEqualBE = 1 Then
                    'the highlight starts or ends at the same place as the range
                    If Remove = True Then
                        ' An error during removal is reported, but the function still returns True
                        ' because the overlap was found.
                        Try
                            'remove the highlight over the found range
                            Segment.RemoveFormatting(_renderingServices)
                            _renderingServices.RemoveSegment(Segment.Segment)
                            _highlights.Remove(p)
                        Catch ex As Exception
                            _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                        End Try
                    End If
                    Return True
                ElseIf lStartLeftOfBS = 1 AndAlso lEndLeftOfBE = 1 AndAlso lEndRightOfBS = 1 Then
                    'the highlight overlaps the start of the range
                    If Remove = True Then
                        Try
                            'remove the highlight over the found range
                            Segment.RemoveFormatting(_renderingServices)
                            _renderingServices.RemoveSegment(Segment.Segment)
                            _highlights.Remove(p)
                        Catch ex As Exception
                            _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                        End Try
                    End If
                    Return True
                ElseIf lStartRightOfBS = 1 AndAlso lEndRightOfBE = 1 AndAlso lStartLeftOfBE = 1 Then
                    'the highlight overlaps the end of the range
                    If Remove = True Then
                        Try
                            'remove the highlight over the found range
                            Segment.RemoveFormatting(_renderingServices)
                            _renderingServices.RemoveSegment(Segment.Segment)
                            _highlights.Remove(p)
                        Catch ex As Exception
                            _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                        End Try
                    End If
                    Return True
                ElseIf lStartLeftOfBS = 1 AndAlso lEndRightOfBE = 1 Then
                    'the highlight covers the whole range
                    If Remove = True Then
                        Try
                            'remove the highlight over the found range
                            Segment.RemoveFormatting(_renderingServices)
                            _renderingServices.RemoveSegment(Segment.Segment)
                            _highlights.Remove(p)
                        Catch ex As Exception
                            _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                        End Try
                    End If
                    Return True
                ElseIf lStartRightOfBS = 1 AndAlso lEndLeftOfBE = 1 Then
                    'the highlight lies inside the range
                    If Remove = True Then
                        Try
                            'remove the highlight over the found range
                            Segment.RemoveFormatting(_renderingServices)
                            _renderingServices.RemoveSegment(Segment.Segment)
                            _highlights.Remove(p)
                        Catch ex As Exception
                            _errorHandler?.Invoke("ShowErrorsForm", ex.Message)
                        End Try
                    End If
                    Return True
                End If
            Next

            ' No highlight overlapped, or every one only touched or lay outside the range.
            Return False

        End Function

        ''' <summary>
        ''' An OLE value of 0 would translate to black, so it is mapped to "transparent" instead.
        ''' Any conversion error yields an empty string.
        ''' </summary>
        Private Function OleColorToHtmlOrDefault(ByVal theColour As Integer) As String
            Try
                If theColour = 0 Then
                    Return "transparent"
                End If
                ' OLE colours keep red in the low byte and blue in the high byte, so &H0000FF is
                ' red.
                Return System.Drawing.ColorTranslator.ToHtml(ColorTranslator.FromOle(theColour))
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Same as OleColorToHtmlOrDefault, except that 0 is converted normally rather than treated
        ''' as transparent.
        ''' </summary>
        Private Function OleColorToHtml(ByVal theColour As Integer) As String
            Try
                Return System.Drawing.ColorTranslator.ToHtml(ColorTranslator.FromOle(theColour))
            Catch
                Return ""
            End Try
        End Function

    End Class
End Class
End Namespace
