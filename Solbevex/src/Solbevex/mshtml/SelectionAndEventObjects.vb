' Declares COM interop interfaces for MSHTML objects used alongside elements: a frames collection,
' the document selection, a rectangle, two event-object views and a render style. Each is obtained
' by casting an existing COM object, and its Guid is what QueryInterface looks up. Every interface
' except IHTMLRenderStyle is called through vtable slots, so its member order is binding.
' IHTMLRenderStyle is reached only through IDispatch, where each call is looked up by its DispId.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml

    <ComImport(), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("332C4426-26CB-11D0-B483-00C04FD90119")>
    Friend Interface IHTMLFramesCollection2

        ''' <summary>
        ''' The index is passed ByRef as a VARIANT, which lets a caller hand over any boxed value.
        ''' The result is an untyped Object meant for late-bound use.
        ''' </summary>
        <DispId(0)>
        Function item(<[In], MarshalAs(UnmanagedType.Struct)> ByRef pvarIndex As Object) As Object

        <DispId(1001)>
        ReadOnly Property length As Integer

    End Interface


    ''' <summary>
    ''' With no InterfaceType attribute, a ComImport interface defaults to dual and is called
    ''' through its vtable, so these four members must keep their order.
    ''' </summary>
    <ComImport(), Guid("3050F25A-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLSelectionObject

        ''' <summary>
        ''' createRange returns an IDispatch object whose kind can vary with the selection, which is
        ''' why it is typed only as Object.
        ''' </summary>
        <DispId(1001)>
        Function createRange() As <MarshalAs(UnmanagedType.IDispatch)> Object

        <DispId(1002)>
        Sub empty()

        <DispId(1003)>
        Sub clear()

        <DispId(1004)>
        ReadOnly Property type As String

    End Interface
    ''' <summary>
    ''' Holds an element's edges in pixels, and IHTMLElement2.getBoundingClientRect returns it.
    ''' Width and height are derived from the edges: left 10 and right 110 give a width of 100.
    ''' </summary>
    <ComImport, TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("3050F4A3-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLRect
        <DispId(1001)>
        Property left As Integer
        <DispId(1002)>
        Property top As Integer
        <DispId(1003)>
        Property right As Integer
        <DispId(1004)>
        Property bottom As Integer
    End Interface
    ''' <summary>
    ''' Every property here is settable, while IHTMLEventObj exposes most of the same DispIds as
    ''' read-only. The two have separate Guids, so an event object must be cast to whichever view
    ''' has the members that are needed.
    ''' </summary>
    <ComImport(), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("3050F48B-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLEventObj2

        ''' <summary>
        ''' When the flags argument is omitted, Visual Basic supplies 1 for setAttribute and
        ''' removeAttribute and 0 for getAttribute. The value is marshaled as a VARIANT.
        ''' </summary>
        <DispId(-2147417611)>
        Sub setAttribute(<[In], MarshalAs(UnmanagedType.BStr)> ByVal strAttributeName As String, <[In], MarshalAs(UnmanagedType.Struct)> ByVal AttributeValue As Object, <[In]> Optional lFlags As Integer = 1)

        <DispId(-2147417610)>
        Function getAttribute(<[In], MarshalAs(UnmanagedType.BStr)> ByVal strAttributeName As String, <[In]> Optional lFlags As Integer = 0) As Object

        <DispId(-2147417609)>
        Function removeAttribute(<[In], MarshalAs(UnmanagedType.BStr)> ByVal strAttributeName As String, <[In]> Optional lFlags As Integer = 1) As Boolean

        <DispId(1027)>
        Property propertyName As String
        <DispId(1031)>
        Property bookmarks As Object
        <DispId(1032)>
        Property recordset As Object
        <DispId(1033)>
        Property dataFld As String
        <DispId(1034)>
        Property boundElements As Object
        <DispId(1035)>
        Property repeat As Boolean
        <DispId(1036)>
        Property srcUrn As String
        ''' <summary>
        ''' srcElement, fromElement and toElement are typed IHTMLElement, so the element comes back
        ''' ready for early-bound calls without a further cast.
        ''' </summary>
        <DispId(1001)>
        Property srcElement As IHTMLElement
        <DispId(1002)>
        Property altKey As Boolean
        <DispId(1003)>
        Property ctrlKey As Boolean
        <DispId(1004)>
        Property shiftKey As Boolean
        <DispId(1009)>
        Property fromElement As IHTMLElement
        <DispId(1010)>
        Property toElement As IHTMLElement
        <DispId(1012)>
        Property button As Integer
        <DispId(1013)>
        Property type As String
        <DispId(1014)>
        Property qualifier As String
        <DispId(1015)>
        Property reason As Integer
        <DispId(1005)>
        Property x As Integer
        <DispId(1006)>
        Property y As Integer
        <DispId(1020)>
        Property clientX As Integer
        <DispId(1021)>
        Property clientY As Integer
        <DispId(1022)>
        Property offsetX As Integer
        <DispId(1023)>
        Property offsetY As Integer
        <DispId(1024)>
        Property screenX As Integer
        <DispId(1025)>
        Property screenY As Integer
        <DispId(1026)>
        Property srcFilter As Object
        ''' <summary>
        ''' dataTransfer is the only read-only member of this interface.
        ''' </summary>
        <DispId(1037)>
        ReadOnly Property dataTransfer As IHTMLDataTransfer
    End Interface


    ''' <summary>
    ''' Read-only view of the current event, apart from returnValue, cancelBubble and keyCode.
    ''' Writing cancelBubble as True stops the event from bubbling to parent elements.
    ''' </summary>
    <ComImport(), Guid("3050F32D-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLEventObj

        <DispId(1001)>
        ReadOnly Property srcElement As IHTMLElement
        <DispId(1002)>
        ReadOnly Property altKey As Boolean
        <DispId(1003)>
        ReadOnly Property ctrlKey As Boolean
        <DispId(1004)>
        ReadOnly Property shiftKey As Boolean
        ''' <summary>
        ''' returnValue is typed Object because it travels as a VARIANT. Setting it to False cancels
        ''' the event's default action.
        ''' </summary>
        <DispId(1007)>
        Property returnValue As Object
        <DispId(1008)>
        Property cancelBubble As Boolean
        <DispId(1009)>
        ReadOnly Property fromElement As IHTMLElement
        <DispId(1010)>
        ReadOnly Property toElement As IHTMLElement
        <DispId(1011)>
        Property keyCode As Integer
        <DispId(1012)>
        ReadOnly Property button As Integer
        <DispId(1013)>
        ReadOnly Property type As String
        <DispId(1014)>
        ReadOnly Property qualifier As String
        <DispId(1015)>
        ReadOnly Property reason As Integer
        <DispId(1005)>
        ReadOnly Property x As Integer
        <DispId(1006)>
        ReadOnly Property y As Integer
        <DispId(1020)>
        ReadOnly Property clientX As Integer
        <DispId(1021)>
        ReadOnly Property clientY As Integer
        <DispId(1022)>
        ReadOnly Property offsetX As Integer
        <DispId(1023)>
        ReadOnly Property offsetY As Integer
        <DispId(1024)>
        ReadOnly Property screenX As Integer
        <DispId(1025)>
        ReadOnly Property screenY As Integer
        <DispId(1026)>
        ReadOnly Property srcFilter As Object


    End Interface


    ''' <summary>
    ''' InterfaceIsIDispatch means every call goes through IDispatch.Invoke using the DispId, so
    ''' member order here does not affect which native method runs.
    ''' </summary>
    <ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3050F6AE-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLRenderStyle
        <DispId(-2147412946)>
        Property textLineThroughStyle As String
        <DispId(-2147412945)>
        Property textUnderlineStyle As String
        <DispId(-2147412944)>
        Property textEffect As String
        ''' <summary>
        ''' The color properties are typed Object so that a color can cross as a VARIANT holding
        ''' either a string or a number.
        ''' </summary>
        <DispId(-2147412922)>
        Property textColor As Object
        <DispId(-2147412943)>
        Property textBackgroundColor As Object
        <DispId(-2147412923)>
        Property textDecorationColor As Object
        <DispId(-2147412942)>
        Property renderingPriority As Integer
        <DispId(-2147412924)>
        Property defaultTextSelection As String
        <DispId(-2147412921)>
        Property textDecoration As String
    End Interface

End Namespace
