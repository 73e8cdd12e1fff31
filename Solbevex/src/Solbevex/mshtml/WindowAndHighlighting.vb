' Declares the COM interop views of the browser window object, the highlight rendering service and
' the markup container used with an MSHTML-hosted document. IHTMLWindow2 is a dual interface
' reached from a window, and it leads on to that window's document and current event object. The
' three IUnknown interfaces are called through their vtables, so the order of their members is
' part of the contract. A highlight segment is created by AddSegment from two display pointers and
' a render style. That same segment object is later handed back to MoveSegmentToPointers or
' RemoveSegment.
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml

    ''' <summary>
    ''' With no InterfaceType attribute the interface defaults to dual, so both the order of the
    ''' members below and their DispIds must line up with the native definition.
    ''' </summary>
    <ComImport()>
	<Guid("332C4427-26CB-11D0-B483-00C04FD90119")>
	<TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)>
	Friend Interface IHTMLWindow2
		Inherits IHTMLFramesCollection2
		''' <summary>
		''' item and length are redeclared with Shadows because COM interop does not place inherited
		''' interface members in the derived vtable; listing them first reproduces the slots the
		''' native interface inherits from IHTMLFramesCollection2.
		''' </summary>
		<DispId(0)>
		Shadows Function item(<[In], MarshalAs(UnmanagedType.Struct)> ByRef pvarIndex As Object) As Object
		<DispId(1001)>
		Shadows ReadOnly Property length() As Integer
		<DispId(1100)>
		ReadOnly Property frames() As Object
		<DispId(1101)>
		Property defaultStatus() As String
		<DispId(1102)>
		Property status() As String
		''' <summary>
		''' The returned Integer is the timer id to pass to clearTimeout; setInterval and
		''' clearInterval pair up the same way.
		''' </summary>
		<DispId(1172)>
		Function setTimeout(<[In], MarshalAs(UnmanagedType.BStr)> ByVal expression As String, <[In]> ByVal msec As Integer, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByRef language As Object) As Integer
		<DispId(1104)>
		Sub clearTimeout(<[In]> ByVal timerID As Integer)
		<DispId(1105)>
		Sub alert(<[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal message As String = "")
		<DispId(1110)>
		Function confirm(<[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal message As String = "") As Boolean
		<DispId(1111)>
		Function prompt(<[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal message As String = "", <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal defstr As String = "undefined") As Object
		<DispId(1125)>
		ReadOnly Property Image() As Object
		<DispId(14)>
		ReadOnly Property location() As Object
		<DispId(2)>
		ReadOnly Property history() As Object
		<DispId(3)>
		Sub close()
		<DispId(4)>
		Property opener() As Object
		<DispId(5)>
		ReadOnly Property navigator() As Object
		<DispId(11)>
		Property name() As String
		<DispId(12)>
		ReadOnly Property parent() As IHTMLWindow2
		<DispId(13)>
		Function open(<[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal url As String = "", <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal name As String = "", <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal features As String = "", <[In]> Optional ByVal replace As Boolean = False) As IHTMLWindow2
		<DispId(20)>
		ReadOnly Property self() As IHTMLWindow2
		<DispId(21)>
		ReadOnly Property top() As IHTMLWindow2
		<DispId(22)>
		ReadOnly Property window() As IHTMLWindow2
		<DispId(25)>
		Sub navigate(<[In], MarshalAs(UnmanagedType.BStr)> ByVal url As String)
		''' <summary>
		''' The handler properties take and return plain Objects, so a script function or any
		''' dispatch object can be assigned; their DispIds are the fixed negative ids of the native
		''' event properties.
		''' </summary>
		<DispId(-2147412098)>
		Property onfocus() As Object
		<DispId(-2147412097)>
		Property onblur() As Object
		<DispId(-2147412080)>
		Property onload() As Object
		<DispId(-2147412073)>
		Property onbeforeunload() As Object
		<DispId(-2147412079)>
		Property onunload() As Object
		<DispId(-2147412099)>
		Property onhelp() As Object
		<DispId(-2147412083)>
		Property onerror() As Object
		<DispId(-2147412076)>
		Property onresize() As Object
		<DispId(-2147412081)>
		Property onscroll() As Object
		''' <summary>
		''' document and event are typed to IHTMLDocument2 and IHTMLEventObj, so callers reach the
		''' page and the current event straight from the window without a further cast.
		''' </summary>
		<DispId(1151)>
		ReadOnly Property document() As IHTMLDocument2
		<DispId(1152)>
		ReadOnly Property [event]() As IHTMLEventObj
		<DispId(1153)>
		ReadOnly Property _newEnum() As Object
		<DispId(1154)>
		Function showModalDialog(<[In], MarshalAs(UnmanagedType.BStr)> ByVal dialog As String, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByRef varArgIn As Object, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByRef varOptions As Object) As Object
		<DispId(1155)>
		Sub showHelp(<[In], MarshalAs(UnmanagedType.BStr)> ByVal helpURL As String, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByVal helpArg As Object, <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal features As String = "")
		<DispId(1156)>
		ReadOnly Property screen() As Object
		<DispId(1157)>
		ReadOnly Property [Option]() As Object
		<DispId(1158)>
		Sub focus()
		<DispId(23)>
		ReadOnly Property closed() As Boolean
		<DispId(1159)>
		Sub blur()
		<DispId(1160)>
		Sub scroll(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(1161)>
		ReadOnly Property clientInformation() As Object
		<DispId(1173)>
		Function setInterval(<[In], MarshalAs(UnmanagedType.BStr)> ByVal expression As String, <[In]> ByVal msec As Integer, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByRef language As Object) As Integer
		<DispId(1163)>
		Sub clearInterval(<[In]> ByVal timerID As Integer)
		<DispId(1164)>
		Property offscreenBuffering() As Object
		''' <summary>
		''' execScript runs code in the window's script engine, using JScript when no language is
		''' given; whatever the script yields comes back as a boxed VARIANT.
		''' </summary>
		<DispId(1165)>
		Function execScript(<[In], MarshalAs(UnmanagedType.BStr)> ByVal code As String, <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal language As String = "JScript") As Object
		<DispId(1166)>
		Function toString() As String
		<DispId(1167)>
		Sub scrollBy(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(1168)>
		Sub scrollTo(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(6)>
		Sub moveTo(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(7)>
		Sub moveBy(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(9)>
		Sub resizeTo(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(8)>
		Sub resizeBy(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer)
		<DispId(1169)>
		ReadOnly Property external() As Object
	End Interface

    ''' <summary>
    ''' This interface is IUnknown-only, so calls go through vtable slots in declaration order;
    ''' reordering AddSegment, MoveSegmentToPointers or RemoveSegment would invoke the wrong native
    ''' method.
    ''' </summary>
    <ComImportAttribute()>
	<System.Runtime.InteropServices.GuidAttribute("3050F606-98B5-11CF-BB82-00AA00BDCE0B")>
	<System.Runtime.InteropServices.InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)>
	Friend Interface IHighlightRenderingServices
		''' <summary>
		''' AddSegment returns the new segment through the ByRef ppISegment argument; keep that
		''' object, since moving or removing the highlight later needs the same segment instance.
		''' </summary>
		Sub AddSegment(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal pDispPointerStart As IDisplayPointer, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal pDispPointerEnd As IDisplayPointer, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal pIRenderStyle As IHTMLRenderStyle, <MarshalAs(UnmanagedType.[Interface])> ByRef ppISegment As IHighlightSegment)
		Sub MoveSegmentToPointers(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal pISegment As IHighlightSegment, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal pDispPointerStart As IDisplayPointer, <[In], MarshalAs(UnmanagedType.[Interface])> ByVal pDispPointerEnd As IDisplayPointer)
		Sub RemoveSegment(<[In], MarshalAs(UnmanagedType.[Interface])> ByVal pISegment As IHighlightSegment)
	End Interface

    ''' <summary>
    ''' Segments of this type come from AddSegment above and are consumed by MoveSegmentToPointers
    ''' and RemoveSegment.
    ''' </summary>
    <ComImportAttribute()>
	<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)>
	<System.Runtime.InteropServices.GuidAttribute("3050F690-98B5-11CF-BB82-00AA00BDCE0B")>
	Friend Interface IHighlightSegment
		Inherits ISegment
		Sub GetPointers()
	End Interface

    ''' <summary>
    ''' IMarkupContainer is also vtable-based; OwningDoc hands back the document that owns the
    ''' container through an out argument rather than a return value.
    ''' </summary>
    <ComImportAttribute(), GuidAttribute("3050F5F9-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)>
	Friend Interface IMarkupContainer
		Sub OwningDoc(<Out(), MarshalAs(UnmanagedType.[Interface])> ByRef ppDoc As IHTMLDocument2)
	End Interface

End Namespace
