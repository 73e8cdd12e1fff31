Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
''' <summary>
''' IUnknown-only interface with no names or DispIds, so every member is called purely by its slot.
''' Adding, removing or reordering members sends every later call to the wrong engine method.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F69D-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IDisplayServices

    ''' <summary>
    ''' The new pointer arrives through the out parameter. These members are not PreserveSig, so a
    ''' failing HRESULT surfaces as an exception instead of a return value.
    ''' </summary>
    Sub CreateDisplayPointer(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppDispPointer As IDisplayPointer)

    ''' <summary>
    ''' The rectangle is converted in place. Pass a copy if the original coordinates are still
    ''' needed.
    ''' </summary>
    Sub TransformRect(<[In](), [Out]()> ByRef pRect As RECT, <[In]()> ByVal eSource As COORD_SYSTEM, <[In]()> ByVal eDestination As COORD_SYSTEM, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIElement As Object)

    'Converts a point from one coordinate system to another; the point is an [in, out] param
    Sub TransformPoint(<[In](), [Out]()> ByRef pPoint As CaretPosition, <[In]()> ByVal eSource As COORD_SYSTEM, <[In]()> ByVal eDestination As COORD_SYSTEM, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIElement As Object)

    Sub GetCaret(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppCaret As IHTMLCaret)

    Sub GetComputedStyle(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointer As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppComputedStyle As Object)

    'Scrolls the specified rectangle into view.
    Sub ScrollRectIntoView(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIElement As Object, <[In]()> ByVal rect As RECT)

    ''' <summary>
    ''' This flag and the Integer results on IDisplayPointer carry a 4-byte BOOL. Zero means false
    ''' and any other value true, so test for non-zero rather than for 1.
    ''' </summary>
    Sub HasFlowLayout(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIElement As Object, <Out()> ByRef pfHasFlowLayout As Integer)

End Interface

''' <summary>
''' The same slot-order rule as IDisplayServices applies to every member below.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F69E-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IDisplayPointer

    'Positions the pointer at the coordinates specified in the ptPoint parameter.
    Sub moveToPoint(<[In]()> ByVal ptPoint As CaretPosition, <[In]()> ByVal eCoordSystem As COORD_SYSTEM, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElementContext As Object, <[In]()> ByVal dwHitTestOptions As UInt32, <Out()> ByRef pdwHitTestResults As UInt32)

    'Moves the pointer by amount specified.
    Sub MoveUnit(<[In]()> ByVal eMoveUnit As POINTER_MOVE_UNIT, <[In]()> ByVal lXPos As Integer)

    Sub PositionMarkupPointer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pMarkupPointer As IMarkupPointer)

    Sub MoveToPointer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer)

    'Sets the pointing gravity for the current IDisplayPointer object.
    Sub SetPointerGravity(<[In]()> ByVal eGravity As _POINTER_GRAVITY)

    'Retrieves the pointing gravity for the current IDisplayPointer object.
    Sub GetPointerGravity(<Out()> ByRef peGravity As _POINTER_GRAVITY)

    'Sets the gravity for display.
    Sub SetDisplayGravity(<[In]()> ByVal eGravity As _DISPLAY_GRAVITY)

    'Retrieves the gravity for display.
    Sub GetDisplayGravity(<Out()> ByRef peGravity As _DISPLAY_GRAVITY)

    'Determines if IDisplayPointer is set to a valid point in the display.
    Sub IsPositioned(<Out()> ByRef pfPositioned As Integer)

    Sub Unposition()

    Sub IsEqualTo(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer, <Out()> ByRef pfIsEqual As Integer)

    Sub IsLeftOf(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer, <Out()> ByRef pfIsLeftOf As Integer)

    Sub IsRightOf(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer, <Out()> ByRef pfIsRightOf As Integer)

    Sub IsAtBOL(<Out()> ByRef pfBOL As Integer)


    Sub MoveToMarkupPointer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointer As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispLineContext As IDisplayPointer)


    Sub scrollIntoView()

    Sub GetLineInfo(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppLineInfo As Object)


    Sub GetFlowElement(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppLayoutElement As Object)
    Sub QueryBreaks(<Out()> ByRef pdwBreaks As UInt32)
End Interface

End Namespace
