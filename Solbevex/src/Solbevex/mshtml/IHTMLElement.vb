' Declares the MSHTML element interface used to read and change the attributes, markup, text,
' layout and event handlers of one page element. document returns the owning document, which a
' caller can cast to IHTMLDocument2 for editing commands. parentElement, offsetParent and children
' link to neighbouring elements. Most event properties are write-only, so handlers can be attached
' here but not read back.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
''' <summary>
''' The GUID is the native interface ID used when a DOM object is cast to this type. Calls go
''' through IDispatch by each member's DispId, because a read-write property here declares its
''' getter before its setter, the other way round from the engine's vtable.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("3050F1FF-98B5-11CF-BB82-00AA00BDCE0B")>
Friend Interface IHTMLElement
    ''' <summary>
    ''' lFlags defaults to 1 here but to 0 in getAttribute, so pass it explicitly wherever a set and
    ''' a later get must use the same flags.
    ''' </summary>
    <DispId(-2147417611)> Sub setAttribute(strAttributeName As String, AttributeValue As Object, Optional lFlags As Integer = 1)
    <DispId(-2147417610)> Function getAttribute(strAttributeName As String, Optional lFlags As Integer = 0) As Object
    <DispId(-2147417609)> Function removeAttribute(strAttributeName As String, Optional lFlags As Integer = 1) As Boolean
    <DispId(-2147417111)> Property className As String
    <DispId(-2147417110)> Property id As String
    <DispId(-2147417108)> ReadOnly Property tagName As String
    <DispId(-2147418104)> ReadOnly Property parentElement As IHTMLElement
    <DispId(-2147418038)> ReadOnly Property style As Object
    <DispId(-2147412099)> WriteOnly Property onhelp As Object
    ''' <summary>
    ''' Takes an object that the engine invokes on click; being write-only, a handler that is
    ''' already attached cannot be read back in order to chain it.
    ''' </summary>
    <DispId(-2147412104)> WriteOnly Property onclick As Object
    <DispId(-2147412103)> WriteOnly Property ondblclick As Object
    <DispId(-2147412107)> WriteOnly Property onkeydown As Object
    <DispId(-2147412106)> WriteOnly Property onkeyup As Object
    <DispId(-2147412105)> WriteOnly Property onkeypress As Object
    <DispId(-2147412111)> WriteOnly Property onmouseout As Object
    <DispId(-2147412112)> WriteOnly Property onmouseover As Object
    <DispId(-2147412108)> WriteOnly Property onmousemove As Object
    <DispId(-2147412110)> WriteOnly Property onmousedown As Object
    <DispId(-2147412109)> WriteOnly Property onmouseup As Object
    <DispId(-2147417094)> ReadOnly Property document As Object
    <DispId(-2147418043)> WriteOnly Property title As String
    <DispId(-2147413012)> WriteOnly Property language As String
    <DispId(-2147412075)> WriteOnly Property onselectstart As Object
    ''' <summary>
    ''' Pass True to align the element with the top of the view, or False to align it with the
    ''' bottom.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417093)> Sub scrollIntoView(varargStart As Object)
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417092)> Function contains(pChild As IHTMLElement) As Boolean
    <DispId(-2147417088)> ReadOnly Property sourceIndex As Integer
    <DispId(-2147417087)> ReadOnly Property recordNumber() As Object
    <DispId(-2147413103)> WriteOnly Property lang As String
    ''' <summary>
    ''' Measured from offsetParent, not the page: an element at offsetLeft 10 inside a parent at
    ''' offsetLeft 30, whose own offsetParent is the body at 0, sits 40 pixels from the page's left
    ''' edge.
    ''' </summary>
    <DispId(-2147417104)> ReadOnly Property offsetLeft As Integer
    <DispId(-2147417103)> ReadOnly Property offsetTop As Integer
    <DispId(-2147417102)> ReadOnly Property offsetWidth As Integer
    <DispId(-2147417101)> ReadOnly Property offsetHeight As Integer
    <DispId(-2147417100)> ReadOnly Property offsetParent As IHTMLElement
    ''' <summary>
    ''' Setting this reparses the markup and replaces every child of the element.
    ''' </summary>
    <DispId(-2147417086)> Property innerHTML() As String
    ''' <summary>
    ''' Setting this replaces all content with plain text, so any markup in the string shows
    ''' literally.
    ''' </summary>
    <DispId(-2147417085)> Property innerText() As String
    <DispId(-2147417084)> ReadOnly Property outerHTML() As String
    <DispId(-2147417083)> ReadOnly Property outerText() As String
    ''' <summary>
    ''' where is one of beforeBegin, afterBegin, beforeEnd or afterEnd, which places the markup
    ''' before the element, at its start, at its end or after it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417082)> Sub insertAdjacentHTML(where As String, html As String)
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417081)> Sub insertAdjacentText(where As String, text As String)
    <DispId(-2147417080)> ReadOnly Property parentTextEdit As IHTMLElement
    <DispId(-2147417078)> ReadOnly Property isTextEdit As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417079)> Sub click()
    <DispId(-2147417077)> ReadOnly Property filters() As Object
    <DispId(-2147412077)> WriteOnly Property ondragstart As Object
    ''' <summary>
    ''' Because this is declared on the interface, a call through an IHTMLElement reference goes to
    ''' the engine's own string form rather than to the managed Object.ToString.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417076)> Function toString() As <MarshalAs(UnmanagedType.BStr)> String
    <DispId(-2147412091)> WriteOnly Property onbeforeupdate As Object
    <DispId(-2147412090)> WriteOnly Property onafterupdate As Object
    <DispId(-2147412074)> WriteOnly Property onerrorupdate As Object
    <DispId(-2147412094)> WriteOnly Property onrowexit As Object
    <DispId(-2147412093)> WriteOnly Property onrowenter As Object
    <DispId(-2147412072)> WriteOnly Property ondatasetchanged As Object
    <DispId(-2147412071)> WriteOnly Property ondataavailable As Object
    <DispId(-2147412070)> WriteOnly Property ondatasetcomplete As Object
    <DispId(-2147412069)> WriteOnly Property onfilterchange As Object
    ''' <summary>
    ''' Holds direct child elements only, while all covers every descendant; both come back as
    ''' Object for late-bound use.
    ''' </summary>
    <DispId(-2147417075)> ReadOnly Property children As Object
    <DispId(-2147417074)> ReadOnly Property all As Object
End Interface
End Namespace
