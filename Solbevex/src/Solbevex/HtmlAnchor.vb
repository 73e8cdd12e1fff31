' Exposes a hyperlink element's href and target attributes as properties for a property grid. Each
' setter wraps its change in ms-beginUndoUnit and ms-endUndoUnit commands, so the editor treats
' the change as one undoable step. Each getter returns Nothing if reading the attribute throws.
Imports System.ComponentModel

Namespace Solbevex
Class HtmlAnchor
    Inherits HTML_BaseElement
    <Description("href (destination URL) of the hyperlink element")> <Category("General")>
    Public Property href As String
        Get
            Try
                Return Me.m_HTMLElement.GetAttribute("href")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Me.m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "href")
            Me.m_HTMLElement.SetAttribute("href", value)
            Me.m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "href")
        End Set
    End Property
    <Description("target of the hyperlink element")> <Category("General")> <System.ComponentModel.TypeConverter(GetType(TargetConverters.TargetValuesConverter))>
    Public Property target As String
        Get
            Try
                Return Me.m_HTMLElement.GetAttribute("target")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Me.m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, "target")
            ' In VB an empty string equals Nothing in this test, so clearing the target removes
            ' the attribute instead of leaving target="".
            If value = Nothing Then
                Call Me.m_HTMLElement.DomElement.removeAttribute("target", 0)
            Else
                Me.m_HTMLElement.SetAttribute("target", value)

            End If
            Me.m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, "target")
        End Set
    End Property

End Class
End Namespace
