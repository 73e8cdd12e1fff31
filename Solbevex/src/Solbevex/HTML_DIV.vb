' Extends the base element wrapper with the align attribute of a div, editable in a property grid
' with choices from AlignValuesConverter.
Imports Solbevex

Namespace Solbevex
Friend Class HTML_DIV
    Inherits HTML_BaseElement

    <ComponentModel.TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    <System.ComponentModel.Category("Layout"), ComponentModel.Description("Specifies the alignment of the content inside a <div> element")>
    Public Property Align() As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("align")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
            ' Nothing and the empty string both compare equal here, so picking the blank drop-down
            ' entry removes the attribute instead of writing an empty align value.
            If value = Nothing Then
                m_HTMLElement.DomElement.removeAttribute("align", 0)
            Else
                m_HTMLElement.SetAttribute("align", value)
            End If
            m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
        End Set
    End Property
End Class
End Namespace
