Namespace Solbevex
''' <summary>
''' Wraps a style object through late binding. Every member is resolved at run time, and access
''' fails until HTMLStyle is assigned.
''' </summary>
Friend Class HTML_BaseStyle
    ''' <summary>
    ''' Typed as Object so that member access such as cssText compiles only through late binding,
    ''' and it is Protected so derived classes share the same style object that HTMLStyle exposes.
    ''' </summary>
    Protected m_HTMLStyle As Object
    Public Sub New()
        m_HTMLStyle = Nothing
    End Sub
    ''' <summary>
    ''' The setter stores any reference without checks, so whether the object really has the members
    ''' used below only shows when one of them is read or written.
    ''' </summary>
    Public Property HTMLStyle() As Object
        Get
            Return m_HTMLStyle
        End Get
        Set(ByVal value As Object)
            m_HTMLStyle = value
        End Set
    End Property

    Public Property CSSText() As String
        Get
            ' These accessors have no Try/Catch, so a Nothing style object or an unsupported
            ' member raises to the caller.
            Return CStr(m_HTMLStyle.cssText)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.cssText = value
        End Set
    End Property
    Public Property background() As String
        Get
            ' CStr turns the late-bound result into a string, and a Nothing result stays Nothing.
            Return CStr(m_HTMLStyle.background)
        End Get
        Set(ByVal value As String)
            ' On a CSS style object, background is a shorthand, so writing it can reset the
            ' longhand values such as backgroundColor.
            m_HTMLStyle.background = value
        End Set
    End Property
    Public Property backgroundAttachment() As String
        Get
            Return CStr(m_HTMLStyle.backgroundAttachment)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.backgroundAttachment = value
        End Set
    End Property
    Public Property backgroundColor() As String
        Get
            Return CStr(m_HTMLStyle.backgroundColor)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.backgroundColor = value
        End Set
    End Property
    Public Property backgroundImage() As String
        Get
            Return CStr(m_HTMLStyle.backgroundImage)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.backgroundImage = value
        End Set
    End Property
    Public Property backgroundPosition() As String
        Get
            Return CStr(m_HTMLStyle.backgroundPosition)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.backgroundPosition = value
        End Set
    End Property
    ''' <summary>
    ''' The member name is bound only at run time, so a misspelling here still compiles and fails
    ''' when used.
    ''' </summary>
    Public Property backgroundRepeat() As String
        Get
            Return CStr(m_HTMLStyle.backgroundRepeat)
        End Get
        Set(ByVal value As String)
            m_HTMLStyle.backgroundRepeat = value
        End Set
    End Property
End Class
End Namespace
