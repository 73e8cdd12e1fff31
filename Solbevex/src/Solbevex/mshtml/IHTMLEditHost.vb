' Declares the callback that lets a host adjust an element's rectangle during editing, with the
' new rectangle written back through prcNew.
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport()>
<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
<Guid("3050F6A0-98B5-11CF-BB82-00AA00BDCE0B")>
Friend Interface IHTMLEditHost
    Sub SnapRect(pIElement As IHTMLElement, ByRef prcNew As RECT, eHandle As SnapEdge)
End Interface
End Namespace
