' Declares the managed view of the MSHTML text range, so that code can move, compare, search,
' select and edit stretches of document text through late-bound COM calls. The interface is
' dispatch-only, so each call is routed by its DispId rather than by its position in the
' declaration. Strings cross as BSTRs and range arguments cross as COM interface pointers. A range
' obtained from one member, such as duplicate, can be fed back into inRange, isEqual, setEndPoint
' or compareEndPoints.
Option Explicit Off
Option Strict On
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml

    ''' <summary>
    ''' The GUID must match the native interface identifier, otherwise casting a COM object to this
    ''' interface fails at run time.
    ''' </summary>
    <ComImport()>
    <Guid("3050F220-98B5-11CF-BB82-00AA00BDCE0B")>
    <System.Runtime.InteropServices.InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
    Friend Interface IHTMLTxtRange

        Function duplicate() As IHTMLTxtRange
        <DispId(1010)> Function inRange(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal range As IHTMLTxtRange) As Boolean
        <DispId(1011)> Function isEqual(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal range As IHTMLTxtRange) As Boolean
        <DispId(1012)> Sub scrollIntoView(<[In]> Optional ByVal fStart As Boolean = True)
        <DispId(1013)> Sub collapse(<[In]> Optional ByVal Start As Boolean = True)
        ''' <summary>
        ''' Unit and how are plain strings, so a misspelled unit name is rejected only by the native
        ''' side when the call runs, not by the compiler.
        ''' </summary>
        <DispId(1014)> Function expand(<[In], MarshalAs(UnmanagedType.BStr)> ByVal Unit As String) As Boolean
        ''' <summary>
        ''' move, moveStart and moveEnd shift by Count units, one by default; the returned Integer
        ''' is how far the range actually moved, which can be less than Count at a document edge.
        ''' </summary>
        <DispId(1015)> Function move(<[In], MarshalAs(UnmanagedType.BStr)> ByVal Unit As String, <[In]> Optional ByVal Count As Integer = 1) As Integer
        <DispId(1016)> Function moveStart(<[In], MarshalAs(UnmanagedType.BStr)> ByVal Unit As String, <[In]> Optional ByVal Count As Integer = 1) As Integer
        <DispId(1017)> Function moveEnd(<[In], MarshalAs(UnmanagedType.BStr)> ByVal Unit As String, <[In]> Optional ByVal Count As Integer = 1) As Integer
        <DispId(1024)> Sub [select]()
        <DispId(1026)> Sub pasteHTML(<[In], MarshalAs(UnmanagedType.BStr)> ByVal html As String)
        <DispId(1006)> Function parentElement() As mshtml.IHTMLElement
        <DispId(1001)> Sub moveToElementText(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal element As Object)
        <DispId(1025)> Sub setEndPoint(<[In], MarshalAs(UnmanagedType.BStr)> ByVal how As String, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal SourceRange As IHTMLTxtRange)
        ''' <summary>
        ''' compareEndPoints pairs with setEndPoint: both take the same how string, which names
        ''' which end of this range is matched against which end of SourceRange.
        ''' </summary>
        <DispId(1018)> Function compareEndPoints(<[In], MarshalAs(UnmanagedType.BStr)> ByVal how As String, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal SourceRange As IHTMLTxtRange) As Integer
        <DispId(1019)> Function findText(<[In], MarshalAs(UnmanagedType.BStr)> ByVal _String As String, <[In]> Optional ByVal Count As Integer = 1073741823, <[In]> Optional ByVal Flags As Integer = 0) As Boolean
        <DispId(1020)> Sub moveToPoint(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
        <DispId(1009)> Function moveToBookmark(<[In], MarshalAs(UnmanagedType.BStr)> ByVal Bookmark As String) As Boolean
        <DispId(1027)> Function queryCommandSupported(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean
        <DispId(1028)> Function queryCommandEnabled(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean
        <DispId(1029)> Function queryCommandState(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean
        <DispId(1030)> Function queryCommandIndeterm(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean
        <DispId(1031)> Function queryCommandText(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As String
        <DispId(1032)> Function queryCommandValue(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Object
        ''' <summary>
        ''' value is marshalled as a VARIANT, so any boxed value or Nothing can be passed for
        ''' commands that take an argument; showUI defaults to False, so no native dialog is
        ''' requested.
        ''' </summary>
        <DispId(1033)> Function execCommand(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String, <[In]> Optional ByVal showUI As Boolean = False, <[In], MarshalAs(UnmanagedType.[Struct])> Optional ByVal value As Object = Nothing) As Boolean
        <DispId(1034)> Function execCommandShowHelp(<[In], MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    End Interface

End Namespace
