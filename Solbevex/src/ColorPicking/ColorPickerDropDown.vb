' Builds a drop-down that hosts a palette control above one clickable item, and clicking that item
' opens the palette's colour dialog. The item's visibility is kept in a flag that is applied each
' time the drop-down starts opening, and the palette takes focus once the drop-down has opened.
Namespace ColorPicking

    <System.ComponentModel.DesignTimeVisible(False)> _
    Friend Class ColorPickerDropDown

        ''' <summary>
        ''' Read only in OnOpening, so a change made while the drop-down is open shows at the next
        ''' opening.
        ''' </summary>
        Private m_ConfirmItemVisible As Boolean

        Friend Function IsConfirmItemVisible() As Boolean
            Return m_ConfirmItemVisible
        End Function

        Friend Sub SetConfirmItemVisible(ByVal value As Boolean)
            m_ConfirmItemVisible = value
        End Sub

        Friend Sub New()
            MyBase.New()

            ColorPicker = New ColorPalette.PaletteControl

            ' Adiciona este controle a barra de ferramentas e configura.
            Dim host As New ToolStripControlHost(ColorPicker)
            ' Added before the confirm item, so the palette sits above it.
            Items.Add(host)

            With Items
                ConfirmItem = .Add("clear")
                ConfirmItem.Margin = New Padding(ColorPicker.CellSpacing)
                ConfirmItem.ToolTipText = ""
                AddHandler ConfirmItem.Click, AddressOf ConfirmItem_Click
            End With

            SetConfirmItemVisible(True)
        End Sub

        Private Sub ConfirmItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ColorPicker.ShowColorDialog()
        End Sub

        Friend Function GetColorPicker() As ColorPalette.PaletteControl
            Return ColorPicker
        End Function

#Region " Metodos Sobrescritos "

        Protected Overrides Sub OnOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            MyBase.OnOpening(e)
            ConfirmItem.Visible = IsConfirmItemVisible()
        End Sub

        Protected Overrides Sub OnOpened(ByVal e As System.EventArgs)
            MyBase.OnOpened(e)
            ' Focus is given after opening because a control that is not yet shown cannot take
            ' focus.
            Me.ColorPicker.Focus()
        End Sub

#End Region

    End Class

End Namespace
