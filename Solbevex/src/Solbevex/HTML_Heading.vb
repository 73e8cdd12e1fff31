' Adds an editable align attribute to the base element wrapper for heading elements, offering the
' horizontal alignment choices of AlignValuesConverter in a property grid.
Namespace Solbevex
Friend Class HTML_Heading
    Inherits HTML_BaseElement

    <ComponentModel.TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    <System.ComponentModel.Category("Layout"), ComponentModel.Description("Specifies the alignment of the content inside a heading element")>
    Public Property Align() As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("align")
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            ' The undo commands make the change undoable in one step, and a blank value removes
            ' the attribute rather than setting it empty.
            m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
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
