' Spell checks the body or a given element of a hosted browser document by walking it word by word
' with MSHTML markup pointers, and underlines words by adding highlight segments through the
' document's rendering services. HighlightContext takes the document's COM service interfaces in
' its constructor. Its entry points clear earlier highlights when checking a whole document, run
' SpellCheckElement, and then call the completion callback, passing failures to the error callback
' instead of throwing them. SegmentTracker separately holds a spell-checker factory and one
' checker for the current language tag, built when LanguageTag is set or when a word is added, and
' it raises InitializationStepError when setup fails. Option Strict Off permits the late-bound use
' of htmlText, the selection and the render style object.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Collections
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports Solbevex.mshtml

Imports System.Runtime.InteropServices

Namespace Solbevex
Partial Public Class HTMLEditControl

    Inherits UserControl

    Partial Friend Class HighlightContext
#Region "Private Class-Level Variables"
        ''' <summary>
        ''' Supplies createRenderStyle for HighlightRange.
        ''' </summary>
        Private _htmlDocument4 As IHTMLDocument4
        ''' <summary>
        ''' Turns markup pointers into display pointers, which AddSegment requires.
        ''' </summary>
        Private _displayServices As IDisplayServices
        ''' <summary>
        ''' Called after SpellCheckHTMLDocument or SpellCheckHTMLElement finishes; when it is
        ''' Nothing the call is skipped.
        ''' </summary>
        Private _completionHandler As CompletionNotifier
#End Region

        ''' <summary>
        ''' The two ByRef parameters let the handler hand back the action and word actually chosen.
        ''' </summary>
        Public Delegate Sub SpellCheckCallback(ByVal UserInterfaceAction As NotifyKind,
        ByVal WordToCheck As String, ByVal SuggestedAction As EditAction,
        ByVal SuggestedReplacementWords As String, ByRef ActualAction As EditAction,
        ByRef ActualWord As String)

        Public Delegate Sub CompletionNotifier()


        ''' <summary>
        ''' Source names the failing step, for example "HighlightRange", or "Spell check word: "
        ''' followed by the word when the call comes from ReportError.
        ''' </summary>
        Public Delegate Sub ErrorCallback(ByVal Source As String,
        ByVal errorMessage As String)

        ''' <summary>
        ''' Checks the spelling in the browser's document, whose markup, display and rendering
        ''' services it uses; each result goes to spellCheck and each error to errors.
        ''' </summary>
        Friend Sub New(ByVal browser As Browsing.ExtendedWebBrowser, ByVal spellCheck As SpellCheckCallback,
        ByVal errors As ErrorCallback)
            Host = browser
            _document = browser.Document
            ' All four casts query interfaces on the same DomDocument object, and the constructor
            ' has no error handler, so a document that lacks one of them makes this constructor
            ' throw.
            MarkupServices = CType(_document.DomDocument, IMarkupServices)
            _displayServices = CType(_document.DomDocument, IDisplayServices)
            _renderingServices = CType(_document.DomDocument, IHighlightRenderingServices)
            _htmlDocument4 = CType(_document.DomDocument, IHTMLDocument4)
            SpellCheckHandler = spellCheck
            _errorHandler = errors
        End Sub


        ''' <summary>
        ''' Underlines the text between pStart and pEnd with a new render style and records the
        ''' segment in _highlights so a later SpellCheckHTMLDocument can remove it; colours come
        ''' from the current range's command values.
        ''' </summary>
        <System.Security.SecurityCritical()>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
        Friend Sub HighlightRange(ByVal rangCurrent As IHTMLTxtRange, ByVal pStart As IMarkupPointer,
        ByVal pEnd As IMarkupPointer)
            ' Any COM failure jumps to ErrHandler, which reports it through the error callback
            ' instead of throwing.
            On Error GoTo ErrHandler
            Dim hlSegment As IHighlightSegment
            Dim sStyle As Object
            Dim pdStart As IDisplayPointer
            Dim pdEnd As IDisplayPointer

            'create display pointers for start and end pointers
            _displayServices.CreateDisplayPointer(pdStart)
            ' AddSegment works on display positions, so each markup pointer is mirrored by a
            ' display pointer first.
            pdStart.MoveToMarkupPointer(pStart, Nothing)

            _displayServices.CreateDisplayPointer(pdEnd)
            pdEnd.MoveToMarkupPointer(pEnd, Nothing)

            'create rendering style object
            sStyle = _htmlDocument4.createRenderStyle(Nothing)
            ' sStyle is declared as Object, so these property sets are bound by name at run time.
            sStyle.textDecoration = "underline"
            ' queryCommandValue returns a variant, which CInt converts before the colour helpers
            ' turn it into an HTML colour.
            sStyle.textBackgroundColor = OleColorToHtmlOrDefault(CInt(rangCurrent.queryCommandValue("ForeThemeColor")))
            sStyle.textDecorationColor = OleColorToHtml(CInt(rangCurrent.queryCommandValue("ForeColor")))
            sStyle.fontVariant = "small-caps"
            sStyle.behavior = "url(spellcheck.htc)"
            sStyle.cursor = "hand"

            'add highlight segment
            _renderingServices.AddSegment(pdStart, pdEnd, sStyle, hlSegment)

            'store the highlight information in the collection
            If _highlights Is Nothing Then
                ' Created on first use; SpellCheckHTMLDocument sets it back to Nothing after
                ' clearing it.
                _highlights = New Collection
            End If

            Dim entry As New HighlightEntry
            With entry

                .Segment = hlSegment
                .EndPointer = pEnd
                .StartPointer = pStart
                ' Keeps the range's HTML text as it was when the highlight was made.
                .MarkupId = CObj(rangCurrent).htmlText
                .RenderingServices = _renderingServices

            End With
            ' Collection indexes start at 1, which the removal loop in SpellCheckHTMLDocument
            ' relies on.
            _highlights.Add(entry)

            ' From here, release failures are ignored so cleanup cannot reach ErrHandler once the
            ' entry is stored; pStart and pEnd stay alive because the entry holds them.
            On Error Resume Next
            If Not sStyle Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(sStyle)
            If Not pdStart Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(pdStart)
            If Not pdEnd Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(pdEnd)

            Exit Sub
ErrHandler:
            If Not _errorHandler Is Nothing Then
                _errorHandler("HighlightRange",
                             Err.GetException.Message)
            End If

        End Sub


        ' PURPOSE: Performs spell checking on the current document
        Friend Sub SpellCheckHTMLDocument(ShowDialog As Boolean)

            On Error GoTo ErrHandler
            Dim body As HtmlElement
            Dim x As Integer
            body = _document.Body

            ' With no body, the method returns without calling either the completion or the error
            ' callback.
            If body Is Nothing Then Exit Sub

            ' If the highlights collection exists, go to each segment
            ' and remove each one.
            If Not _highlights Is Nothing Then
                ' Remove highlighting from the document
                For x = _highlights.Count To 1 Step -1
                    ' Counting down from Count keeps every remaining index valid; with three
                    ' entries, removing 3, then 2, then 1 never shifts one still to be visited.
                    DirectCast(_highlights.Item(x), HighlightEntry).
                    RemoveFormatting(_renderingServices)
                    _highlights.Remove((x))
                Next x

                ' The emptied collection is dropped so HighlightRange builds a fresh one on the
                ' next highlight.
                _highlights = Nothing
            End If


            ' DomElement is late bound and is converted to IHTMLElement when passed.
            SpellCheckElement(body.DomElement, ShowDialog)

            ' SpellCheckElement traps its own errors and returns normally, so this callback runs
            ' even after a failed or aborted walk.
            If Not _completionHandler Is Nothing Then
                _completionHandler()
            End If

            Exit Sub
ErrHandler:
            If Not _errorHandler Is Nothing Then
                _errorHandler("SpellCheckHTMLDocument",
                             Err.GetException.Message)
            End If

        End Sub

        ' PURPOSE: Performs spell checking on the specifed dom element and
        '          all child nodes
        Friend Sub SpellCheckHTMLElement(Element As Object, ShowDialog As Boolean)

            On Error GoTo ErrHandler

            ' A missing element is reported as an error message rather than raised as an
            ' exception.
            If Not Element Is Nothing Then

                ' Element is an Object; converting it to IHTMLElement at the call fails for other
                ' objects, and that failure lands in ErrHandler.
                SpellCheckElement(Element, ShowDialog)
                If Not _completionHandler Is Nothing Then
                    _completionHandler()
                End If

            Else
                If Not _errorHandler Is Nothing Then
                    _errorHandler("SpellCheckHTMLElement",
                                 "Element not supplied.")
                End If
            End If

            Exit Sub
ErrHandler:
            If Not _errorHandler Is Nothing Then
                _errorHandler("SpellCheckHTMLElement",
                             Err.GetException.Message)
            End If

        End Sub

        ' PURPOSE: performs the guts of the spell check
        <System.Security.SecurityCritical()>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
        Private Sub SpellCheckElement(ByVal oElement As IHTMLElement, ByVal ShowDialog As Boolean)
            On Error GoTo ErrHandler
            Dim startPointer As IMarkupPointer
            Dim pEndParent As IMarkupPointer
            Dim testPointer As IMarkupPointer

            Dim position As Long
            Dim rang As IHTMLTxtRange
            Dim abortCompletely As Boolean
            Dim aCorrectedWord As String
            Dim rangStart As IMarkupPointer
            Dim rangEnd As IMarkupPointer

            ' Reset on every call, so IgnoredWords and ReplacementTable start cleared for each
            ' element checked.
            IgnoredWords = Nothing
            ReplacementTable = New Hashtable

            ' One text range is reused for every word; MoveRangeToPointers repositions it each
            ' pass.
            rang = _document.DomDocument.selection.createRange()

            MarkupServices.CreateMarkupPointer(startPointer)
            MarkupServices.CreateMarkupPointer(pEndParent)
            MarkupServices.CreateMarkupPointer(testPointer)
            ' -1 passes True for the at-start argument before each pointer is placed relative to
            ' the element.
            startPointer.MoveToContainer(MarkupServices, -1)
            pEndParent.MoveToContainer(MarkupServices, -1)
            testPointer.MoveToContainer(MarkupServices, -1)

            ' Start and end begin just inside the element's opening tag, and testPointer sits just
            ' inside its closing tag as the limit of the walk.
            startPointer.MoveAdjacentToElement(oElement, ELEM_ADJ.ELEM_ADJ_AfterBegin)
            pEndParent.MoveAdjacentToElement(oElement, ELEM_ADJ.ELEM_ADJ_AfterBegin)
            testPointer.MoveAdjacentToElement(oElement, ELEM_ADJ.ELEM_ADJ_BeforeEnd)

            ' IsLeftOf writes 1 into position while pEndParent is still left of testPointer; the
            ' loop runs until that stops being 1.
            pEndParent.IsLeftOf(testPointer, position)
            Do While position = 1
                ' Each pass moves startPointer to the next word's start and pEndParent to that
                ' word's end, so the pair brackets one word at a time.
                startPointer.MoveUnit(TextUnits.MoveUnit.MOVEUNIT_NEXTWORDBEGIN)

                pEndParent.MoveUnit(TextUnits.MoveUnit.MOVEUNIT_NEXTWORDEND)

                MarkupServices.MoveRangeToPointers(startPointer, pEndParent,
                rang)

                ' In Visual Basic an empty string compares equal to Nothing, so ranges with empty
                ' HTML are skipped as well as missing ones.
                If CObj(rang).htmlText <> Nothing Then
                    MarkupServices.CreateMarkupPointer(rangStart)
                    MarkupServices.CreateMarkupPointer(rangEnd)

                    'create back-up pointers for finding suggestions
                    'if word is corrected
                    rangStart.MoveToPointer(startPointer)
                    rangEnd.MoveToPointer(pEndParent)

                    ' The returned string is written into the document below when it is not empty;
                    ' abortCompletely coming back True ends the walk.
                    aCorrectedWord = CheckRange(rang, rangStart, rangEnd, True, ShowDialog, abortCompletely)

                    If abortCompletely = True Then

                        position = 0
                        ' On abort, the copies made for this word are released here because the
                        ' loop ends before any further use.
                        If Not rangStart Is Nothing Then
                            Runtime.InteropServices.Marshal.ReleaseComObject(rangStart)
                        End If

                        If Not rangEnd Is Nothing Then
                            Runtime.InteropServices.Marshal.ReleaseComObject(rangEnd)
                        End If

                        Exit Do

                    End If

                    If aCorrectedWord <> Nothing Then
                        Dim aLocatedPhrase As IHTMLTxtRange
                        ' A fresh range is moved over the same word bounds, and its HTML is
                        ' replaced with the corrected text.
                        aLocatedPhrase = _document.DomDocument.selection.createRange()

                        MarkupServices.MoveRangeToPointers(startPointer, pEndParent, aLocatedPhrase)
                        CObj(aLocatedPhrase).htmlText = aCorrectedWord

                        aLocatedPhrase.collapse(True)
                        aLocatedPhrase.expand("TextEdit")

                        ' move the end parent pointer to match 
                        ' the new range
                        pEndParent.MoveUnit(TextUnits.MoveUnit.MOVEUNIT_NEXTWORDEND)
                    End If

                End If

                ' Tested again after each word; once pEndParent reaches or passes the closing-tag
                ' limit, position is no longer 1 and the loop ends.
                pEndParent.IsLeftOf(testPointer, position)
            Loop


            ' Release failures are ignored so cleanup cannot jump to ErrHandler.
            On Error Resume Next
            If Not rang Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(rang)
            If Not startPointer Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(startPointer)
            If Not pEndParent Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(pEndParent)
            If Not testPointer Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(testPointer)
            Exit Sub
' Reports the error and returns normally, so callers carry on to their completion callback.
ErrHandler:
            If Not _errorHandler Is Nothing Then
                _errorHandler("SpellCheckElement",
                             Err.GetException.Message)
            End If


        End Sub

        ''' <summary>
        ''' Puts the word into Source so the handler can tell which word failed; the word "teh"
        ''' gives Source "Spell check word: teh".
        ''' </summary>
        Private Sub ReportError(ByVal aCurrentWord As String, ByVal errorMessage As String)
            If Not _errorHandler Is Nothing Then
                _errorHandler("Spell check word: " & aCurrentWord,
                             errorMessage)
            End If

        End Sub


        Friend Sub DoNothing()


        End Sub
    End Class

    Partial Friend Class SegmentTracker

        ''' <summary>
        ''' The factory object as created; _spellerFactory holds the same object through its
        ''' interface.
        ''' </summary>
        Private _comSpeller As SpellerInterop.SpellCheckerFactory
        Private _spellerFactory As SpellerInterop.ISpellCheckerFactory
        ''' <summary>
        ''' The checker for the current language; it is released and rebuilt each time LanguageTag
        ''' is assigned.
        ''' </summary>
        Private _activeChecker As SpellerInterop.ISpellChecker
        Private _languageTag As String
        ''' <summary>
        ''' True only when a checker exists after the last LanguageTag assignment or GetChecker
        ''' call.
        ''' </summary>
        Private _isReady As Boolean
        Friend Event InitializationStepError As ErrorCallback
        ''' <summary>
        ''' Stored for callers through IsBusy; nothing in this class sets it on its own.
        ''' </summary>
        Private _isBusy As Boolean

        Friend Property IsBusy() As Boolean
            Get
                Return _isBusy
            End Get
            Set(ByVal Value As Boolean)
                _isBusy = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing is created here; the factory and checker are built when LanguageTag is set or a
        ''' word is added.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _comSpeller = Nothing
            _spellerFactory = Nothing
            _activeChecker = Nothing

        End Sub

        Friend Property LanguageTag() As String
            Get
                Return _languageTag
            End Get
            Set(ByVal Value As String)
                ' Every assignment releases the current checker and builds a new one, even when
                ' the tag does not change.
                _languageTag = Value


                ' Set to True provisionally; each failure path below sets it to False, and the
                ' last line recomputes it.
                _isReady = True

                If Not _activeChecker Is Nothing Then
                    Try
                        ' A failed release is ignored because the reference is dropped on the next
                        ' line anyway.
                        Runtime.InteropServices.Marshal.ReleaseComObject(_activeChecker)
                    Catch
                    End Try

                    _activeChecker = Nothing
                End If

                Try
                    ' The factory is created once and reused by later assignments.
                    If _comSpeller Is Nothing Then
                        _comSpeller = New SpellerInterop.SpellCheckerFactory
                        _spellerFactory = _comSpeller
                    End If
                Catch ex As System.Exception
                    RaiseEvent InitializationStepError("AppInitialization",
                                                        ex.Message)
                    _isReady = False
                    Exit Property
                End Try

                Try
                    ' If the checking object has not been instantiated yet, then create it.
                    If _activeChecker Is Nothing Then
                        ' A tag of "en-US" is replaced by CultureHelper.GetUICultureName(); any
                        ' other tag is passed through as given.
                        If _languageTag = "en-US" Then
                            _activeChecker = GetChecker(CultureHelpers.CultureHelper.GetUICultureName())
                        Else
                            _activeChecker = GetChecker(Me.LanguageTag)
                        End If
                    End If

                Catch ex As System.Exception
                    RaiseEvent InitializationStepError("SpellerCreate",
                                                        ex.Message)
                    _isReady = False
                    Exit Property
                End Try

                ' GetChecker reports its own failures and returns Nothing, and then no checker is ready.
                _isReady = _activeChecker IsNot Nothing
            End Set
        End Property

        ''' <summary>
        ''' Returns a checker for the tag, or Nothing after raising InitializationStepError; a
        ''' Nothing tag falls back to the UI culture name. It also sets _isReady as a side effect.
        ''' </summary>
        <System.Security.SecurityCritical()>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
        Private Function GetChecker(ByVal LanguageTag As String) As SpellerInterop.ISpellChecker

            _isReady = True

            Dim tester As SpellerInterop.ISpellChecker

            Try

                If LanguageTag Is Nothing Then LanguageTag = CultureHelpers.CultureHelper.GetUICultureName()

                ' An unsupported tag returns 0 and is turned into an exception, so a single Catch
                ' reports it; for "fr-FR" the message reads "Dictionary fr-FR is not supported."
                If _spellerFactory.IsSupported(LanguageTag) = 0 Then
                    Throw New System.Exception("Dictionary " & LanguageTag & " is not supported.")
                End If

                tester = _spellerFactory.CreateSpellChecker(LanguageTag)

            Catch ex As System.Exception
                RaiseEvent InitializationStepError("SpellerGetChecker",
                                                    ex.Message)
                _isReady = False
                tester = Nothing
            End Try

            Return tester

        End Function

        ''' <summary>
        ''' Builds the factory and checker when needed, using the same "en-US" rule as the
        ''' LanguageTag setter, then adds the word; any failure is raised as
        ''' "SpellerAddWordToDictionary".
        ''' </summary>
        <System.Security.SecurityCritical()>
        <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
        Friend Sub AddToDictionary(ByVal Word As String)

            Try
                If _comSpeller Is Nothing Then
                    _comSpeller = New SpellerInterop.SpellCheckerFactory
                    _spellerFactory = _comSpeller
                End If

                If _activeChecker Is Nothing Then
                    ' If LanguageTag was never set, it is Nothing rather than "en-US", so
                    ' GetChecker receives Nothing and falls back to the UI culture name.
                    If LanguageTag = "en-US" Then
                        _activeChecker = GetChecker(CultureHelpers.CultureHelper.GetUICultureName())
                    Else
                        _activeChecker = GetChecker(Me.LanguageTag)
                    End If
                End If

                ' When GetChecker returned Nothing, this call throws, and the Catch below reports
                ' it.
                _activeChecker.Add(Word)

            Catch ex As System.Exception
                RaiseEvent InitializationStepError("SpellerAddWordToDictionary",
                                                    ex.Message)
                Exit Sub
            End Try

        End Sub
    End Class

End Class
End Namespace
