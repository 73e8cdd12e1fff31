' Declares the MSHTML text node interface, reached by casting a DOM node whose nodeType is 3.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport, Guid("3050F4B1-98B5-11CF-BB82-00AA00BDCE0B")>
Friend Interface IHTMLDOMTextNode
    <DispId(1000)> Property data() As String
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1001)> Function toString() As <MarshalAs(UnmanagedType.BStr)> String
    <DispId(1002)> ReadOnly Property length() As Integer
    ''' <summary>
    ''' Cuts the text at offset and returns a new node holding the rest; offset 4 on "Hello" leaves
    ''' "Hell" here and puts "o" in the new node.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1003)> Function splitText(offset As Integer) As <MarshalAs(UnmanagedType.Interface)> IHTMLDOMNode
End Interface
End Namespace
