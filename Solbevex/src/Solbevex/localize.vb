' Rewrites control captions, and for tool strip items also tooltips, from a localization XML file.
' Each ApplyLanguage overload loads the file, picks the interfaceID elements under the
' localizenbit root that belong to its target, and hands each child element's attributes to a
' SetPropertiesOnChildControl overload that finds the target by Name. Missing files and XML or
' lookup failures raise ConfigurationError instead of throwing.
Imports System.Xml
Namespace Solbevex
Class localize

    Event ConfigurationError(ByVal ErrSource As String, ByVal ErrDesc As String)

    Public Sub ApplyLanguage(ByVal LangPath As String, ByVal _Control As Form)
        If Not System.IO.File.Exists(LangPath) Then
            RaiseEvent ConfigurationError("localization", "Language file does not exist or is not accessible")
            Return
        End If
        Dim xLang As XmlDocument
        xLang = New XmlDocument
        ' With no resolver, loading does not fetch external DTDs or entities that the language
        ' file references.
        xLang.XmlResolver = Nothing
        Try
            xLang.Load(LangPath)
        Catch ex As Exception
            RaiseEvent ConfigurationError("localization", "Language file XML Error: " & ex.Message)
            Return
        End Try

        Try
            ' Walk through the menu items to fix the languages
            Dim xNodes As XmlNodeList
            ' The XPath is absolute, so a document whose root is not localizenbit yields an empty
            ' list and nothing changes, with no error raised.
            xNodes = xLang.DocumentElement.SelectNodes("/localizenbit/interfaceID")
            Dim sChildControlName As String = ""
            Dim sChildControlText As String = ""
            Dim sChildControlTooltip As String = ""
            For Each _node As XmlNode In xNodes
                If _node.Attributes.GetNamedItem("name").Value = _Control.Name Then
                    For Each _childnode As XmlNode In _node.ChildNodes
                        ' A child without name or text, or a comment node, which has no
                        ' attributes, makes this throw. The Catch then raises ConfigurationError
                        ' and skips the remaining entries, keeping the ones already applied.
                        sChildControlName = _childnode.Attributes.GetNamedItem("name").Value
                        sChildControlText = _childnode.Attributes.GetNamedItem("text").Value
                        SetPropertiesOnChildControl(_Control, sChildControlName, sChildControlText, sChildControlTooltip)
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent ConfigurationError("localization", "Language file XML Error: " & ex.Message)
        End Try
    End Sub

    Public Sub ApplyLanguage(ByVal LangPath As String, ByVal _Control As HTMLEditControl)
        ' Unlike the Form overload, a Nothing path returns silently instead of raising
        ' ConfigurationError.
        If LangPath Is Nothing Then Return
        If Not System.IO.File.Exists(LangPath) Then
            RaiseEvent ConfigurationError("localization", "Language file does not exist or is not accessible")
            Return
        End If
        Dim xLang As XmlDocument
        xLang = New XmlDocument
        xLang.XmlResolver = Nothing
        Try
            xLang.Load(LangPath)
        Catch ex As Exception
            RaiseEvent ConfigurationError("localization", "Language file XML Error: " & ex.Message)
            Return
        End Try

        Try
            ' Walk through the menu items to fix the languages
            Dim xNodes As XmlNodeList
            xNodes = xLang.DocumentElement.SelectNodes("/localizenbit/interfaceID")
            Dim sChildControlName As String = ""
            Dim sChildControlText As String = ""
            Dim sChildControlTooltip As String = ""
            For Each _node As XmlNode In xNodes
                ' Here the section is fixed to the interfaceID named main, in any letter case, and
                ' its entries target ToolStrip1 rather than the passed control.
                If _node.Attributes.GetNamedItem("name").Value.ToLower = "main" Then
                    For Each _childnode As XmlNode In _node.ChildNodes
                        sChildControlName = _childnode.Attributes.GetNamedItem("name").Value
                        sChildControlText = _childnode.Attributes.GetNamedItem("text").Value
                        ' The tooltip attribute is required here too; without it .Value throws and
                        ' the remaining entries are skipped.
                        sChildControlTooltip = _childnode.Attributes.GetNamedItem("tooltip").Value
                        SetPropertiesOnChildControl(_Control.ToolStrip1, sChildControlName, sChildControlText, sChildControlTooltip)
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent ConfigurationError("localization", "Language file XML Error: " & ex.Message)
        End Try
    End Sub

    Private Sub SetPropertiesOnChildControl(ByVal _Control As ToolStrip, _
                        ByVal pChildControlName As String, _
                        ByVal pChildControlText As String, ByVal pChildControlTooltip As String)

        Dim _ChildControl As Object
        ' Only the first item with the given Name is updated. Only the strip's top-level Items are
        ' searched, not drop-down sub-items.
        For Each _ChildControl In _Control.Items
            If _ChildControl.Name = pChildControlName Then
                _ChildControl.Text = pChildControlText
                _ChildControl.ToolTipText = pChildControlTooltip
                Exit For
            End If
        Next
    End Sub

    Private Sub SetPropertiesOnChildControl(ByVal _Control As Control, _
                        ByVal pChildControlName As String, _
                        ByVal pChildControlText As String, ByVal pChildControlTooltip As String)

        Dim _ChildControl As Object
        ' A match ends the scan of this Controls collection. Subtrees of earlier siblings are
        ' searched, but not those of later siblings or of the matched control.
        For Each _ChildControl In _Control.Controls
            If _ChildControl.Name = pChildControlName Then
                _ChildControl.Text = pChildControlText
                Exit For
            End If
            ' ToolStrip items sit in Items, not Controls, so this recursion reaches only Control
            ' instances, and the tooltip is never applied here.
            If CType(_ChildControl, Control).HasChildren Then
                SetPropertiesOnChildControl(CType(_ChildControl, Control), pChildControlName, pChildControlText, pChildControlTooltip)
            End If
        Next
    End Sub


End Class
End Namespace
