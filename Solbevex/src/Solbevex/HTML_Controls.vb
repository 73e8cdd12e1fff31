' Wraps page elements being edited (an image, a paragraph and a table) so that a property grid can
' show and change their HTML attributes. The grid groups the properties by their Category
' attributes, and each Align offers its values through AlignValuesConverter. Every getter reads
' the attribute from m_HTMLElement, which comes from HTML_BaseElement, and returns Nothing if the
' read throws. Every setter first opens an undo unit on the element's document, then writes or
' removes the attribute, then closes the unit. A cleared value removes the attribute instead of
' storing an empty one.
Imports System.ComponentModel
Imports System.Security.Permissions

Namespace Solbevex
''' <summary>
''' The LinkDemand applies to HTML_Img only, so code that binds to this class must hold
''' unmanaged-code permission; HTML_P and HTML_TABLE carry no such demand.
''' </summary>
<SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
Class HTML_Img
    Inherits HTML_BaseElement

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' SRC is shown relative to BaseURL when one is set and is stored in resolved form, so editing
    ''' the displayed text round-trips through MakeRelativeUrl and ResolveUrl.
    ''' </summary>
    <Category("General")>
    Public Property [SRC] As String
        Get
            Try
                ' With no BaseURL there is nothing to make the value relative to, so the raw
                ' attribute text is returned unchanged.
                If Not BaseURL Is Nothing Then
                    Return MakeRelativeUrl(m_HTMLElement.GetAttribute("src"))
                Else
                    Return m_HTMLElement.GetAttribute("src")
                End If
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            ' The begin and end undo commands bracket the write, so the attribute change is
            ' grouped into one named undo step on the document.
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' Unlike the other setters, an empty SRC is not removed; it is passed to ResolveUrl or
            ' written as it is.
            If Not BaseURL Is Nothing Then
                m_HTMLElement.SetAttribute("src", ResolveUrl(value))
            Else
                m_HTMLElement.SetAttribute("src", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    <TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    Public Property Align As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("align")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' In Visual Basic, comparing a String to Nothing is the same as comparing it to "", so
            ' both null and empty input remove the attribute. The "" checks in the other setters
            ' behave the same way.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("align", 0)

            Else
                m_HTMLElement.SetAttribute("align", value)
            End If
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    ''' <summary>
    ''' Alt follows the common pattern: the text is read as it is, and clearing it removes the
    ''' attribute rather than leaving alt="" in the markup.
    ''' </summary>
    <Category("General")>
    Public Property Alt As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("alt")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("alt", False)
            Else
                m_HTMLElement.SetAttribute("alt", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    Public Property Width As String
        Get
            Try
                ' The hasAttribute check makes an image with no explicit width report Nothing,
                ' which the grid shows as blank, instead of whatever GetAttribute would return for
                ' the element.
                If m_HTMLElement.DomElement.hasAttribute("width") Then
                    Return m_HTMLElement.GetAttribute("width")
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' Clearing Width also removes height, so the image falls back to its natural size
            ' rather than being stretched along one axis. For example, clearing width on an image
            ' with width=200 and height=100 leaves neither attribute.
            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("width", False)
                m_HTMLElement.DomElement.removeAttribute("height", False)
            Else
                m_HTMLElement.SetAttribute("width", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    Public Property Height As String
        Get
            Try
                ' This mirrors Width: an image without a height attribute reports Nothing.
                If m_HTMLElement.DomElement.hasAttribute("height") Then
                    Return m_HTMLElement.GetAttribute("height")
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' Clearing Height also drops width, for the same reason as the Width setter: both
            ' dimensions are removed together.
            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("width", False)
                m_HTMLElement.DomElement.removeAttribute("height", False)
            Else
                m_HTMLElement.SetAttribute("height", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    ''' <summary>
    ''' Border on an image is a plain pass-through. An empty value removes the attribute, and any
    ''' other text is stored without checking.
    ''' </summary>
    <Category("Layout")>
    Public Property Border As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("border")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("border", False)
            Else
                m_HTMLElement.SetAttribute("border", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

End Class

''' <summary>
''' HTML_P exposes only the paragraph's align attribute, with the same read, undo and
''' remove-on-empty behaviour as the image's Align.
''' </summary>
Class HTML_P
    Inherits HTML_BaseElement

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Align values are offered through AlignValuesConverter, as for the image and the table.
    ''' </summary>
    <Category("Layout")>
    <Description("Specifies the alignment of the text within a paragraph")>
    <TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    Public Property Align As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("align")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' An empty or null alignment removes the attribute, so the paragraph reverts to the
            ' default text alignment.
            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("align", False)
            Else
                m_HTMLElement.SetAttribute("align", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

End Class

''' <summary>
''' HTML_TABLE exposes table-level attributes. Each one is read and written as a string and stored
''' without validation, so values such as "100%" or "5" reach the markup exactly as typed.
''' </summary>
Class HTML_TABLE
    Inherits HTML_BaseElement

    Public Sub New()
        MyBase.New()
    End Sub

    <Category("Layout")>
    <TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    Public Property Align As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("align")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("align", False)
            Else
                m_HTMLElement.SetAttribute("align", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    ''' <summary>
    ''' bgcolor is stored as entered, for example a colour name or a hex string; clearing it removes
    ''' the attribute.
    ''' </summary>
    <Category("Layout")>
    Public Property bgColor As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("bgcolor")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")
            If value = "" Then
                m_HTMLElement.DomElement.removeAttribute("bgcolor", False)
            Else
                m_HTMLElement.SetAttribute("bgcolor", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    Public Property Border As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("border")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)

            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")
            ' A null or empty border removes the attribute; any other text, such as "0", is
            ' written as it is.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("border", 0)
            Else
                m_HTMLElement.SetAttribute("border", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set

    End Property

    <Category("Layout")>
    Public Property CellPadding As String
        Get
            Try
                ' The attribute names cellPadding and cellSpacing are passed to GetAttribute and
                ' SetAttribute in mixed case, and the removeAttribute calls use the same names.
                Return m_HTMLElement.GetAttribute("cellPadding")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' A null or empty padding removes the attribute, as in the other table setters.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("cellPadding", 0)
            Else
                m_HTMLElement.SetAttribute("cellPadding", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    Public Property CellSpacing As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("cellSpacing")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")
            ' The same rule applies to spacing: clearing it removes cellSpacing from the table.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("cellSpacing", 0)
            Else
                m_HTMLElement.SetAttribute("cellSpacing", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property

    <Category("Layout")>
    Public Property Width As String
        Get
            ' Unlike the image's Width, this getter does not check hasAttribute first, so an
            ' absent width is reported as whatever GetAttribute returns.
            Try
                Return m_HTMLElement.GetAttribute("width")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "Set Property")

            ' Clearing the table width removes only width. The table has no Height property here,
            ' so nothing else is removed with it.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("width", 0)
            Else
                m_HTMLElement.SetAttribute("width", value)
            End If

            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "Set Property")
        End Set
    End Property


End Class


End Namespace
