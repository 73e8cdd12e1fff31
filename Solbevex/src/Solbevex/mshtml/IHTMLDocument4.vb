' Declares MSHTML document members for focus, selection and control-selection events, and for
' creating documents and render styles.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport, Guid("3050F69A-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Friend Interface IHTMLDocument4
    ''' <summary>
    ''' Holds the handler object that the engine calls when the selection changes.
    ''' </summary>
    <DispId(-2147412032)> Property onselectionchange As Object
    <DispId(1091)> ReadOnly Property namespaces As Object
    <DispId(1093)> Property media As String
    <DispId(-2147412033)> Property oncontrolselect As Object
    <DispId(1097)> ReadOnly Property URLUnencoded As String

    <MethodImpl(MethodImplOptions.InternalCall), DispId(1089)> Sub focus()
    ''' <summary>
    ''' True only when this document or one of its elements has the keyboard focus.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1090)> Function hasFocus() As Boolean
    ''' <summary>
    ''' Returns the new document as IHTMLDocument2, so its command members can be reached without a
    ''' cast.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1092)> Function createDocumentFromUrl() As <MarshalAs(UnmanagedType.Interface)> IHTMLDocument2
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1094)> Function CreateEventObject() As <MarshalAs(UnmanagedType.Interface)> Object
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1095)> Function FireEvent() As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1096)> Function createRenderStyle(v As IntPtr) As <MarshalAs(UnmanagedType.Interface)> IHTMLRenderStyle
End Interface
End Namespace
