' Declares managed views of an HTML engine's COM interfaces, along with a small Palette
' enumeration, so that .NET code can call engine objects through runtime-callable wrappers.
' Interfaces marked InterfaceIsIUnknown are bound by vtable position, so their member order must
' follow the native layout. Those marked InterfaceIsIDispatch resolve each call at run time, so
' they declare only the members in use. Each Guid must equal the native interface identifier, or
' casting an engine object to the interface throws InvalidCastException.
Imports System.Runtime.InteropServices

Namespace Solbevex

    ''' <summary>
    ''' Members take the default values 0 through 4 in declared order, so None is 0, and reordering
    ''' them changes any stored or compared number.
    ''' </summary>
    Public Enum Palette
        None
        Basic
        Extended
        Extended2
        Extended3
    End Enum

    ''' <summary>
    ''' The engine calls these methods by vtable slot in declared order, so every native method
    ''' stands here in its place; the results come back through ByRef parameters.
    ''' </summary>
    <ComImport, Guid("3050f69d-98b5-11cf-bb82-00aa00bdce0b"), ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> Interface IDisplayServices
        Sub CreateDisplayPointer(<Out> ByRef ppDispPointer As IDisplayPointer)
        ''' <summary>
        ''' The rectangle is passed ByRef, so the engine writes the converted coordinates back into
        ''' the caller's structure.
        ''' </summary>
        Sub TransformRect(ByRef pRect As tagRect, ByVal eSource As Integer, ByVal eDestination As Integer, ByVal pIElement As IHTMLElement)
        Sub TransformPoint(ByRef pPoint As Point, ByVal eSource As Integer, ByVal eDestination As Integer, ByVal pIElement As IHTMLElement)
        Sub GetCaret(<Out> ByRef ppCaret As IHTMLCaret)
        Sub GetComputedStyle(ByVal pPointer As IMarkupPointer, <Out> ByRef ppComputedStyle As Object)
        ''' <summary>
        ''' This rectangle is passed ByVal, so it is only copied in and no result comes back through
        ''' it.
        ''' </summary>
        Sub ScrollRectIntoView(ByVal plElement As IHTMLElement, ByVal rect As tagRect)
        ''' <summary>
        ''' The flag comes back as a raw 32-bit Integer rather than a Boolean, so the caller must
        ''' compare it with zero.
        ''' </summary>
        Sub HasFlowLayout(ByVal plElement As IHTMLElement, <Out> ByRef pfHasFlowLayout As Integer)

        ''' <summary>
        ''' VB structures use sequential layout, so the field order left, top, right, bottom fixes
        ''' the native memory layout and must not change.
        ''' </summary>
        Structure tagRect
            Dim left, top, right, bottom As Integer
        End Structure
    End Interface

    <ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("3050f55f-98b5-11cf-bb82-00aa00bdce0b"), ComVisible(True)> Interface HTMLDocument
        ''' <summary>
        ''' As the only declared member, it binds to the first vtable slot after IUnknown's three.
        ''' </summary>
        Function CreateElement(ByVal TagName As String) As IHTMLElement
    End Interface

    ''' <summary>
    ''' Only some of the engine's members are declared, so calls go through IDispatch, by DispId
    ''' where one is given and by name otherwise, never by vtable slot.
    ''' </summary>
    <ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3050f1ff-98b5-11cf-bb82-00aa00bdce0b"), ComVisible(True), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> Interface IHTMLElement
        ''' <summary>
        ''' The value is typed Object, so it is marshalled as a VARIANT, and lFlags passes through
        ''' unchanged.
        ''' </summary>
        <DispId(-2147417611)> Function setAttribute(<MarshalAs(UnmanagedType.BStr)> ByVal strAttributeName As String, ByVal AttributeValue As Object, ByVal lFlags As Integer) As Object
        ''' <summary>
        ''' Properties without a DispId are looked up by name at call time, so renaming one breaks
        ''' the call.
        ''' </summary>
        Property innerHTML() As <MarshalAs(UnmanagedType.BStr)> String
        Property innerText() As <MarshalAs(UnmanagedType.BStr)> String
        Property parentElement() As IHTMLElement
        Property tagName() As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(-2147417093)> Sub scrollIntoView(ByVal varargStart As Boolean)
        Property sourceIndex() As Integer
    End Interface

    <System.Runtime.InteropServices.ComImport(), _
    System.Runtime.InteropServices.Guid("3050f1da-98b5-11cf-bb82-00aa00bdce0b"), _
    System.Runtime.InteropServices.InterfaceType(ComInterfaceType.InterfaceIsIDispatch), _
    System.Runtime.InteropServices.ComVisibleAttribute(True)> _
    Interface IHTMLAnchorElement
        ''' <summary>
        ''' Each property is resolved by name through IDispatch and crosses as a BSTR.
        ''' </summary>
        Property href() As <MarshalAs(UnmanagedType.BStr)> String
        Property pathname() As <MarshalAs(UnmanagedType.BStr)> String
        Property protocol() As <MarshalAs(UnmanagedType.BStr)> String
        Property target() As <MarshalAs(UnmanagedType.BStr)> String
    End Interface

    ''' <summary>
    ''' Like the anchor interface, it holds one of the engine's members and is called through
    ''' IDispatch.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute(), _
    System.Runtime.InteropServices.GuidAttribute("3050f21e-98b5-11cf-bb82-00aa00bdce0b"), _
    System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    System.Runtime.InteropServices.ComVisibleAttribute(True), _
    System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)> _
    Interface IHTMLTable
        Property align() As <MarshalAs(UnmanagedType.BStr)> String
    End Interface


    <System.Runtime.InteropServices.ComImportAttribute(), _
    System.Runtime.InteropServices.GuidAttribute("3050f220-98b5-11cf-bb82-00aa00bdce0b"), _
    System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown), _
    System.Runtime.InteropServices.ComVisibleAttribute(True)> _
    Interface IHTMLTxtRange
        ''' <summary>
        ''' The argument goes across as a BSTR, the default for strings on COM interfaces, and the
        ''' result is marshalled as a 64-bit integer.
        ''' </summary>
        Function pasteHTML(ByVal HTML As String) As <MarshalAs(UnmanagedType.I8)> Long
    End Interface



End Namespace
