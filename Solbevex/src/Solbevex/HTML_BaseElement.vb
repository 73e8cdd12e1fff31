' Wraps a hosted HtmlElement so its common attributes can be viewed and edited in a property grid,
' and converts URLs to and from a form relative to BaseURL. Subclasses add tag-specific properties
' over the shared m_HTMLElement, which must be assigned through HTMLElement before any setter
' runs. Setters wrap each change in one undo step, and attribute getters return Nothing on
' failure. Both URL methods return their input unchanged when BaseURL is missing or unusable.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Security

Namespace Solbevex
''' <summary>
''' Callers need unmanaged-code permission because of the link demand, and HTMLTagName is the
''' property the grid selects first.
''' </summary>
<SecurityCritical()>
<SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
<DefaultProperty("HTMLTagName")>
Friend Class HTML_BaseElement
    ''' <summary>
    ''' Subclasses read and write attributes on this element directly.
    ''' </summary>
    Protected m_HTMLElement As HtmlElement


    Friend Function ResolveUrl(line As String) As String
        If Me.BaseURL Is Nothing Then
            'no reference to reduce relative mode to. Stop here otherwise!
            Return line
        End If


        'first up we need to see if it's absolute (in which case the result is just that, in 
        'its simplest form possible!
        Dim URIbase As Uri
        Try
            If Me.BaseURL.Contains("\") Then
                URIbase = New Uri(Me.BaseURL.Replace("\"c, "/"c))
            Else
                URIbase = New Uri(Me.BaseURL)
            End If
        Catch
            ' A base that cannot be parsed is treated like a missing one.
            Return line
        End Try


        ' The Uri below resolves "../" steps against the base itself.
        Dim newString As String = line
        Dim uriOther As New Uri(newString, UriKind.RelativeOrAbsolute)

        If Not uriOther.IsAbsoluteUri Then
            Return New Uri(URIbase, uriOther).ToString
        End If

        Return uriOther.ToString
    End Function

    ''' <summary>
    ''' Shortens an absolute URL under BaseURL to a relative one, while URLs outside the base and
    ''' any parse failure come back unchanged. Both sides are unescaped and lowercased first, so the
    ''' result is lowercase.
    ''' </summary>
    Friend Function MakeRelativeUrl(line As String) As String


        'has the base URL been set yet?

        If Me.BaseURL Is Nothing OrElse Me.BaseURL = Nothing Then

            'no reference to reduce relative mode to. Stop here otherwise!
            Return line
        End If
        'pabs = path to reduce Abs mode to a relative one

        Try
            Dim pBase As New Uri(System.Uri.UnescapeDataString(Me.BaseURL).Replace("\"c, "/"c).ToLower)

            Dim pAbs As New Uri(System.Uri.UnescapeDataString(line).ToLower, UriKind.RelativeOrAbsolute)
            If pBase.IsBaseOf(pAbs) Then

                ' Without a trailing slash on the base, the result gets a leading slash. For file
                ' bases the slash is appended first so paths are taken relative to the base folder
                ' itself: base c:\site and c:/site/a.html give /a.html.
                If Not Me.BaseURL.Replace("\"c, "/"c).EndsWith("/") Then
                    If pBase.Scheme = "file" Then

                        Return "/" & New Uri(pBase.AbsoluteUri & "/").MakeRelativeUri(pAbs).ToString

                    End If

                    Return "/" & pBase.MakeRelativeUri(pAbs).OriginalString
                End If
                ' With a trailing slash the base already names a folder, and the relative path is
                ' returned as is.
                Return pBase.MakeRelativeUri(pAbs).OriginalString
            End If
            Return line
        Catch
            Return line
        End Try


    End Function

    <System.ComponentModel.Browsable(False)>
    Public Property BaseURLDefinedWithNoTrailingSlash As Boolean

    ''' <summary>
    ''' Must be set before any attribute setter is used, since the setters call into the element
    ''' without a guard.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property HTMLElement() As HtmlElement
        Get
            Return m_HTMLElement
        End Get
        Set(ByVal value As HtmlElement)
            m_HTMLElement = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; when it is Nothing, URL conversion returns its input unchanged.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property BaseURL() As String

    <System.ComponentModel.Category("CSS"),
    System.ComponentModel.Description("CSS style rules list for the element")>
    Public Property Style() As String
        Get
            Try
                Return m_HTMLElement.Style
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            ' The begin and end undo commands group the style change into a single undo step in
            ' the editing document.
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
            m_HTMLElement.Style = value
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
        End Set
    End Property

    <System.ComponentModel.Category("CSS"),
    System.ComponentModel.Description("CSS Classname(s) for the element")>
    Public Property ClassName() As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("class")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
            m_HTMLElement.SetAttribute("class", value)
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
        End Set
    End Property

    <System.ComponentModel.Category("General"),
    System.ComponentModel.Description("ID attribute of the element")>
    Public Property ID() As String
        Get
            Try
                Return m_HTMLElement.Id
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
            ' An empty string also equals Nothing in Visual Basic, so clearing the ID removes the
            ' attribute instead of leaving an empty one.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("id", 0)
            Else
                m_HTMLElement.SetAttribute("id", value)
            End If
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
        End Set
    End Property

    <System.ComponentModel.Category("General"),
    System.ComponentModel.Description("Title (tooltip) attribute of the element")>
    Public Property Title() As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("title")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("title", 0)
            Else
                m_HTMLElement.SetAttribute("title", value)
            End If
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
        End Set
    End Property

    <System.ComponentModel.Category("General"),
    System.ComponentModel.Description("READ ONLY: HTML tag name of the element")>
    Public ReadOnly Property HTMLTagName() As String
        Get
            Try
                Return m_HTMLElement.TagName
            Catch
                Return Nothing
            End Try
        End Get
    End Property

End Class
End Namespace
