' Declares the MSHTML clipboard and drag-and-drop data object, which is read and written by format
' name such as "Text".
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport, Guid("3050F4B3-98B5-11CF-BB82-00AA00BDCE0B"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)>
Friend Interface IHTMLDataTransfer
    ''' <summary>
    ''' The data variable is passed by address but marked In, so any change the engine makes to it
    ''' is not copied back.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1001)> Function setData(<[In], MarshalAs(UnmanagedType.BStr)> format As String,
                     <[In], MarshalAs(UnmanagedType.Struct)> ByRef data As Object) As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1002)> Function getData(<[In], MarshalAs(UnmanagedType.BStr)> format As String) As Object
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1003)> Function clearData(<[In], MarshalAs(UnmanagedType.BStr)> format As String) As Boolean
    <DispId(1004)> Property dropEffect As String
    <DispId(1005)> Property effectAllowed As String

End Interface
End Namespace
