' Declares, for .NET interop, the MSHTML element interface that covers mouse capture, scrolling,
' focus, layout metrics, dynamic expressions, event hooks, behaviors and adjacent-content editing.
' Callers cast an existing MSHTML element object to this interface and call its members. The
' runtime routes each call through the COM vtable, so the member order here has to follow the
' native slot order. The DispId on each member has to match the dispatch identifier that the COM
' object reports to late-bound callers. Bounding rectangles come back as the IHTMLRect declared
' alongside, and element arguments use IHTMLElement.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
    ''' <summary>
    ''' ComImport with this Guid makes the runtime get the interface by QueryInterface on the
    ''' underlying COM object instead of implementing it in .NET. FDual marks it as reachable both
    ''' through the vtable and through IDispatch. Inserting, removing or reordering a member shifts
    ''' every later slot, so calls would land on the wrong native method.
    ''' </summary>
    <ComImport(), TypeLibType(TypeLibTypeFlags.FDispatchable Or TypeLibTypeFlags.FDual), Guid("3050F434-98B5-11CF-BB82-00AA00BDCE0B")>
    Friend Interface IHTMLElement2

        <DispId(-2147417073)> ReadOnly Property scopeName() As String
        ''' <summary>
        ''' setCapture and releaseCapture work as a pair: capture taken here stays with the element
        ''' until releaseCapture is called. When the caller leaves out the argument, Visual Basic
        ''' supplies True at the call site.
        ''' </summary>
        <DispId(-2147417072)> Sub setCapture(<[In]> Optional ByVal containerCapture As Boolean = True)
        <DispId(-2147417071)> Sub releaseCapture()
        ''' <summary>
        ''' Each on... handler property is typed Object because the handler value crosses the
        ''' boundary as a VARIANT rather than as a typed delegate.
        ''' </summary>
        <DispId(-2147412066)> Property onlosecapture() As Object
        <DispId(-2147417070)> Function componentFromPoint(<[In]> ByVal x As Integer, <[In]> ByVal y As Integer) As <MarshalAs(UnmanagedType.BStr)> String
        ''' <summary>
        ''' The scroll component is marshaled as a VARIANT (UnmanagedType.Struct), so a boxed string
        ''' goes across as such.
        ''' </summary>
        <DispId(-2147417069)> Sub doScroll(<[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByVal component As Object)
        <DispId(-2147412081)> Property onscroll() As Object
        <DispId(-2147412063)> Property ondrag() As Object
        <DispId(-2147412062)> Property ondragend() As Object
        <DispId(-2147412061)> Property ondragenter() As Object
        <DispId(-2147412060)> Property ondragover() As Object
        <DispId(-2147412059)> Property ondragleave() As Object
        <DispId(-2147412058)> Property ondrop() As Object
        <DispId(-2147412054)> Property onbeforecut() As Object
        <DispId(-2147412057)> Property oncut() As Object
        <DispId(-2147412053)> Property onbeforecopy() As Object
        <DispId(-2147412056)> Property oncopy() As Object
        <DispId(-2147412052)> Property onbeforepaste() As Object
        <DispId(-2147412055)> Property onpaste() As Object
        <DispId(-2147417105)> ReadOnly Property currentStyle() As Object
        <DispId(-2147412065)> Property onpropertychange() As Object
        ''' <summary>
        ''' getClientRects returns an untyped interface pointer that has to be used late-bound.
        ''' getBoundingClientRect, by contrast, is typed as IHTMLRect, so its edges can be read
        ''' directly.
        ''' </summary>
        <DispId(-2147417068)> Function getClientRects() As <MarshalAs(UnmanagedType.Interface)> Object
        <DispId(-2147417067)> Function getBoundingClientRect() As <MarshalAs(UnmanagedType.Interface)> IHTMLRect
        ''' <summary>
        ''' setExpression, getExpression and removeExpression are all keyed by the same propname
        ''' string. getExpression hands back the stored expression as a VARIANT.
        ''' </summary>
        <DispId(-2147417608)> Sub setExpression(<[In], MarshalAs(UnmanagedType.BStr)> ByVal propname As String, <[In], MarshalAs(UnmanagedType.BStr)> ByVal expression As String, <[In], MarshalAs(UnmanagedType.BStr)> Optional ByVal language As String = "")
        <DispId(-2147417607)> Function getExpression(<[In], MarshalAs(UnmanagedType.BStr)> ByVal propname As String) As <MarshalAs(UnmanagedType.Struct)> Object
        <DispId(-2147417606)> Function removeExpression(<[In], MarshalAs(UnmanagedType.BStr)> ByVal propname As String) As Boolean
        <DispId(-2147418097)> Property tabIndex() As Short
        <DispId(-2147416112)> Sub focus()
        <DispId(-2147416107)> Property accessKey() As String
        <DispId(-2147412097)> Property onblur() As Object
        <DispId(-2147412098)> Property onfocus() As Object
        <DispId(-2147412076)> Property onresize() As Object
        <DispId(-2147416110)> Sub blur()
        ''' <summary>
        ''' addFilter and removeFilter pass the filter as a raw IUnknown pointer, so any COM object
        ''' can be handed over without an IDispatch view.
        ''' </summary>
        <DispId(-2147416095)> Sub addFilter(<[In], MarshalAs(UnmanagedType.IUnknown)> ByVal pUnk As Object)
        <DispId(-2147416094)> Sub removeFilter(<[In], MarshalAs(UnmanagedType.IUnknown)> ByVal pUnk As Object)
        <DispId(-2147416093)> ReadOnly Property clientHeight() As Integer
        <DispId(-2147416092)> ReadOnly Property clientWidth() As Integer
        <DispId(-2147416091)> ReadOnly Property clientTop() As Integer
        <DispId(-2147416090)> ReadOnly Property clientLeft() As Integer
        ''' <summary>
        ''' The handler is marshaled as IDispatch, so a .NET handler object must be visible to COM
        ''' for the call to succeed. To remove a hook, detachEvent needs the same event name and the
        ''' same handler object that were passed here.
        ''' </summary>
        <DispId(-2147417605)> Function attachEvent(<[In], MarshalAs(UnmanagedType.BStr)> ByVal [event] As String, <[In], MarshalAs(UnmanagedType.IDispatch)> ByVal pdisp As Object) As Boolean
        <DispId(-2147417604)> Sub detachEvent(<[In], MarshalAs(UnmanagedType.BStr)> ByVal [event] As String, <[In], MarshalAs(UnmanagedType.IDispatch)> ByVal pdisp As Object)
        <DispId(-2147412996)> ReadOnly Property readyState() As Object
        <DispId(-2147412087)> Property onreadystatechange() As Object
        <DispId(-2147412050)> Property onrowsdelete() As Object
        <DispId(-2147412049)> Property onrowsinserted() As Object
        <DispId(-2147412048)> Property oncellchange() As Object
        <DispId(-2147412995)> Property dir() As String
        ''' <summary>
        ''' The control range comes back as an IDispatch-typed Object, so its members are reachable
        ''' only through late binding or a further cast.
        ''' </summary>
        <DispId(-2147417056)> Function createControlRange() As <MarshalAs(UnmanagedType.IDispatch)> Object
        <DispId(-2147417055)> ReadOnly Property scrollHeight() As Integer
        <DispId(-2147417054)> ReadOnly Property scrollWidth() As Integer
        <DispId(-2147417053)> Property scrollTop() As Integer
        <DispId(-2147417052)> Property scrollLeft() As Integer
        <DispId(-2147417050)> Sub clearAttributes()
        <DispId(-2147417049)> Sub mergeAttributes(<[In], MarshalAs(UnmanagedType.Interface)> ByVal mergeThis As IHTMLElement)
        <DispId(-2147412047)> Property oncontextmenu() As Object
        ''' <summary>
        ''' insertAdjacentElement and applyElement both pair an element pointer with a position
        ''' string. Each returns the affected element as an IHTMLElement.
        ''' </summary>
        <DispId(-2147417043)> Function insertAdjacentElement(<[In], MarshalAs(UnmanagedType.BStr)> ByVal where As String, <[In], MarshalAs(UnmanagedType.Interface)> ByVal insertedElement As IHTMLElement) As <MarshalAs(UnmanagedType.Interface)> IHTMLElement
        <DispId(-2147417047)> Function applyElement(<[In], MarshalAs(UnmanagedType.Interface)> ByVal apply As IHTMLElement, <[In], MarshalAs(UnmanagedType.BStr)> ByVal where As String) As <MarshalAs(UnmanagedType.Interface)> IHTMLElement
        <DispId(-2147417042)> Function getAdjacentText(<[In], MarshalAs(UnmanagedType.BStr)> ByVal where As String) As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(-2147417041)> Function replaceAdjacentText(<[In], MarshalAs(UnmanagedType.BStr)> ByVal where As String, <[In], MarshalAs(UnmanagedType.BStr)> ByVal newText As String) As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(-2147417040)> ReadOnly Property canHaveChildren() As Boolean
        ''' <summary>
        ''' pvarFactory is passed ByRef, so it goes across as a pointer to a VARIANT. The Integer
        ''' returned here is the cookie that removeBehavior expects later.
        ''' </summary>
        <DispId(-2147417032)> Function addBehavior(<[In], MarshalAs(UnmanagedType.BStr)> ByVal bstrURL As String, <[In], [Optional], MarshalAs(UnmanagedType.Struct)> ByRef pvarFactory As Object) As Integer
        <DispId(-2147417031)> Function removeBehavior(<[In]> ByVal cookie As Integer) As Boolean
        <DispId(-2147417048)> ReadOnly Property runtimeStyle() As Object
        <DispId(-2147417030)> ReadOnly Property behaviorUrns() As Object
        <DispId(-2147417029)> Property tagUrn() As String
        <DispId(-2147412043)> Property onbeforeeditfocus() As Object
        ''' <summary>
        ''' readyStateValue gives the ready state as a plain Integer, whereas readyState above
        ''' returns it as an untyped VARIANT.
        ''' </summary>
        <DispId(-2147417028)> ReadOnly Property readyStateValue() As Integer
        ''' <summary>
        ''' The matching elements come back as an untyped interface pointer that the caller must
        ''' cast or use late-bound.
        ''' </summary>
        <DispId(-2147417027)> Function getElementsByTagName(<[In], MarshalAs(UnmanagedType.BStr)> ByVal v As String) As <MarshalAs(UnmanagedType.Interface)> Object
    End Interface
End Namespace
