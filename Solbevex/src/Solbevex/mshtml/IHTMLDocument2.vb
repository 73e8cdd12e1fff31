' Declares the MSHTML document's editing-command and element-creation members, called through
' IDispatch by DispId. A caller typically checks a command with queryCommandSupported and
' queryCommandEnabled, runs it with execCommand, and then reads the result back with
' queryCommandState or queryCommandValue. Because it inherits IHTMLDocument, a reference of this
' type can also read Script.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
<ComImport>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
<Guid("332C4425-26CB-11D0-B483-00C04FD90119")>
Friend Interface IHTMLDocument2
    Inherits IHTMLDocument

    <MethodImpl(MethodImplOptions.InternalCall), DispId(1059)> Function queryCommandSupported(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1060)> Function queryCommandEnabled(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As Boolean
    ''' <summary>
    ''' True when the selection already has the command applied, for example text that is already
    ''' bold for "Bold".
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1061)> Function queryCommandState(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As Boolean
    ''' <summary>
    ''' True when the selection is mixed, such as half bold and half plain, so neither state holds
    ''' throughout.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1062)> Function queryCommandIndeterm(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1063)> Function queryCommandText(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As <MarshalAs(UnmanagedType.BStr)> String
    ''' <summary>
    ''' Returns the command's current value as a VARIANT, such as the font name for "FontName".
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1064)> Function queryCommandValue(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As <MarshalAs(UnmanagedType.Struct)> Object
    ''' <summary>
    ''' showUI asks the engine to show its own dialog where the command has one, and value carries
    ''' the argument, so execCommand("FontSize", False, 5) sets size 5 on the selection.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1065)> Function execCommand(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String,
                           <[In]>
                           showUI As Boolean,
                           <[In], [Optional],
                            MarshalAs(UnmanagedType.Struct)>
                           value As Object) As Boolean
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1066)> Function execCommandShowHelp(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           cmdID As String) As Boolean
    ''' <summary>
    ''' The new element is not in the page until it is inserted; cast the result to IHTMLElement to
    ''' work with it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1067)> Function createElement(
                           <[In], MarshalAs(UnmanagedType.BStr)>
                           eTag As String
                          ) As <MarshalAs(UnmanagedType.Interface)> Object
    ''' <summary>
    ''' x and y are given in the window's client coordinates.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1068)> Function elementFromPoint(
                           <[In]>
                           x As Integer,
                           <[In]>
                           y As Integer
                          ) As <MarshalAs(UnmanagedType.Interface)> Object
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1070)> Overloads Function toString(
                          ) As <MarshalAs(UnmanagedType.BStr)> String
End Interface
End Namespace
