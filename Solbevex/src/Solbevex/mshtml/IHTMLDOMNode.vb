' Declares the MSHTML DOM node interface used to walk and edit the page tree. Navigation members
' such as parentNode, firstChild and nextSibling return further IHTMLDOMNode references, so a walk
' can move in any direction without casting. nodeType tells an element (1) from a text node (3),
' and the same COM object can then be cast to IHTMLElement or IHTMLDOMTextNode for their own
' members.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
''' <summary>
''' No InterfaceType is set, so calls use vtable slots and the members stand in the native
''' interface's order.
''' </summary>
<ComImport, Guid("3050F5DA-98B5-11CF-BB82-00AA00BDCE0B")>
Friend Interface IHTMLDOMNode
    <DispId(-2147417066)> ReadOnly Property nodeType As Integer
    ''' <summary>
    ''' Returns Nothing above the top of the tree, which is how an upward walk knows to stop.
    ''' </summary>
    <DispId(-2147417065)> ReadOnly Property parentNode As IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417064)> Function hasChildNodes() As Boolean
    <DispId(-2147417063)> ReadOnly Property childNodes() As Object
    <DispId(-2147417062)> ReadOnly Property attributes() As Object
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417061)> Function insertBefore() As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417060)> Function removeChild(<[In], MarshalAs(UnmanagedType.Interface)> oChild As IHTMLDOMNode) As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417059)> Function replaceChild() As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    ''' <summary>
    ''' True copies the whole subtree, while False copies only this node.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417051)> Function cloneNode(fDeep As Boolean) As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    ''' <summary>
    ''' With the default False, only this node leaves the tree and its children stay in its place;
    ''' pass True to take the subtree too.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417046)> Function removeNode(Optional fDeep As Boolean = False) As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417044)> Function swapNode() As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417045)> Function replaceNode() As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <MethodImpl(MethodImplOptions.InternalCall), DispId(-2147417039)> Function appendChild() As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
    <DispId(-2147417038)> ReadOnly Property nodeName() As String
    <DispId(-2147417037)> Property nodeValue As Object
    <DispId(-2147417036)> ReadOnly Property firstChild() As IHTMLDOMNode
    <DispId(-2147417035)> ReadOnly Property lastChild() As IHTMLDOMNode
    <DispId(-2147417034)> ReadOnly Property previousSibling() As IHTMLDOMNode
    ''' <summary>
    ''' Nothing after the last child, so starting at firstChild and following this until Nothing
    ''' visits each child once.
    ''' </summary>
    <DispId(-2147417033)> ReadOnly Property nextSibling() As IHTMLDOMNode
End Interface
End Namespace
