Imports System.Xml

Namespace ToolbarConfig

    ''' <summary>
    ''' Applies captions from a LANGUAGE/FORM XML file to a form, the HTML editor toolbar or a
    ''' context menu. Failures are reported through ErrorOccurred rather than thrown to the caller.
    ''' </summary>
    Friend Class MenuConfigLoader

        'EVENTS
        Public Delegate Sub ErrorHandler(ByVal ErrSource As String, ByVal ErrDesc As String)
        ''' <summary>
        ''' ErrSource is always "LoadLanguage". ErrDesc holds either the not-found text or the
        ''' exception message from loading or applying the file.
        ''' </summary>
        Public Event ErrorOccurred As ErrorHandler

        ''' <summary>
        ''' The FORM name is compared with pForm.Name exactly, so case matters here, unlike in the
        ''' other two methods. A Nothing path makes File.Exists return False, so it is reported as
        ''' not found.
        ''' </summary>
        Public Sub ApplyConfigToForm(ByVal pFilePathName As String, ByVal pForm As Form)
            'Loads all language / captions from the specified xml localisation file.
            'Checks for tags in the files that match the input form passed across.
            '   Xmlfiles must have a root of LANGUAGE.
            '   Xmlfile main tags must be FORM.

            Dim XmlLanguageDoc As XmlDocument
            Dim XmlLanguageChildNodes As XmlNodeList
            Dim XmlMainNode As XmlNode
            Dim XmlChildNode As XmlNode
            Dim ControlName As String
            Dim ControlTooltip As String
            Dim ControlText As String

            'Load the xml file
            If Not System.IO.File.Exists(pFilePathName) Then
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: Language file not found")
                Exit Sub
            End If

            XmlLanguageDoc = New XmlDocument()
            Try
                Call XmlLanguageDoc.Load(pFilePathName)
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
                Exit Sub
            End Try

            'Go through the xmlnodes - look for defined forms in the language file matching forms required
            Try
                ' This is an absolute XPath, so a root other than LANGUAGE yields no nodes and
                ' nothing is changed or reported.
                XmlLanguageChildNodes = XmlLanguageDoc.DocumentElement.SelectNodes("/LANGUAGE/FORM")

                ControlName = ""
                ControlText = ""
                ControlTooltip = ""

                For Each XmlMainNode In XmlLanguageChildNodes
                    ' A FORM without a name attribute throws here and stops the whole pass.
                    If XmlMainNode.Attributes.GetNamedItem("name").Value = pForm.Name Then

                        'Assign the values with each control caption.
                        For Each XmlChildNode In XmlMainNode.ChildNodes
                            ' Each child of FORM must be an element with name and caption
                            ' attributes. A comment node or a missing attribute throws, which ends
                            ' the pass with earlier captions already applied. Only Text is set
                            ' here; tooltips are not read.
                            ControlName = XmlChildNode.Attributes.GetNamedItem("name").Value
                            ControlText = XmlChildNode.Attributes.GetNamedItem("caption").Value

                            'Recurse in children of children
                            SetPropertiesOnChildControl(pForm, ControlName, ControlText, ControlTooltip)

                        Next XmlChildNode
                    End If
                Next
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
            End Try

        End Sub

        Public Sub ApplyConfigToEditor(ByVal pFilePathName As String, ByVal pControl As Solbevex.HTMLEditControl)
            'Loads all language / captions from the specified xml localisation file.
            'Checks for tags in the files that match the input form passed across.
            '   Xmlfiles must have a root of LANGUAGE.
            '   Xmlfile main tags must be FORM.

            Dim XmlLanguageDoc As XmlDocument
            Dim XmlLanguageChildNodes As XmlNodeList
            Dim XmlMainNode As XmlNode
            Dim XmlChildNode As XmlNode
            Dim ControlName As String
            Dim ControlTooltip As String
            Dim ControlText As String

            'Load the xml file
            If pFilePathName Is Nothing Then Exit Sub

            ' A Nothing path exits silently above, but a missing file is reported.
            If Not System.IO.File.Exists(pFilePathName) Then
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: Language file not found")
                Exit Sub
            End If

            XmlLanguageDoc = New XmlDocument()
            Try
                Call XmlLanguageDoc.Load(pFilePathName)
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
                Exit Sub
            End Try

            'Go through the xmlnodes - look for defined forms in the language file matching forms required
            Try
                XmlLanguageChildNodes = XmlLanguageDoc.DocumentElement.SelectNodes("/LANGUAGE/FORM")

                ControlName = ""
                ControlText = ""
                ControlTooltip = ""

                For Each XmlMainNode In XmlLanguageChildNodes
                    ' The FORM name is matched without regard to case. Every matching FORM is
                    ' applied in file order, so later entries overwrite earlier ones.
                    If XmlMainNode.Attributes.GetNamedItem("name").Value.ToLower = "htmleditcontrol" Then

                        'Assign the values with each control caption.
                        For Each XmlChildNode In XmlMainNode.ChildNodes
                            ControlName = XmlChildNode.Attributes.GetNamedItem("name").Value
                            ControlText = XmlChildNode.Attributes.GetNamedItem("caption").Value
                            ' Editor entries also need a tooltip attribute, which form and menu
                            ' entries do not.
                            ControlTooltip = XmlChildNode.Attributes.GetNamedItem("tooltip").Value

                            'Recurse in children of children
                            If Not ControlName.StartsWith("tsbShow") Then
                                ' Names other than the tsbShow… view markers are looked up among
                                ' ToolStrip1's items.
                                SetPropertiesOnChildControl(pControl.ToolStrip1, ControlName, ControlText, ControlTooltip)
                            Else
                                ' Any tsbShow… name other than tsbShowCode is taken as the
                                ' design-view entry. Both pairs are only stored here, not shown.
                                If ControlName = "tsbShowCode" Then
                                    'The show source code button is dynamic - put this into the class for reference
                                    pControl.SavedStartMarker = XmlChildNode.Attributes.GetNamedItem("tooltip").Value
                                    pControl.StartMarker = XmlChildNode.Attributes.GetNamedItem("caption").Value
                                Else
                                    pControl.SavedEndMarker = XmlChildNode.Attributes.GetNamedItem("tooltip").Value
                                    pControl.ShowDesignText = XmlChildNode.Attributes.GetNamedItem("caption").Value
                                End If
                            End If
                        Next XmlChildNode

                    End If
                Next
                'Update the live tooltip texts
                If pControl.InCodeView = True Then
                    ' The loop only stores the two text pairs, so this applies the pair for the
                    ' current view. If no FORM matched, the values the editor already held are
                    ' applied.
                    pControl.tsbShowCode.ToolTipText = pControl.SavedEndMarker
                    pControl.tsbShowCode.Text = pControl.ShowDesignText
                Else
                    pControl.tsbShowCode.ToolTipText = pControl.SavedStartMarker
                    pControl.tsbShowCode.Text = pControl.StartMarker
                End If
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' A ContextMenuStrip resolves to its own overload, which also searches nested drop-downs.
        ''' Menu tooltips are never set.
        ''' </summary>
        Public Sub ApplyConfigToContextMenu(ByVal pFilePathName As String, ByVal pControl As ContextMenuStrip)
            'Loads all language / captions from the specified xml localisation file.
            'Checks for tags in the files that match the input form passed across.
            '   Xmlfiles must have a root of LANGUAGE.
            '   Xmlfile main tags must be FORM.

            Dim XmlLanguageDoc As XmlDocument
            Dim XmlLanguageChildNodes As XmlNodeList
            Dim XmlMainNode As XmlNode
            Dim XmlChildNode As XmlNode
            Dim ControlName As String
            Dim ControlTooltip As String
            Dim ControlText As String

            'Load the xml file
            If pFilePathName Is Nothing Then Exit Sub

            If Not System.IO.File.Exists(pFilePathName) Then
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: Language file not found")
                Exit Sub
            End If

            XmlLanguageDoc = New XmlDocument()
            Try
                Call XmlLanguageDoc.Load(pFilePathName)
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
                Exit Sub
            End Try

            'Go through the xmlnodes - look for defined forms in the language file matching forms required
            Try
                XmlLanguageChildNodes = XmlLanguageDoc.DocumentElement.SelectNodes("/LANGUAGE/FORM")

                ControlName = ""
                ControlText = ""
                ControlTooltip = ""

                For Each XmlMainNode In XmlLanguageChildNodes
                    If XmlMainNode.Attributes.GetNamedItem("name").Value.ToLower = "contextmenustrip" Then

                        'Assign the values with each control caption.
                        For Each XmlChildNode In XmlMainNode.ChildNodes
                            ControlName = XmlChildNode.Attributes.GetNamedItem("name").Value
                            ControlText = XmlChildNode.Attributes.GetNamedItem("caption").Value

                            'Recurse in children of children
                            SetPropertiesOnChildControl(pControl, ControlName, ControlText, ControlTooltip)

                        Next XmlChildNode
                    End If
                Next
            Catch ex As Exception
                RaiseEvent ErrorOccurred("LoadLanguage", "Error: loading language file: " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Searches only the strip's direct items and sets Text and ToolTipText on the first item
        ''' whose Name matches.
        ''' </summary>
        Private Sub SetPropertiesOnChildControl(ByVal _Control As ToolStrip,
                                              ByVal pChildControlName As String,
                                              ByVal pChildControlText As String,
                                              ByVal pChildControlTooltip As String)

            'This finds the child control of the form with this name and assigns the values.
            For Each mChildControl In _Control.Items
                If mChildControl.Name = pChildControlName Then
                    mChildControl.Text = pChildControlText
                    mChildControl.ToolTipText = pChildControlTooltip
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' A match ends the scan of that level only. A match inside a submenu does not stop the
        ''' outer scan, so items with the same name in other branches are updated too.
        ''' </summary>
        Private Sub SetPropertiesOnChildControl(ByVal _Control As ContextMenuStrip,
                                              ByVal pChildControlName As String,
                                              ByVal pChildControlText As String,
                                              ByVal pChildControlTooltip As String)

            'This finds the child control of the form with this name and assigns the values.
            For Each mChildControl As ToolStripItem In _Control.Items
                If mChildControl.Name = pChildControlName Then
                    mChildControl.Text = pChildControlText
                    Exit For
                Else
                    If TypeOf mChildControl Is ToolStripMenuItem AndAlso CType(mChildControl, ToolStripMenuItem).HasDropDownItems Then
                        SetPropertiesOnChildControl(CType(mChildControl, ToolStripMenuItem), pChildControlName, pChildControlText, pChildControlTooltip)
                    End If
                End If
            Next
        End Sub

        Private Sub SetPropertiesOnChildControl(ByVal _Control As ToolStripMenuItem,
                                                ByVal pChildControlName As String,
                                                ByVal pChildControlText As String,
                                                ByVal pChildControlTooltip As String)

            'This finds the child control of the form with this name and assigns the values.
            For Each mChildControl In _Control.DropDownItems
                ' Separators and other non-menu items are skipped and never renamed.
                If TypeOf mChildControl Is ToolStripMenuItem Then
                    If mChildControl.Name = pChildControlName Then
                        mChildControl.Text = pChildControlText
                        Exit For
                    ElseIf mChildControl.HasDropDownItems Then
                        'look for menu children of this child control
                        SetPropertiesOnChildControl(mChildControl, pChildControlName, pChildControlText, pChildControlTooltip)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Searches nested containers depth-first, setting Text only. Exit For stops just the
        ''' current level, so a later sibling branch can still match.
        ''' </summary>
        Private Sub SetPropertiesOnChildControl(ByVal _Control As Control,
                                          ByVal pChildControlName As String,
                                          ByVal pChildControlText As String,
                                          ByVal pChildControlTooltip As String)

            'This finds the child control of the form with this name and assigns the values.
            For Each mChildControl In _Control.Controls
                If mChildControl.Name = pChildControlName Then
                    mChildControl.Text = pChildControlText
                    Exit For
                Else
                    If CType(mChildControl, Control).HasChildren Then
                        'look for children of this child control
                        SetPropertiesOnChildControl(CType(mChildControl, Control), pChildControlName, pChildControlText, pChildControlTooltip)
                    End If
                End If
            Next


        End Sub

    End Class

End Namespace
