Namespace ComInterfaces
''' <summary>
''' Declared IDispatch-only, so calls bind by DispId and member order does not matter. The
''' trailing comments give the COM type each .NET type stands for: variant as Object, long as
''' Integer, BSTR as String.
''' </summary>
<System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("3050F240-98B5-11CF-BB82-00AA00BDCE0B"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)> _
Friend Interface IHTMLImgElement
    ''' <summary>
    ''' Members with only a getter here cannot be assigned from .NET, while the others can be both
    ''' read and set.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(2002)> Property IsMap() As Boolean 'Boolean
    <System.Runtime.InteropServices.DispId(2008)> Property UseMap() As String
    ''' <summary>
    ''' The members from mimeType through nameProp are all read-only and all return String,
    ''' including FileSize and the date values, so callers must parse any number or date themselves.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(2010)> ReadOnly Property mimeType() As String
    <System.Runtime.InteropServices.DispId(2011)> ReadOnly Property FileSize() As String
    <System.Runtime.InteropServices.DispId(2012)> ReadOnly Property FileCreatedDate() As String
    <System.Runtime.InteropServices.DispId(2013)> ReadOnly Property FileModifiedDate() As String
    <System.Runtime.InteropServices.DispId(2014)> ReadOnly Property FileLastModifiedDate() As String
    <System.Runtime.InteropServices.DispId(2015)> ReadOnly Property protocol() As String
    <System.Runtime.InteropServices.DispId(2016)> ReadOnly Property href() As String
    <System.Runtime.InteropServices.DispId(2017)> ReadOnly Property nameProp() As String
    ''' <summary>
    ''' border is typed Object because the variant it wraps may carry either a number or a string,
    ''' so callers should check its runtime type before converting it.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1004)> Property border() As Object 'variant
    <System.Runtime.InteropServices.DispId(1005)> Property Hspace() As Integer 'long
    <System.Runtime.InteropServices.DispId(1006)> Property Vspace() As Integer 'long
    <System.Runtime.InteropServices.DispId(1002)> Property alt() As String 'BSTR
    ''' <summary>
    ''' ImageSnapHandler combines src with the element id to key its stored original sizes, so two
    ''' images with the same id and src share one entry.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1003)> Property src() As String 'BSTR
    <System.Runtime.InteropServices.DispId(1007)> Property LowSrc() As String 'BSTR
    <System.Runtime.InteropServices.DispId(1008)> Property Title() As String 'BSTR
    <System.Runtime.InteropServices.DispId(1009)> Property Start() As String 'BSTR
    <System.Runtime.InteropServices.DispId(-2147412996)> ReadOnly Property readyState() As String 'BSTR
    <System.Runtime.InteropServices.DispId(1010)> ReadOnly Property IsComplete() As Boolean 'Boolean
    <System.Runtime.InteropServices.DispId(1011)> Property LongDesc() As Object 'variant
    <System.Runtime.InteropServices.DispId(-2147418039)> Property align() As String 'BSTR
    ''' <summary>
    ''' The handler slots onload, onerror and OnAbort are Object, so whatever is assigned to them is
    ''' passed through as a variant.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(-2147412080)> Property onload() As Object 'VARIANT
    <System.Runtime.InteropServices.DispId(-2147412083)> Property onerror() As Object 'VARIANT
    <System.Runtime.InteropServices.DispId(-2147412084)> Property OnAbort() As Object 'VARIANT
    <System.Runtime.InteropServices.DispId(-2147418112)> Property name() As String 'BSTR
    ''' <summary>
    ''' ImageSnapHandler reads width and height once per image as its resize cap, and it assigns
    ''' Single values to them, which Visual Basic converts to whole numbers.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(-2147418107)> Property width() As Integer 'long
    <System.Runtime.InteropServices.DispId(-2147418106)> Property height() As Integer 'long
    <System.Runtime.InteropServices.DispId(1013)> Property Dynsrc() As String 'BSTR
End Interface
End Namespace
