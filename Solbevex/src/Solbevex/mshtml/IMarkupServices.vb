' Declares COM interop types for the HTML engine's markup layer. IMarkupServices creates markup
' pointers and elements, and it converts between a text range and a start and finish pair of
' pointers. IMarkupPointer moves and compares single positions, ISegment returns the ends of a
' highlighted run, and IHTMLCaret places and reads the caret. A typical flow creates two pointers,
' sets them from a range with MovePointersToRange, works on the markup, and then writes the result
' back with MoveRangeToPointers. In IUnknown-only interfaces the order of declaration fixes the
' call slot of each member, so reordering or removing members makes calls land on the wrong
' method.
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml

''' <summary>
''' Creates markup pointers and moves them to and from text ranges. IUnknown-only: members stand in
''' the engine's slot order, up to the last one the code calls.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F4A0-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IMarkupServices
    ''' <summary>
    ''' The pointer comes back through the ByRef parameter rather than as a return value. It must be
    ''' positioned before anyone compares or moves it.
    ''' </summary>
    Sub CreateMarkupPointer(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppPointer As IMarkupPointer)
    Sub CreateMarkupContainer(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppMarkupContainer As IMarkupContainer)
    ''' <summary>
    ''' LPWStr marshals the attribute text as a null-terminated UTF-16 string, and the element is
    ''' returned through ppElement.
    ''' </summary>
    Sub CreateElement(<[In]()> ByVal tagID As Integer, <MarshalAs(UnmanagedType.LPWStr), [In]()> ByVal pchAttributes As String, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppElement As IHTMLElement)
    Sub CloneElement(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElemCloneThis As IHTMLElement, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppElementTheClone As IHTMLElement)
    Sub InsertElement(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElementInsert As IHTMLElement, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerFinish As IMarkupPointer)
    Sub RemoveElement(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElementRemove As IHTMLElement)
    Sub Remove(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerFinish As IMarkupPointer)
    Sub Copy(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerSourceStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerSourceFinish As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerTarget As IMarkupPointer)
    Sub Move(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerSourceStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerSourceFinish As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerTarget As IMarkupPointer)
    ''' <summary>
    ''' cch is the count of characters to insert, for example 3 for "abc".
    ''' </summary>
    Sub InsertText(<MarshalAs(UnmanagedType.LPWStr), [In]()> ByVal pchText As String, <[In]()> ByVal cch As Integer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerTarget As IMarkupPointer)
    ''' <summary>
    ''' dwFlags is declared UInt32 so that it marshals as an unsigned 32-bit value. The two pointers
    ''' are inputs, while the container is an output.
    ''' </summary>
    Sub ParseString(<MarshalAs(UnmanagedType.LPWStr), [In]()> ByVal pchHTML As String, <[In]()> ByVal dwFlags As UInt32, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppContainerResult As IMarkupContainer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal ppPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal ppPointerFinish As IMarkupPointer)
    Sub ParseGlobal(<[In]()> ByVal hglobalHTML As IntPtr, <[In]()> ByVal dwFlags As UInt32, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppContainerResult As IMarkupContainer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerFinish As IMarkupPointer)
    Sub IsScopedElement(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElement As IHTMLElement, <Out()> ByRef pfScoped As Integer)
    Sub GetElementTagId(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElement As IHTMLElement, <Out()> ByRef ptagId As Integer)
    ''' <summary>
    ''' The name goes across as a BSTR, and the tag id comes back through the ByRef parameter.
    ''' </summary>
    Sub GetTagIDForName(<MarshalAs(UnmanagedType.BStr), [In]()> ByVal bstrName As String, <Out()> ByRef ptagId As Integer)
    Sub GetNameForTagID(<[In]()> ByVal tagId As Integer, <MarshalAs(UnmanagedType.BStr), Out()> ByRef pbstrName As String)
    ''' <summary>
    ''' The range comes first here but last in MoveRangeToPointers, so swapping the two calls'
    ''' argument orders fails at the COM boundary. Both pointers must already exist, because this
    ''' method only sets their positions.
    ''' </summary>
    Sub MovePointersToRange(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIRange As IHTMLTxtRange, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerFinish As IMarkupPointer)
    Sub MoveRangeToPointers(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerFinish As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIRange As IHTMLTxtRange)
End Interface

''' <summary>
''' A position in the markup between two characters or tags. IUnknown-only, members in slot order
''' up to the last one the code calls. The BOOL results are 4-byte integers: test for non-zero.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F49F-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IMarkupPointer
    Sub OwningDoc(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppDoc As IHTMLDocument2)
    ''' <summary>
    ''' Gravity decides which side a pointer stays on when content is inserted exactly at its
    ''' position. 0 means left and 1 means right.
    ''' </summary>
    Sub Gravity(<Out()> ByRef pGravity As _POINTER_GRAVITY)
    Sub SetGravity(<[In]()> ByVal Gravity As _POINTER_GRAVITY)
    Sub Cling(<Out()> ByRef pfCling As Integer)
    Sub SetCling(<[In]()> ByVal fCLing As Integer)
    Sub Unposition()
    Sub IsPositioned(<Out()> ByRef pfPositioned As Integer)
    Sub GetContainer(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppContainer As IMarkupContainer)
    ''' <summary>
    ''' The element is typed Object but marshalled as an interface, so any COM element object can be
    ''' passed. The side of the element is an ELEM_ADJ value from HTMLEditControl.
    ''' </summary>
    Sub MoveAdjacentToElement(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pElement As Object, <[In]()> ByVal eAdj As HTMLEditControl.ELEM_ADJ)
    Sub MoveToPointer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointer As IMarkupPointer)
    Sub MoveToContainer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pContainer As IMarkupContainer, <[In]()> ByVal fAtStart As Integer)
    ''' <summary>
    ''' A non-zero fMove moves the pointer, and zero only reports what lies to the left. pcch is
    ''' in/out, and pchText is a raw pointer, so the caller owns the character buffer and must size
    ''' it for pcch characters.
    ''' </summary>
    Sub Left(<[In]()> ByVal fMove As Integer, <Out()> ByRef pContext As Integer, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppElement As IHTMLElement, <[In](), Out()> ByRef pcch As Integer, <[In]()> ByVal pchText As IntPtr)
    Sub Right(<[In]()> ByVal fMove As Integer, <Out()> ByRef pContext As Integer, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppElement As IHTMLElement, <[In](), Out()> ByRef pcch As Integer, <[In]()> ByVal pchText As IntPtr)
    Sub CurrentScope(<MarshalAs(UnmanagedType.Interface), Out()> ByRef ppElemCurrent As IHTMLElement)
    Sub IsLeftOf(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerThat As IMarkupPointer, <Out()> ByRef pfResult As Integer)
    Sub IsLeftOfOrEqualTo(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerThat As IMarkupPointer, <Out()> ByRef pfResult As Integer)
    Sub IsRightOf(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerThat As IMarkupPointer, <Out()> ByRef pfResult As Integer)
    Sub IsRightOfOrEqualTo(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerThat As IMarkupPointer, <Out()> ByRef pfResult As Integer)
    Sub IsEqualTo(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pPointerThat As IMarkupPointer, <Out()> ByRef pfAreEqual As Integer)
    ''' <summary>
    ''' The unit is passed as the integer value of TextUnits.MoveUnit, so that enum's numbering must
    ''' follow the engine's order.
    ''' </summary>
    Sub MoveUnit(<[In]()> ByVal muAction As TextUnits.MoveUnit)
End Interface

''' <summary>
''' Base of IHighlightSegment: the start and end of a highlighted run.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F683-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface ISegment
    ''' <summary>
    ''' Both pointers are inputs, so the caller creates them first, for example with
    ''' CreateMarkupPointer, and this call then positions them.
    ''' </summary>
    Sub GetPointers(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIStart As IMarkupPointer, <MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIEnd As IMarkupPointer)
End Interface

''' <summary>
''' The caret of the editable document. IUnknown-only, members in slot order.
''' </summary>
<ComImport()> _
<GuidAttribute("3050F604-98B5-11CF-BB82-00AA00BDCE0B")> _
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IHTMLCaret
    Sub MoveCaretToPointer(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer, <[In]()> ByVal fScrollIntoView As Integer, <[In]()> ByVal eDir As CARET_DIRECTION)
    ''' <summary>
    ''' Like MoveCaretToPointer, but with an extra visibility flag that comes before the scroll
    ''' flag. Both are 4-byte integers where non-zero means true.
    ''' </summary>
    Sub MoveCaretToPointerEx(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer, <[In]()> ByVal fVisible As Integer, <[In]()> ByVal fScrollIntoView As Integer, <[In]()> ByVal eDir As CARET_DIRECTION)
    ''' <summary>
    ''' The caller supplies an existing pointer, which this call moves to the caret.
    ''' </summary>
    Sub MoveMarkupPointerToCaret(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pIMarkupPointer As IMarkupPointer)
    Sub MoveDisplayPointerToCaret(<MarshalAs(UnmanagedType.Interface), [In]()> ByVal pDispPointer As IDisplayPointer)
    Sub IsVisible(<Out()> ByRef pIsVisible As Integer)
    Sub Show(<[In]()> ByVal fScrollIntoView As Integer)
    Sub Hide()
    Sub InsertText(<MarshalAs(UnmanagedType.LPWStr), [In]()> ByVal pText As String, <[In]()> ByVal lLen As Integer)
    Sub ScrollIntoView()
    ''' <summary>
    ''' The location is written into a CaretPosition, whose layout must match two 32-bit integers.
    ''' </summary>
    Sub GetLocation(<Out()> ByRef pPoint As CaretPosition, <[In]()> ByVal fTranslate As Integer)
    Sub GetCaretDirection(<Out()> ByRef peDir As CARET_DIRECTION)
    Sub SetCaretDirection(<[In]()> ByVal eDir As CARET_DIRECTION)
End Interface

''' <summary>
''' The members take the implicit values 0 to 3 in order, and the engine reads those numbers.
''' </summary>
Friend Enum CARET_DIRECTION
    CARET_DIRECTION_INDETERMINATE
    CARET_DIRECTION_SAME
    CARET_DIRECTION_BACKWARD
    CARET_DIRECTION_FORWARD
End Enum

Friend Enum COORD_SYSTEM
    COORD_SYSTEM_GLOBAL = 0
    COORD_SYSTEM_PARENT = 1
    COORD_SYSTEM_CONTAINER = 2
    COORD_SYSTEM_CONTENT = 3
    COORD_SYSTEM_FRAME = 4
    COORD_SYSTEM_CLIENT = 5
End Enum

''' <summary>
''' Numbering starts at 1, so the zero value of this enum matches no member.
''' </summary>
Friend Enum POINTER_MOVE_UNIT
    DISPLAY_MOVEUNIT_PreviousLine = 1
    DISPLAY_MOVEUNIT_NextLine = 2
    DISPLAY_MOVEUNIT_CurrentLineStart = 3
    DISPLAY_MOVEUNIT_CurrentLineEnd = 4
    DISPLAY_MOVEUNIT_TopOfWindow = 5
    DISPLAY_MOVEUNIT_BottomOfWindow = 6
End Enum

''' <summary>
''' 0 and 1 are the values passed to and read from IMarkupPointer.Gravity and SetGravity.
''' </summary>
Friend Enum _POINTER_GRAVITY
    POINTER_GRAVITY_Left = 0
    POINTER_GRAVITY_Right = 1
End Enum

Friend Enum _DISPLAY_GRAVITY
    DISPLAY_GRAVITY_PreviousLine = 1
    DISPLAY_GRAVITY_NextLine = 2
End Enum

''' <summary>
''' The edge or corner of an element that is being resized (the engine's ELEMENT_CORNER).
''' </summary>
Friend Enum SnapEdge
    ''' <summary>
    ''' None is 0, so an unset SnapEdge means no edge.
    ''' </summary>
    None = 0
    Top = 1
    Left = 2
    Bottom = 3
    Right = 4
    TopLeft = 5
    TopRight = 6
    BottomLeft = 7
    BottomRight = 8
End Enum

''' <summary>
''' A point in pixels (the engine's POINT).
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Friend Structure CaretPosition
    ''' <summary>
    ''' Dim in a structure declares public fields. With sequential layout the order x then y is the
    ''' memory order, so swapping the two lines would swap the coordinates.
    ''' </summary>
    Dim x As Integer
    Dim y As Integer
End Structure

''' <summary>
''' A rectangle in pixels (the engine's RECT).
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Friend Structure RECT
    ''' <summary>
    ''' The field order left, top, right, bottom is the memory order. Width is right minus left, so
    ''' left 10 and right 30 give a width of 20.
    ''' </summary>
    Dim left As Integer
    Dim top As Integer
    Dim right As Integer
    Dim bottom As Integer
End Structure

Namespace TextUnits
    ''' <summary>
    ''' The units IMarkupPointer.MoveUnit moves by (the engine's MOVEUNIT_ACTION), in its order.
    ''' </summary>
    Friend Enum MoveUnit
        ''' <summary>
        ''' Each following member is one higher, so MOVEUNIT_NEXTBLOCK is 19. The URL members list
        ''' NEXT before PREV, unlike the other pairs, and that order has to be kept.
        ''' </summary>
        MOVEUNIT_PREVCHAR = 0
        MOVEUNIT_NEXTCHAR
        MOVEUNIT_PREVCLUSTERBEGIN
        MOVEUNIT_NEXTCLUSTERBEGIN
        MOVEUNIT_PREVCLUSTEREND
        MOVEUNIT_NEXTCLUSTEREND
        MOVEUNIT_PREVWORDBEGIN
        MOVEUNIT_NEXTWORDBEGIN
        MOVEUNIT_PREVWORDEND
        MOVEUNIT_NEXTWORDEND
        MOVEUNIT_PREVPROOFWORD
        MOVEUNIT_NEXTPROOFWORD
        MOVEUNIT_NEXTURLBEGIN
        MOVEUNIT_PREVURLBEGIN
        MOVEUNIT_NEXTURLEND
        MOVEUNIT_PREVURLEND
        MOVEUNIT_PREVSENTENCE
        MOVEUNIT_NEXTSENTENCE
        MOVEUNIT_PREVBLOCK
        MOVEUNIT_NEXTBLOCK
    End Enum
End Namespace

Namespace Constants
    ''' <summary>
    ''' The unit names that IHTMLTxtRange's expand, move, moveStart and moveEnd take. The engine
    ''' has no line unit: a sentence is the nearest run that it expands to.
    ''' </summary>
    Friend NotInheritable Class TextUnit
        ''' <summary>
        ''' These unit names are passed as plain strings, so the compiler does not check the
        ''' spelling.
        ''' </summary>
        Friend Const TextUnit_Char As String = "character"
        Friend Const TextUnit_Line As String = "sentence"
    End Class
End Namespace

End Namespace
