' Exposes a table cell's layout and spanning attributes as editable properties that read and write
' the underlying HTML element. Each getter returns the raw attribute and swallows any failure.
' Each setter wraps its change in an editor undo unit, so one property edit becomes one undo step.
' An empty value removes the attribute rather than writing an empty one.
Namespace Solbevex
Friend Class HTML_TD
    Inherits HTML_BaseElement

#Region " Properties "

    <System.ComponentModel.Category("Layout")>
    <System.ComponentModel.TypeConverter(GetType(AlignConverters.AlignValuesConverter))>
    Public Property Align As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("ALIGN")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            ' The end of the undo unit sits in Finally, so the unit is closed even when removing
            ' or setting the attribute throws. Because the begin call is inside the Try, a failing
            ' begin still reaches the end call.
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                ' For a String, comparing with Nothing is also true for an empty string. Clearing
                ' the field therefore removes ALIGN instead of writing an empty ALIGN attribute.
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("ALIGN", 0)
                Else
                    Call m_HTMLElement.SetAttribute("ALIGN", value)
                End If
            Finally
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The color text is passed through unchanged with no format check, so whatever is entered
    ''' becomes the attribute value.
    ''' </summary>
    <System.ComponentModel.Category("Layout")>
    Public Property bgColor As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("BGCOLOR")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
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
    ''' Follows the same read, undo-wrap and remove-on-empty pattern as Align, for the vertical
    ''' alignment attribute.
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

    ''' <summary>
    ''' Width is kept as text, so forms such as 120 or 50% are stored exactly as entered.
    ''' </summary>
    <System.ComponentModel.Category("Layout")>
    Public Property Width As String
        Get
            Try
                Return m_HTMLElement.GetAttribute("width")
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As String)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("width", 0)
                Else
                    Call m_HTMLElement.SetAttribute("width", value)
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
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    <System.ComponentModel.Description("Specifies the number of rows a cell should span")>
    <System.ComponentModel.Category("General")>
    Public Property RowSpan As Integer
        Get
            ' CInt throws on non-numeric text such as "two", and the Catch then returns Nothing,
            ' which for an Integer is 0. An unreadable span therefore reads as 0, not 1.
            Try
                Return CInt(m_HTMLElement.GetAttribute("ROWSPAN"))
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As Integer)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                ' For an Integer, Nothing is 0, so setting RowSpan to 0 removes ROWSPAN. Any other
                ' number, such as 3, is written as the text "3".
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("ROWSPAN", 0)
                Else
                    Call m_HTMLElement.SetAttribute("ROWSPAN", CStr(value))
                End If
            Finally
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes COLSPAN with the same rules as RowSpan: unparsable text reads as 0, and a
    ''' value of 0 removes the attribute.
    ''' </summary>
    <System.ComponentModel.Description("Specifies the number of columns a cell should span")>
    <System.ComponentModel.Category("General")>
    Public Property ColSpan As Integer
        Get
            Try
                Return CInt(m_HTMLElement.GetAttribute("COLSPAN"))
            Catch
                Return Nothing
            End Try
        End Get
        Set(value As Integer)
            Try
                m_HTMLElement.Document.ExecCommand("ms-beginUndoUnit", False, Nothing)
                If value = Nothing Then
                    Call m_HTMLElement.DomElement.removeAttribute("COLSPAN", 0)
                Else
                    Call m_HTMLElement.SetAttribute("COLSPAN", CStr(value))
                End If
            Finally
                m_HTMLElement.Document.ExecCommand("ms-endUndoUnit", False, Nothing)
            End Try
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Only forwards to the base constructor; m_HTMLElement is not assigned here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
End Namespace
