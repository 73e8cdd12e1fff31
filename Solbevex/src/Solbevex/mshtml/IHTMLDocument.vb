' Declares the base MSHTML document interface, which exposes only the page's script object.
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport, TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("626FC520-A41E-11CF-A731-00A0C9082637")>
Friend Interface IHTMLDocument
    <DispId(1001)>
    ReadOnly Property Script As Object

End Interface
End Namespace
