' Wraps the Windows Spell Checking COM API for the editor's segment tracker, and declares the
' event delegates and small data types the HTML edit control exposes. CheckText creates the shared
' factory on first use and picks a checker for LanguageTag, or for the UI culture when the tag
' equals the first entry GetAvailableLanguages returns. It then walks each reported error and
' passes the needed edit back through its ByRef action and replacement. GetAvailableLanguages uses
' the same factory and clears _isReady when the factory cannot be created, after which CheckText
' returns early. COM enumerators are released as soon as they are replaced, and again in Finally
' blocks.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Text

Namespace Solbevex
Partial Public Class HTMLEditControl
    Inherits UserControl

    Partial Friend Class SegmentTracker

        ''' <summary>
        ''' Called with a resource-looked-up source string and the exception message when factory
        ''' creation, checker creation or checking fails; while it is unset, those failures pass
        ''' silently.
        ''' </summary>
        Private _errorCallback As ErrorCallback

        ''' <summary>
        ''' Only an error that needs an edit writes action and replacement, so with no errors, no
        ''' checker or an early failure the caller's values stay untouched; since every error is
        ''' visited, the values left come from the last error that set them. LinkDemand requires the
        ''' immediate caller to hold unmanaged-code permission under .NET Framework code access
        ''' security.
        ''' </summary>
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Friend Sub CheckText(ByVal input As String, ByRef action As HighlightContext.EditAction, ByRef replacement As String)
            Dim spellingError As SpellerInterop.ISpellingError = Nothing
            Dim errors As SpellerInterop.IEnumSpellingError = Nothing
            Dim suggestions As SpellerInterop.IEnumString = Nothing

            ' Cleared first, so it ends True only if some error in this call asked for Delete,
            ' Replace or suggestions.
            IsBusy = False

            ' Visual Basic compares a Nothing string as empty, so both Nothing and an empty input
            ' skip all the work.
            If input <> Nothing Then
                Dim suggestionList As New StringBuilder(input.Length * 10)
                Try
                    Try
                        ' The factory is shared with GetAvailableLanguages; _spellerFactory is the
                        ' same COM object seen through its interface.
                        If _comSpeller Is Nothing Then
                            _comSpeller = New SpellerInterop.SpellCheckerFactory()
                            _spellerFactory = CType(_comSpeller, SpellerInterop.ISpellCheckerFactory)
                        End If
                    Catch ex As Exception
                        _errorCallback?.Invoke(StringResources.StringLookup.GetString(35188), ex.Message)
                        Return
                    End Try

                    ' GetAvailableLanguages clears _isReady when it cannot create the factory;
                    ' while _isReady is False, nothing is checked.
                    If Not _isReady Then
                        Return
                    End If

                    Try
                        ' The checker is built once and then cached, so a later change to
                        ' LanguageTag has no effect while _activeChecker is set. A tag equal to
                        ' resource 20130, which is also the first entry of GetAvailableLanguages,
                        ' selects the UI culture's name instead.
                        If _activeChecker Is Nothing Then
                            If LanguageTag = StringResources.StringLookup.GetString(20130) Then
                                _activeChecker = GetChecker(CultureHelpers.CultureHelper.GetUICultureName())
                            Else
                                _activeChecker = GetChecker(LanguageTag)
                            End If
                        End If
                    Catch ex As Exception
                        _errorCallback?.Invoke(StringResources.StringLookup.GetString(35252), ex.Message)
                        Return
                    End Try

                    If _activeChecker Is Nothing Then
                        Return
                    End If

                    ' Check returns an enumerator of errors, each holding a StartIndex and a
                    ' Length into input; the loop pulls them one at a time until Next returns
                    ' Nothing.
                    errors = _activeChecker.Check(input)

                    Do
                        ' The previous error's COM reference is released before the next one is
                        ' fetched, so only one is held at a time; setting it to Nothing keeps the
                        ' Finally block from releasing it a second time.
                        If spellingError IsNot Nothing Then
                            Marshal.ReleaseComObject(spellingError)
                            spellingError = Nothing
                        End If

                        spellingError = errors.Next()
                        If spellingError Is Nothing Then
                            Exit Do
                        End If

                        ' StartIndex and Length are unsigned and go through CInt; an out-of-range
                        ' pair makes Substring throw into the outer Catch. Example: for input "a
                        ' teh b", an error at 2 with length 3 gives "teh".
                        Dim misspelled As String = input.Substring(CInt(spellingError.StartIndex), CInt(spellingError.Length))

                        ' CorrectiveAction.None matches no Case, so such an error changes nothing.
                        Select Case spellingError.CorrectionType
                            Case SpellerInterop.CorrectiveAction.Delete
                                IsBusy = True
                                action = HighlightContext.EditAction.Delete

                            Case SpellerInterop.CorrectiveAction.Replace
                                IsBusy = True
                                action = HighlightContext.EditAction.Replace
                                replacement = spellingError.Replacement

                            Case SpellerInterop.CorrectiveAction.GetSuggestions
                                IsBusy = True
                                action = HighlightContext.EditAction.GetSuggestions

                                If suggestions IsNot Nothing Then
                                    Marshal.ReleaseComObject(suggestions)
                                    suggestions = Nothing
                                End If

                                ' The previous error's suggestion enumerator is released first,
                                ' for the same reason as spellingError.
                                suggestions = _activeChecker.Suggest(misspelled)

                                ' Each error's suggestions start a new list.
                                suggestionList.Clear()
                                Dim count As Integer = 0
                                ' Each Next call fetches at most one suggestion, and the loop
                                ' stops when fetched is not 1. Each suggestion, the last one
                                ' included, is followed by the separator from resource 10272.
                                Do
                                    Dim suggestion As String
                                    Dim fetched As UInteger = 0
                                    suggestions.Next(1UI, suggestion, fetched)
                                    If fetched <> 1 Then
                                        Exit Do
                                    End If
                                    suggestionList.Append(suggestion & StringResources.StringLookup.GetString(10272))
                                    count += 1
                                Loop

                                replacement = suggestionList.ToString()

                                ' A single suggestion becomes a direct replacement with its
                                ' trailing separator stripped, because String.Replace with a
                                ' Nothing new value removes the matches. Example: only "the" comes
                                ' back, so "the" plus the separator becomes "the" and the action
                                ' becomes Replace. Two suggestions stay a separator-joined list
                                ' under GetSuggestions.
                                If count = 1 Then
                                    action = HighlightContext.EditAction.Replace
                                    replacement = replacement.Replace(StringResources.StringLookup.GetString(10272), Nothing)
                                End If
                        End Select
                    Loop

                Catch ex As Exception
                    ' Any COM or range failure while checking is reported here; action and
                    ' replacement may already hold values from errors handled before the failure.
                    _errorCallback?.Invoke(StringResources.StringLookup.GetString(35490), ex.Message)
                    Return
                Finally
                    ' Runs on every exit, the early Returns included, and releases the COM objects
                    ' still held; errors from the release are ignored so they cannot replace the
                    ' outcome.
                    Try
                        If spellingError IsNot Nothing Then
                            Marshal.ReleaseComObject(spellingError)
                        End If
                        If errors IsNot Nothing Then
                            Marshal.ReleaseComObject(errors)
                        End If
                        If suggestions IsNot Nothing Then
                            Marshal.ReleaseComObject(suggestions)
                        End If
                    Catch ex As Exception
                    End Try
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Returns the resource 20130 string at index 0, followed by the supported tags in
        ''' enumeration order; for example, three tags give a four-element array, and with no tags
        ''' the array holds only that entry. Returns Nothing if enumeration fails, or if the factory
        ''' cannot be created, which also clears _isReady.
        ''' </summary>
        Friend Function GetAvailableLanguages() As String()
            Dim index As Integer
            Dim language As String
            Dim languages(0) As String
            Dim enumerator As SpellerInterop.IEnumString

            Try
                If _comSpeller Is Nothing Then
                    _comSpeller = New SpellerInterop.SpellCheckerFactory()
                    _spellerFactory = CType(_comSpeller, SpellerInterop.ISpellCheckerFactory)
                End If
            Catch ex As Exception
                _errorCallback?.Invoke(StringResources.StringLookup.GetString(35188), ex.Message)
                _isReady = False
                Return Nothing
            End Try

            Try
                enumerator = _spellerFactory.SupportedLanguages
                languages(0) = StringResources.StringLookup.GetString(20130)

                Do
                    Dim fetched As UInteger = 0
                    enumerator.Next(1UI, language, fetched)
                    If fetched <> 1 Then
                        Exit Do
                    End If

                    If language IsNot Nothing Then
                        ReDim Preserve languages(index + 1)
                        languages(index + 1) = language
                    End If

                    index += 1
                Loop
            Catch ex As Exception
                languages = Nothing
            End Try

            Return languages
        End Function

        ''' <summary>
        ''' Signature of _errorCallback: Source is the context string looked up from resources, and
        ''' Description is the exception message.
        ''' </summary>
        Friend Delegate Sub ErrorCallback(ByVal Source As String, ByVal Description As String)

    End Class

    Partial Friend Class SpellerInterop

        ''' <summary>
        ''' The Windows spell checker factory's coclass; a new one is the factory itself.
        ''' </summary>
        <ComImport()>
        <Guid("7AB36653-1796-484B-BDFA-E74F1DB7C1DC")>
        <ClassInterface(ClassInterfaceType.None)>
        Public Class SpellCheckerFactory
        End Class

        ''' <summary>
        ''' How a spelling error is to be corrected (the API's CORRECTIVE_ACTION).
        ''' </summary>
        Public Enum CorrectiveAction
            ''' <summary>
            ''' The values must keep this numbering, because CorrectionType returns the raw integer
            ''' that CheckText's Select Case compares.
            ''' </summary>
            None = 0
            GetSuggestions = 1
            Replace = 2
            Delete = 3
        End Enum


        ''' <summary>
        ''' These interfaces derive from IUnknown, so COM binds their calls by vtable slot. Members
        ''' must stay in the native declaration order, and removing or reordering one shifts every
        ''' later call onto the wrong method.
        ''' </summary>
        <ComImport()>
        <Guid("803E3BD4-2828-4410-8290-418D1D73C762")>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        Public Interface IEnumSpellingError
            ''' <summary>
            ''' Returns Nothing once all errors have been consumed, which is what ends CheckText's
            ''' loop.
            ''' </summary>
            Function [Next]() As <MarshalAs(UnmanagedType.Interface)> ISpellingError
        End Interface

        <ComImport()>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        <Guid("B7C82D61-FBE8-4B47-9B27-6C0D2E0DE0A3")>
        Public Interface ISpellingError
            ReadOnly Property StartIndex As UInteger
            ReadOnly Property Length As UInteger
            ReadOnly Property CorrectionType As CorrectiveAction
            ReadOnly Property Replacement As <MarshalAs(UnmanagedType.LPWStr)> String
        End Interface

        <ComImport()>
        <Guid("8E018A9D-2415-4677-BF08-794EA61F94BB")>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        Public Interface ISpellCheckerFactory
            ReadOnly Property SupportedLanguages As IEnumString
            Function IsSupported(ByVal languageTag As String) As Integer
            Function CreateSpellChecker(ByVal languageTag As String) As <MarshalAs(UnmanagedType.Interface)> ISpellChecker
        End Interface

        <ComImport()>
        <Guid("B6FD0B71-E2BC-4653-8D05-F197E412770B")>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        Public Interface ISpellChecker
            ReadOnly Property LanguageTag As String
            Function Check(ByVal text As String) As <MarshalAs(UnmanagedType.Interface)> IEnumSpellingError
            Function Suggest(ByVal word As String) As <MarshalAs(UnmanagedType.Interface)> IEnumString
            Sub Add(ByVal word As String)
            Sub Ignore(ByVal word As String)
            Sub AutoCorrect(ByVal fromWord As String, ByVal toWord As String)
            Function GetOptionValue(ByVal optionId As String) As Byte
            ReadOnly Property OptionIds As IEnumString
            ReadOnly Property Id As String
            ReadOnly Property LocalizedName As String
            Function add_SpellCheckerChanged(ByVal handler As ISpellCheckerChangedEventHandler) As UInteger
            Sub remove_SpellCheckerChanged(ByVal eventCookie As UInteger)
            Function GetOptionDescription(ByVal optionId As String) As <MarshalAs(UnmanagedType.Interface)> IOptionDescription
            Function ComprehensiveCheck(ByVal text As String) As <MarshalAs(UnmanagedType.Interface)> IEnumSpellingError
        End Interface

        <ComImport()>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        <Guid("00000101-0000-0000-C000-000000000046")>
        Public Interface IEnumString
            ''' <summary>
            ''' Follows the COM enumeration pattern: count is how many items are requested, value
            ''' receives the string and fetched how many were actually returned. Both callers ask
            ''' for one item and stop when fetched is not 1.
            ''' </summary>
            Sub [Next](ByVal count As UInteger, <MarshalAs(UnmanagedType.LPWStr), Out()> ByRef value As String, ByRef fetched As UInteger)
            Sub Skip(ByVal count As UInteger)
            Sub Reset()
            Sub Clone(ByRef enumerator As IEnumString)
        End Interface

        <ComImport()>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        <Guid("432E5F85-35CF-4606-A801-6F70277E1D7A")>
        Public Interface IOptionDescription
            ReadOnly Property Id As String
            ReadOnly Property Heading As String
            ReadOnly Property Description As String
            ReadOnly Property Labels As IEnumString
        End Interface

        <ComImport()>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        <Guid("0B83A5B0-792F-4EAB-9799-ACF52C5ED08A")>
        Public Interface ISpellCheckerChangedEventHandler
            Sub Invoke(ByVal sender As ISpellChecker)
        End Interface

        <ComImport()>
        <Guid("AA176B85-0E12-4844-8E1A-EEF1DA77F586")>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        Public Interface IUserDictionariesRegistrar
            Sub RegisterUserDictionary(ByVal first As String, ByVal second As String)
            Sub UnregisterUserDictionary(ByVal first As String, ByVal second As String)
        End Interface

    End Class

    ''' <summary>
    ''' Keeps the start and end markup pointers, the highlight segment and the rendering services of
    ''' one highlighted range, plus a markup id, so that the highlight can be removed later.
    ''' </summary>
    Friend Class HighlightEntry

        Private _startPointer As mshtml.IMarkupPointer
        Private _endPointer As mshtml.IMarkupPointer
        Private _segment As mshtml.IHighlightSegment
        Private _markupId As String
        Private _renderingServices As mshtml.IHighlightRenderingServices

        Public Property StartPointer As mshtml.IMarkupPointer
            Get
                Return _startPointer
            End Get
            Set(ByVal value As mshtml.IMarkupPointer)
                _startPointer = value
            End Set
        End Property

        Public Property EndPointer As mshtml.IMarkupPointer
            Get
                Return _endPointer
            End Get
            Set(ByVal value As mshtml.IMarkupPointer)
                _endPointer = value
            End Set
        End Property

        Public Property Segment As mshtml.IHighlightSegment
            Get
                Return _segment
            End Get
            Set(ByVal value As mshtml.IHighlightSegment)
                _segment = value
            End Set
        End Property

        Public Property MarkupId As String
            Get
                Return _markupId
            End Get
            Set(ByVal value As String)
                _markupId = value
            End Set
        End Property

        Public Property RenderingServices As mshtml.IHighlightRenderingServices
            Get
                Return _renderingServices
            End Get
            Set(ByVal value As mshtml.IHighlightRenderingServices)
                _renderingServices = value
            End Set
        End Property

        ''' <summary>
        ''' Removes the stored Segment through the stored RenderingServices property, not through
        ''' its argument. Any exception, such as one from an unset RenderingServices, is swallowed,
        ''' so the call never throws.
        ''' </summary>
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Public Sub RemoveFormatting(ByVal ihrs As mshtml.IHighlightRenderingServices)
            Try
                RenderingServices.RemoveSegment(Segment)
            Catch ex As Exception
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' These handlers follow the sender-plus-arguments pattern; the drag and mouse handlers reuse
    ''' the standard DragEventArgs and MouseEventArgs.
    ''' </summary>
    Public Delegate Sub AfterChangeEditingViewsEventHandler(ByVal sender As Object, ByVal e As AfterChangeEditingViewsEventArgs)
    Public Delegate Sub BeforeGetDocumentHTMLEventHandler(ByVal sender As Object, ByVal e As BeforeGetDocumentHTMLEventArgs)
    Public Delegate Sub BeforeInsertImageEventHandler(ByVal sender As Object, ByVal e As BeforeInsertImageEventArgs)
    Public Delegate Sub CancellableUserInteractionEventHandler(ByVal sender As Object, ByVal e As CancellableUserInteractionEventsArgs)
    Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub CommandsToolbarButtonClickedEventHandler(ByVal sender As Object, ByVal e As CommandsToolbarButtonClickedEventArgs)
    Public Delegate Sub ConfigurationErrorEventHandler(ByVal sender As Object, ByVal e As ConfigurationErrorEventArgs)

    Public Structure CorrectionItem
        Public KeyboardShortcut As String
        Public ReplacementWord As String
    End Structure

    Public Delegate Sub CurrentSelectionInfoUpdatedEventHandler(ByVal sender As Object, ByVal e As SelectionInfoUpdatedEventArgs)
    Public Delegate Sub DocumentLoadCompleteEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub DragDropEventHandler(ByVal sender As Object, ByVal e As DragEventArgs)
    Public Delegate Sub DragEnterEventHandler(ByVal sender As Object, ByVal e As DragEventArgs)
    Public Delegate Sub DragLeaveEventHandler(ByVal sender As Object, ByVal e As DragEventArgs)
    Public Delegate Sub DragOverEventHandler(ByVal sender As Object, ByVal e As DragEventArgs)

    ''' <summary>
    ''' Positions relative to an element, from before its start to after its end; the last member
    ''' equals Integer.MaxValue and keeps the enum at 32 bits.
    ''' </summary>
    Public Enum ELEM_ADJ As Integer
        ELEM_ADJ_BeforeBegin = 0
        ELEM_ADJ_AfterBegin = 1
        ELEM_ADJ_BeforeEnd = 2
        ELEM_ADJ_AfterEnd = 3
        ELEMENT_ADJACENCY_Max = 2147483647
    End Enum

    Public Delegate Sub HTMLChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseClickEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseEnterEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseHoverEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseLeaveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub OperationErrorEventHandler(ByVal sender As Object, ByVal e As OperationErrorEventArgs)

    ''' <summary>
    ''' Each color is held twice, as a string and as a Color value, for both the foreground and the
    ''' background.
    ''' </summary>
    Public Structure Selection
        Public Type As String
        Public htmlText As String
        Public Text As String
        Public Items As List(Of HtmlElement)
        Public ForeColor As String
        Public ForeColorARGB As Color
        Public BackColor As String
        Public BackColorARBG As Color
        Public FontName As String
    End Structure

    Public Delegate Sub SpellCheckCompleteEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub SpellCheckWordEventHandler(ByVal sender As Object, ByVal e As SpellCheckWordEventArgs)
    Public Delegate Sub UserInteractionEventHandler(ByVal sender As Object, ByVal e As UserInteractionEventsArgs)

    ''' <summary>
    ''' Chooses whether inserted content replaces the selection or goes before or after it.
    ''' </summary>
    Public Enum ed_InsertType As Integer
        ed_InsertReplaceSelection = 0
        ed_InsertBeforeSelection = 1
        ed_InsertAfterSelection = 2
    End Enum

End Class
End Namespace
