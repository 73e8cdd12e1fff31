' Declares the Win32 and COM interop surface the Settings code uses: P/Invoke entry points for
' reading the clipboard, finding and messaging windows and reading key state, plus COM interface
' definitions for hosting an embedded document and its in-place UI. The clipboard calls form the
' sequence Win32 requires: check or register a format, open the clipboard, get the data handle,
' lock it to read and size it, then unlock and close. The two key helpers wrap GetKeyState, turn
' its high bit into a Boolean and return False if the call throws. The COM interfaces are either
' imported to call native objects or marked ComVisible so that managed classes can implement them
' and be handed to native code.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Text
Imports App.Imaging

Namespace App.Settings
''' <summary>
''' Because NativeMethods is a Module, every member is Shared and can be used by its bare name,
''' without the NativeMethods qualifier.
''' </summary>
Module NativeMethods

    ''' <summary>
    ''' Returns a handle owned by the clipboard that is valid only while the clipboard is open; read
    ''' it through GlobalLock and GlobalUnlock and never free it. IntPtr.Zero means the format is
    ''' absent or the call failed, and because SetLastError is True the reason is in
    ''' Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("user32", EntryPoint:="GetClipboardData", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function GetClipboardData(p0 As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' Passing IntPtr.Zero ties the open clipboard to the current task. Each True result needs a
    ''' matching CloseClipboard, or other applications cannot open the clipboard.
    ''' </summary>
    <DllImport("user32", EntryPoint:="OpenClipboard", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function OpenClipboard(p0 As IntPtr) As Boolean
    End Function

    <DllImport("user32", EntryPoint:="CloseClipboard", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function CloseClipboard() As Boolean
    End Function

    ''' <summary>
    ''' The explicit A entry point with VBByRefStr passes the name as a writable ANSI buffer by
    ''' reference. Registering the same name again returns the same format id, and 0 means failure.
    ''' </summary>
    <DllImport("user32", EntryPoint:="RegisterClipboardFormatA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function RegisterClipboardFormat(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef p0 As String) As UInteger
    End Function

    ''' <summary>
    ''' This check works without opening the clipboard, so it can run before OpenClipboard.
    ''' </summary>
    <DllImport("user32", EntryPoint:="IsClipboardFormatAvailable", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function IsClipboardFormatAvailable(p0 As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Returns a pointer to the memory behind a global handle and raises its lock count, so each
    ''' successful call needs one GlobalUnlock. GlobalSize returns the block size in bytes as an
    ''' IntPtr, which is pointer-wide, and the block can be larger than the data it holds.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GlobalLock", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function GlobalLock(p0 As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32", EntryPoint:="GlobalSize", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function GlobalSize(p0 As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32", EntryPoint:="GlobalUnlock", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function GlobalUnlock(p0 As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Unlike the other imports, this one omits ExactSpelling and uses CharSet.Auto, so the runtime
    ''' picks the wide entry point on Unicode Windows to match the LPWStr buffer. p2 is the
    ''' StringBuilder capacity in characters, and the native count of copied characters, zero on
    ''' failure, comes back inside an IntPtr.
    ''' </summary>
    <DllImport("user32", EntryPoint:="GetClassName", CharSet:=CharSet.Auto, SetLastError:=True)>
    Friend Function GetClassName(p0 As IntPtr, <Out, MarshalAs(UnmanagedType.LPWStr)> p1 As StringBuilder, p2 As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Runs once per child window, and returning False stops the enumeration. The delegate passed
    ''' to EnumChildWindows must stay referenced until that call returns, which a local variable
    ''' satisfies because the enumeration is synchronous.
    ''' </summary>
    Friend Delegate Function EnumChildCallback(hWnd As IntPtr, lParam As IntPtr) As Boolean

    ''' <summary>
    ''' p2 reaches each callback unchanged as its lParam.
    ''' </summary>
    <DllImport("user32", EntryPoint:="EnumChildWindows", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function EnumChildWindows(p0 As IntPtr, p1 As EnumChildCallback, p2 As Integer) As Boolean
    End Function

    ''' <summary>
    ''' p1 is the child after which the search starts, or IntPtr.Zero to start at the first child;
    ''' the two strings are the class name and the window title, passed as ANSI by-reference
    ''' buffers.
    ''' </summary>
    <DllImport("user32", EntryPoint:="FindWindowExA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function FindWindowEx(p0 As IntPtr, p1 As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef p2 As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef p3 As String) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the window that held focus before, or IntPtr.Zero.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SetFocus", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function SetFocus(p0 As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The three SendMessageA overloads differ only in how wParam and lParam are marshaled, so
    ''' callers can pass an integer wParam or a Point without converting it first. The Point
    ''' overload passes the structure's address, so the target window can fill it during the
    ''' synchronous call.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function SendMessage(p0 As IntPtr, p1 As Integer, p2 As IntPtr, p3 As IntPtr) As IntPtr
    End Function

    <DllImport("user32", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function SendMessage(p0 As IntPtr, p1 As Integer, p2 As Integer, p3 As IntPtr) As IntPtr
    End Function

    <DllImport("user32", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function SendMessage(p0 As IntPtr, p1 As Integer, p2 As IntPtr, ByRef p3 As Point) As IntPtr
    End Function

    <DllImport("user32", EntryPoint:="GetActiveWindow", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Friend Function GetActiveWindow() As IntPtr
    End Function

    ''' <summary>
    ''' Private, so callers use the two helpers below rather than reading the raw Short themselves.
    ''' </summary>
    <DllImport("user32", EntryPoint:="GetKeyState", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function GetKeyState(p0 As Integer) As Short
    End Function


    ''' <summary>
    ''' Reads Ctrl through virtual-key code 17. GetKeyState reports the state as seen by the calling
    ''' thread's input queue.
    ''' </summary>
    Friend Function IsControlKeyDown() As Boolean
        Dim keyState As Short

        Try
            keyState = GetKeyState(17)
            ' The high bit marks the key as down, and the low toggle bit is ignored. For example,
            ' -127 (&HFF81) widens to &HFFFFFF81, and And &H8000 gives &H8000, so the result is
            ' True; a value of 1 gives 0 and False.
            Return (keyState And &H8000) <> 0
        Catch
        End Try

        ' Any exception from the native call, such as user32 being unavailable, ends up here, and
        ' the key is reported as up.
        Return False
    End Function


    ''' <summary>
    ''' Checks codes 18 (Alt) and 165 (right Alt), so either key counts as down.
    ''' </summary>
    Friend Function IsAltKeyDown() As Boolean

        Dim keyState As Short

        Try
            ' Or-ing the two Short states keeps the high bit if either key is down. For example, 0
            ' Or -128 (&HFF80) is -128, which has the high bit set, so the result is True.
            keyState = CShort(GetKeyState(18) Or GetKeyState(165))
            Return (keyState And &H8000) <> 0
        Catch
        End Try

        Return False

    End Function

    ''' <summary>
    ''' The runtime calls members through the native vtable in declaration order, so reordering,
    ''' adding or removing members changes which native slot each call reaches; the same holds for
    ''' every interface in this module.
    ''' </summary>
    <ComImport()>
    <Guid("00000117-0000-0000-C000-000000000046")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <SuppressUnmanagedCodeSecurity>
    Public Interface IOleInPlaceActiveObject
        ''' <summary>
        ''' With PreserveSig, the HRESULT is the return value and the window handle comes back
        ''' through p0. Members here without PreserveSig throw COMException on a failing HRESULT
        ''' instead.
        ''' </summary>
        <PreserveSig>
        Function GetWindow(<Out> ByRef p0 As IntPtr) As Integer

        Sub ContextSensitiveHelp(p0 As Integer)

        <PreserveSig>
        Function TranslateAccelerator(<[In]> ByRef p0 As ImageDrawHelper.NativeRecord _
        ) As Integer

        Sub OnFrameWindowActivate(p0 As Boolean)

        Sub OnDocWindowActivate(p0 As Integer)

        Sub ResizeBorder(<[In]> p0 As ImageDrawHelper.NativeRect, _
                        <[In]> p1 As IOleInPlaceUIWindow, p2 As Boolean)

        Sub EnableModeless(p0 As Integer)
    End Interface

    ''' <summary>
    ''' Marked ComVisible so that a managed class can implement it and pass it to
    ''' ICustomDoc.SetUIHandler. Every member uses PreserveSig, so the implementation reports its
    ''' result through the Integer, and the runtime turns any exception that escapes into a failing
    ''' HRESULT.
    ''' </summary>
    <ComImport()>
    <Guid("BD3F23C0-D43E-11CF-893B-00AA00BDCE1A")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <ComVisible(True)>
    Public Interface IDocHostUIHandler
        ''' <summary>
        ''' p0 is marshaled as an unsigned 32-bit value but declared Integer, so values above
        ''' Integer.MaxValue read as negative; the two Object parameters arrive as runtime-wrapped
        ''' interface pointers.
        ''' </summary>
        <PreserveSig>
        Function ShowContextMenu(<[In]> <MarshalAs(UnmanagedType.U4)> p0 As Integer, _
                            <[In]> p1 As ImageDrawHelper.NativePoint, _
                            <[In], MarshalAs(UnmanagedType.Interface)> p2 As Object, _
                            <[In], MarshalAs(UnmanagedType.Interface)> p3 As Object) As Integer


        <PreserveSig>
        Function GetHostInfo(<[In], Out> p0 As ImageDrawHelper.DataHeader _
        ) As Integer

        <PreserveSig>
        Function ShowUI(<[In], MarshalAs(UnmanagedType.I4)> p0 As Integer, _
                            <[In]> p1 As IOleInPlaceActiveObject, _
                            <[In]> p2 As ImageDrawHelper.IOleCommandTarget, _
                            <[In]> p3 As IOleInPlaceFrame, _
                            <[In]> p4 As IOleInPlaceUIWindow) As Integer

        <PreserveSig>
        Function HideUI() As Integer

        <PreserveSig>
        Function UpdateUI() As Integer

        <PreserveSig>
        Function EnableModeless(<[In], MarshalAs(UnmanagedType.Bool)> p0 As Boolean) As Integer

        <PreserveSig>
        Function OnDocWindowActivate(<[In], MarshalAs(UnmanagedType.Bool)> p0 As Boolean) As Integer

        <PreserveSig>
        Function OnFrameWindowActivate(<[In], MarshalAs(UnmanagedType.Bool)> p0 As Boolean) As Integer

        <PreserveSig>
        Function ResizeBorder(<[In]> p0 As ImageDrawHelper.NativeRect, _
                        <[In]> p1 As IOleInPlaceUIWindow, p2 As Boolean) As Integer

        <PreserveSig>
        Function TranslateAccelerator(<[In]> ByRef p0 As ImageDrawHelper.NativeRecord _
                            , <[In]> ByRef p1 As Guid, <[In], MarshalAs(UnmanagedType.I4)> p2 As Integer) As Integer

        <PreserveSig>
        Function GetOptionKeyPath(<MarshalAs(UnmanagedType.LPArray)> <Out> p0 As String(), _
                            <[In], MarshalAs(UnmanagedType.U4)> p1 As Integer) As Integer

        ''' <summary>
        ''' Receives one drop target in p0 and hands one back through p1, which may be the same
        ''' object.
        ''' </summary>
        <PreserveSig>
        Function GetDropTarget(<[In], MarshalAs(UnmanagedType.Interface)> p0 As IDropTarget, _
                            <MarshalAs(UnmanagedType.Interface)> <Out> ByRef p1 As IDropTarget) _
                                As Integer

        <PreserveSig>
        Function GetExternal(<MarshalAs(UnmanagedType.Interface)> <Out> ByRef p0 As Object) As Integer

        ''' <summary>
        ''' A string the implementation assigns to the Out ByRef LPWStr p2 is copied into memory
        ''' allocated with CoTaskMemAlloc, which the native caller then owns.
        ''' </summary>
        <PreserveSig>
        Function TranslateUrl(<[In], MarshalAs(UnmanagedType.U4)> p0 As Integer, _
                            <[In], MarshalAs(UnmanagedType.LPWStr)> p1 As String, _
                            <MarshalAs(UnmanagedType.LPWStr)> <Out> ByRef p2 As String) As Integer


        <PreserveSig>
        Function FilterDataObject(p0 As IDataObject, <Out> ByRef p1 As IDataObject) As Integer


    End Interface

    <ComImport()>
    <Guid("00000122-0000-0000-C000-000000000046")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IDropTarget
        ''' <summary>
        ''' The U8 Long is passed by value as eight bytes. The ByRef Integer is marshaled both ways,
        ''' so a value the callee writes replaces the caller's value.
        ''' </summary>
        <PreserveSig>
        Function DragEnter(<[In], MarshalAs(UnmanagedType.Interface)> p0 As Object, <[In], MarshalAs(UnmanagedType.U4)> p1 As Integer, <[In], MarshalAs(UnmanagedType.U8)> p2 As Long, <[In], Out> ByRef p3 As Integer) As Integer
        <PreserveSig>
        Function DragOver(<[In], MarshalAs(UnmanagedType.U4)> p0 As Integer, <[In], MarshalAs(UnmanagedType.U8)> p1 As Long, <[In], Out> ByRef p2 As Integer) As Integer
        <PreserveSig>
        Function DragLeave() As Integer

        <PreserveSig>
        Function Drop(<[In], MarshalAs(UnmanagedType.Interface)> p0 As Object, <[In], MarshalAs(UnmanagedType.U4)> p1 As Integer, <[In], MarshalAs(UnmanagedType.U8)> p2 As Long, <[In], Out> ByRef p3 As Integer) As Integer

    End Interface

    <ComImport()>
    <Guid("6d5140c1-7436-11ce-8034-00aa006009fa")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <ComVisible(True)>
    Public Interface IServiceProvider

        ''' <summary>
        ''' p2 is a raw interface pointer, not a wrapped object. A non-zero pointer carries a
        ''' reference that the caller must release with Marshal.Release, and
        ''' Marshal.GetObjectForIUnknown can wrap it.
        ''' </summary>
        <PreserveSig>
        Function QueryService(<[In]> ByRef p0 As Guid, <[In]> ByRef p1 As Guid, <Out> ByRef p2 As IntPtr) As Integer

    End Interface

    <ComImport()>
    <Guid("00000115-0000-0000-C000-000000000046")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleInPlaceUIWindow
        ''' <summary>
        ''' Without PreserveSig, the runtime maps the native trailing out parameter to this return
        ''' value and converts a failing HRESULT into an exception, so callers get the window handle
        ''' directly.
        ''' </summary>
        Function GetWindow() As IntPtr

        <PreserveSig>
        Function ContextSensitiveHelp(p0 As Integer) As Integer

        <PreserveSig>
        Function GetBorder(<Out> p0 As ImageDrawHelper.NativeRect) As Integer

        <PreserveSig>
        Function RequestBorderSpace(<[In]> p0 As ImageDrawHelper.NativeRect) As Integer

        <PreserveSig>
        Function SetBorderSpace(<[In]> p0 As ImageDrawHelper.NativeRect) As Integer

        ''' <summary>
        ''' A Sub without PreserveSig, so a failing HRESULT surfaces as a COMException rather than
        ''' as a return code.
        ''' </summary>
        Sub SetActiveObject(<[In], MarshalAs(UnmanagedType.Interface)> p0 As IOleInPlaceActiveObject, _
                        <[In], MarshalAs(UnmanagedType.LPWStr)> p1 As String)

    End Interface

    ''' <summary>
    ''' GetWindow follows the same rule as IOleInPlaceUIWindow.GetWindow. The other methods return
    ''' their HRESULT directly.
    ''' </summary>
    <ComImport()>
    <Guid("00000116-0000-0000-C000-000000000046")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleInPlaceFrame
        Function GetWindow() As IntPtr

        <PreserveSig>
        Function ContextSensitiveHelp(p0 As Integer) As Integer

        <PreserveSig>
        Function GetBorder(<Out> p0 As ImageDrawHelper.NativeRect) As Integer

        <PreserveSig>
        Function RequestBorderSpace(<[In]> p0 As ImageDrawHelper.NativeRect) As Integer

        <PreserveSig>
        Function SetBorderSpace(<[In]> p0 As ImageDrawHelper.NativeRect) As Integer

        <PreserveSig>
        Function SetActiveObject(<[In], MarshalAs(UnmanagedType.Interface)> p0 As IOleInPlaceActiveObject, _
                        <[In], MarshalAs(UnmanagedType.LPWStr)> p1 As String) As Integer

        <PreserveSig>
        Function InsertMenus(<[In]> p0 As IntPtr, <[In], Out> p1 As ImageDrawHelper.SixIntBuffer) As Integer


        <PreserveSig>
        Function SetMenu(<[In]> p0 As IntPtr, <[In]> p1 As IntPtr, <[In]> p2 As IntPtr) As Integer


        <PreserveSig>
        Function RemoveMenus(<[In]> p0 As IntPtr) As Integer

        <PreserveSig>
        Function SetStatusText(<[In], MarshalAs(UnmanagedType.LPWStr)> p0 As String) As Integer

        <PreserveSig>
        Function EnableModeless(p0 As Boolean) As Integer


        ''' <summary>
        ''' p1 is marshaled as an unsigned 16-bit value, so the Short's bits pass through unchanged.
        ''' </summary>
        <PreserveSig>
        Function TranslateAccelerator(<[In]> ByRef p0 As ImageDrawHelper.NativeRecord _
        , <[In], MarshalAs(UnmanagedType.U2)> p1 As Short) As Integer


    End Interface


    ''' <summary>
    ''' ComVisible because this can be implemented in managed code and passed to
    ''' IOleObject.SetClientSite.
    ''' </summary>
    <ComImport()>
    <Guid("00000118-0000-0000-C000-000000000046")>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <ComVisible(True)>
    Public Interface IOleClientSite
        <PreserveSig>
        Function SaveObject() As Integer

        <PreserveSig>
        Function GetMoniker(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger, _
                            <[In], MarshalAs(UnmanagedType.U4)> p1 As UInteger, _
                            <Out, MarshalAs(UnmanagedType.Interface)> ByRef p2 As System.Runtime.InteropServices.ComTypes.IMoniker) As Integer

        <PreserveSig>
        Function Reset() As Integer

        <PreserveSig>
        Function SetEnabledFlag(<[In], MarshalAs(UnmanagedType.Bool)> p0 As Boolean) As Integer

        <PreserveSig>
        Function Flush() As Integer


    End Interface


    ''' <summary>
    ''' Handing an IDocHostUIHandler to SetUIHandler routes the document's calls for that interface
    ''' to the managed implementation.
    ''' </summary>
    <ComImport()>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <Guid("3050f3f0-98b5-11cf-bb82-00aa00bdce0b")>
    Friend Interface ICustomDoc

        ''' <summary>
        ''' Because this is a Sub marked PreserveSig, a failing HRESULT raises no exception and does
        ''' not reach the caller.
        ''' </summary>
        <PreserveSig>
        Sub SetUIHandler(p0 As IDocHostUIHandler)

    End Interface

    ''' <summary>
    ''' Every member uses PreserveSig, so callers must check each Integer result themselves; a
    ''' negative value is a failing HRESULT.
    ''' </summary>
    <ComImport()>
    <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    <Guid("00000112-0000-0000-C000-000000000046")>
    <ComVisible(True)>
    Friend Interface IOleObject
        <PreserveSig>
        Function SetClientSite(<[In], MarshalAs(UnmanagedType.Interface)> p0 As IOleClientSite) As Integer

        <PreserveSig>
        Function GetClientSite(<MarshalAs(UnmanagedType.Interface)> <Out> ByRef p0 As IOleClientSite _
                            ) As Integer

        <PreserveSig>
        Function SetHostNames(<[In], MarshalAs(UnmanagedType.LPWStr)> p0 As String, <[In], MarshalAs(UnmanagedType.LPWStr)> p1 As String) As Integer

        <PreserveSig>
        Function Close(<[In], MarshalAs(UnmanagedType.U4)> dwSaveOption As UInteger) As Integer


        <PreserveSig>
        Function SetMoniker(<[In], MarshalAs(UnmanagedType.U4)> p0 As Integer, _
                            <[In], MarshalAs(UnmanagedType.Interface)> p1 As ComTypes.IMoniker) As Integer

        <PreserveSig>
        Function GetMoniker(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger, _
                            <[In], MarshalAs(UnmanagedType.U4)> p1 As UInteger, <Out, MarshalAs(UnmanagedType.Interface)> ByRef _
                            p2 As ComTypes.IMoniker) As Integer

        <PreserveSig>
        Function InitFromData(<[In], MarshalAs(UnmanagedType.Interface)> p0 As IDataObject, <[In], MarshalAs(UnmanagedType.Bool)> p1 As Boolean, <[In], MarshalAs(UnmanagedType.U4)> p2 As UInteger) As Integer

        <PreserveSig>
        Function GetClipboardData(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger, <Out, MarshalAs(UnmanagedType.Interface)> ByRef p1 As IDataObject) As Integer

        <PreserveSig>
        Function GetObject(<MarshalAs(UnmanagedType.Interface)> <Out> ByRef p0 As Object) As Integer

        <PreserveSig>
        Function Lock() As Integer

        <PreserveSig>
        Function Unlock() As Integer

        ''' <summary>
        ''' p0 is In/Out ByRef, so the caller's Guid goes in and is overwritten by whatever the
        ''' object writes.
        ''' </summary>
        <PreserveSig>
        Function GetClassId(<[In], Out> ByRef p0 As Guid) As Integer

        <PreserveSig>
        Function GetName(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger, <MarshalAs(UnmanagedType.LPWStr)> <Out> _
                            ByRef p1 As String) As Integer

        <PreserveSig>
        Function Subscribe(<[In], MarshalAs(UnmanagedType.Interface)> p0 As ComTypes.IAdviseSink, _
                            <Out> ByRef p1 As Integer) As Integer

        <PreserveSig>
        Function Unsubscribe(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger) As Integer

        <PreserveSig>
        Function EnumAdvise(<Out> ByRef p0 As ComTypes.IEnumSTATDATA) As Integer

        <PreserveSig>
        Function GetAdviseId(<[In], MarshalAs(UnmanagedType.U4)> p0 As UInteger, <Out> ByRef p1 As Integer) As Integer


        ''' <summary>
        ''' MarshalAs Struct marshals the Object as a VARIANT. ByRef passes the VARIANT's address,
        ''' so the callee can replace the value the caller holds.
        ''' </summary>
        <PreserveSig>
        Function SetHost(<[In], MarshalAs(UnmanagedType.Struct)> ByRef p0 As Object) As Integer


    End Interface

End Module

End Namespace
