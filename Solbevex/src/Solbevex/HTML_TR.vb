Namespace Solbevex
''' <summary>
''' Row counterpart of HTML_TD, without Width or the span properties. Every setter runs inside one
''' undo unit.
''' </summary>
Friend Class HTML_TR
    Inherits HTML_BaseElement

#Region " Properties "

    ''' <summary>
    ''' Category places the property under Layout in a property grid, and the TypeConverter lets the
    ''' grid offer values from AlignValuesConverter while the stored value stays the plain attribute
    ''' string.
    ''' </summary>
    <System.ComponentModel.Category("Layout")>
    <System.ComponentModel.TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    Public Property Align As String
        Get
            ' Read failures appear as an empty value in the grid rather than as an error.
            Try
                Return m_HTMLElement.GetAttribute("ALIGN")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            ' Finally ends the undo unit even when setting the attribute fails.
            Try
                ' Opening the undo unit before the change means one undo in the editor reverts the
                ' ALIGN edit as a single step.
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                ' Both Nothing and "" remove ALIGN, because "= Nothing" on a String matches
                ' either.
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("ALIGN", 0)
                Else
                    Call m_HTMLElement.SetAttribute("ALIGN", value)
                End If
            Finally
                ' The setter has no Catch, so an exception from SetAttribute or removeAttribute
                ' still reaches the caller after the unit is closed, unlike the getters, which
                ' return Nothing on failure.
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    <System.ComponentModel.Category("Layout")>
    Public Property bgColor As String
        Get
            Try
                ' BGCOLOR comes back as the raw attribute text, so whatever colour form the
                ' document holds reaches the grid unchanged.
                Return m_HTMLElement.GetAttribute("BGCOLOR")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                ' Clearing the colour in the grid removes BGCOLOR instead of leaving an empty
                ' attribute.
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("BGCOLOR", 0)
                Else
                    Call m_HTMLElement.SetAttribute("BGCOLOR", value)
                End If
            Finally
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' vAlign takes its offered values from VerticalAlignValuesConverter in AlignmentConverters, a
    ''' different converter class from the one Align uses.
    ''' </summary>
    <System.ComponentModel.Category("Layout")>
    <System.ComponentModel.TypeConverter(GetType(AlignmentConverters.VerticalAlignValuesConverter))>
    Public Property vAlign As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("VALIGN")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                ' As with ALIGN, both Nothing and an empty string remove VALIGN rather than
                ' writing it empty.
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("VALIGN", 0)
                Else
                    Call m_HTMLElement.SetAttribute("VALIGN", value)
                End If
            Finally
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    <System.ComponentModel.Category("Layout")>
    Public Property Height As String
        Get
            Try
                ' Height uses the lower-case name height, while the other properties use
                ' upper-case names; the value stays text, so forms such as 50% or 20 pass through
                ' unparsed.
                Return m_HTMLElement.GetAttribute("height")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("height", 0)
                Else
                    Call m_HTMLElement.SetAttribute("height", value)
                End If
            Finally
                ' Ending the unit in Finally pairs every begin with an end, so a failed write does
                ' not leave the document inside an open undo unit.
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Only the base constructor runs; m_HTMLElement, which every property reads, is not assigned
    ''' in this class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
End Namespace
