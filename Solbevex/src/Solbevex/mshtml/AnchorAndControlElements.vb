Imports System.Runtime.InteropServices

Namespace Solbevex.mshtml
''' <summary>
''' Dual interface from the engine. Early-bound calls use each member's position in this
''' declaration, and late-bound calls use its DispId. Both the member order and every DispId must
''' therefore match the engine's definition.
''' </summary>
<ComImport()> _
<Guid("3050F1DA-98B5-11CF-BB82-00AA00BDCE0B")> _
<TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
Friend Interface IHTMLAnchorElement

    ''' <summary>
    ''' DispId 0 is the anchor's default value. Here it carries the link address, and host, port,
    ''' pathname and the other URL parts below are portions of it.
    ''' </summary>
    <DispId(0)> _
    <System.Runtime.CompilerServices.IndexerName("href")> _
    Property Item() As String
    <DispId(1003)> _
    Property target() As String 'Get/put target window or frame for element.
    <DispId(1005)> _
    Property rel() As String 'Get/put relationship between target and current doc.
    <DispId(1006)> _
    Property rev() As String 'Get/put reverse relationship between target and current doc.
    <DispId(1007)> _
    Property urn() As String 'Get/put URN of target.
    <DispId(1008)> _
    Property Methods() As String
    <DispId(-2147418112)> _
    Property name() As String 'Get/put name of anchor.
    <DispId(1012)> _
    Property host() As String 'Get/put host:port portion of the Item.
    <DispId(1013)> _
    Property hostname() As String 'Get/put host name portion of the Item.
    <DispId(1014)> _
    Property pathname() As String 'Get/put pathname portion of the Item.
    <DispId(1015)> _
    Property port() As String 'Get/put port portion of the Item.
    <DispId(1016)> _
    Property protocol() As String 'Get/put protocol portion of the Item.
    <DispId(1017)> _
    Property search() As String 'Get/put query portion of the Item.
    <DispId(1018)> _
    Property hash() As String 'Get/put the hash value in the url
    ''' <summary>
    ''' The negative ids are standard dispatch ids shared across element interfaces. onblur,
    ''' onfocus, accessKey, tabIndex, focus and blur use the same values here and on
    ''' IHTMLControlElement.
    ''' </summary>
    <DispId(-2147412097)> _
    Property onblur() As Object
    <DispId(-2147412098)> _
    Property onfocus() As Object
    <DispId(-2147416107)> _
    Property accessKey() As String
    <DispId(1031)> _
    ReadOnly Property protocolLong() As String 'Get protocol.
    <DispId(1030)> _
    ReadOnly Property mimeType() As String 'Get the MIME type of the object's data
    <DispId(1032)> _
    ReadOnly Property nameProp() As String 'Returns the name specified in the object
    ''' <summary>
    ''' Declared as Short, so only tab indexes within -32768 to 32767 can be read or set through it.
    ''' </summary>
    <DispId(-2147418097)> _
    Property tabIndex() As Short 'Get/put tab index property.
    'Give focus to element (if can).
    <DispId(-2147416112)> _
    Sub focus()

    'Remove logical focus from element.
    <DispId(-2147416110)> _
    Sub blur()
End Interface

<ComImport()> _
<Guid("3050F4E9-98B5-11CF-BB82-00AA00BDCE0B")> _
<TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
Friend Interface IHTMLControlElement

    <DispId(-2147418097)> _
    Property tabIndex() As Short 'Get/put tab index property.  This corresponds to the position the element gets focus when pressing tab, etc

    'Give focus to element (if can).
    <DispId(-2147416112)> _
    Sub focus()

    <DispId(-2147416107)> _
    Property accessKey() As String

    <DispId(-2147412097)> _
    Property onblur() As Object

    <DispId(-2147412098)> _
    Property onfocus() As Object

    <DispId(-2147412076)> _
    Property onresize() As Object

    'Remove logical focus from element.
    <DispId(-2147416110)> _
    Sub blur()

    ''' <summary>
    ''' The filter is marshalled as a raw IUnknown rather than through a dispatch wrapper.
    ''' </summary>
    <DispId(-2147416095)> _
    Sub addFilter(<[In](), MarshalAs(UnmanagedType.IUnknown)> ByVal pUnk As Object)

    <DispId(-2147416094)> _
     Sub removeFilter(<[In](), MarshalAs(UnmanagedType.IUnknown)> ByVal pUnk As Object)

    <DispId(-2147416093)> _
     ReadOnly Property clientHeight() As Integer
    <DispId(-2147416092)> _
     ReadOnly Property clientWidth() As Integer
    <DispId(-2147416091)> _
     ReadOnly Property clientTop() As Integer
    <DispId(-2147416090)> _
     ReadOnly Property clientLeft() As Integer

End Interface

''' <summary>
''' A set of elements selected as whole controls. Each member's slot comes from the declaration
''' order, not from its DispId, so moving length changes the slot it is called through.
''' </summary>
<ComImport()> _
<TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
<Guid("3050F29C-98B5-11CF-BB82-00AA00BDCE0B")> _
Friend Interface IHTMLControlRange

    <DispId(1002)> _
    Sub [select]()

    <DispId(1003)> _
    Sub add(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal item As IHTMLControlElement)

    <DispId(1004)> _
    Sub remove(<[In]()> ByVal index As Integer)

    ''' <summary>
    ''' Items come back as IHTMLElement, but add takes IHTMLControlElement. An item read here must
    ''' be queried for IHTMLControlElement before it can be passed back to add.
    ''' </summary>
    <DispId(0)> _
    Function item(<[In]()> ByVal index As Integer) As <MarshalAs(UnmanagedType.Interface)> IHTMLElement

    ''' <summary>
    ''' The optional argument travels as a VARIANT and may be left out.
    ''' </summary>
    <DispId(1006)> _
    Sub scrollIntoView(<[In](), [Optional](), MarshalAs(UnmanagedType.Struct)> ByVal varargStart As Object)

    <DispId(1007)> _
    Function queryCommandSupported(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    <DispId(1008)> _
    Function queryCommandEnabled(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    <DispId(1009)> _
    Function queryCommandState(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    <DispId(1010)> _
    Function queryCommandIndeterm(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    <DispId(1011)> _
    Function queryCommandText(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(1012)> _
    Function queryCommandValue(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As <MarshalAs(UnmanagedType.Struct)> Object

    ''' <summary>
    ''' Leaving out showUI and value sends False and Nothing. The command then runs without its
    ''' dialog and with an empty VARIANT as its argument.
    ''' </summary>
    <DispId(1013)> _
    Function execCommand(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String, <[In]()> Optional ByVal showUI As Boolean = False, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal value As Object = Nothing) As Boolean

    <DispId(1014)> _
    Function execCommandShowHelp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal cmdID As String) As Boolean

    <DispId(1015)> _
    Function commonParentElement() As <MarshalAs(UnmanagedType.Interface)> IHTMLElement

    <DispId(1005)> _
    ReadOnly Property length() As Integer

End Interface

End Namespace
