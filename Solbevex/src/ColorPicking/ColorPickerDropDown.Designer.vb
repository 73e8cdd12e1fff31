Namespace ColorPicking

    Partial Class ColorPickerDropDown
        Inherits ToolStripDropDown

        Friend ColorPicker As ColorPalette.PaletteControl
        Friend ConfirmItem As ToolStripItem

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            On Error Resume Next

            RemoveHandler ConfirmItem.Click, AddressOf ConfirmItem_Click

            If ColorPicker IsNot Nothing Then
                ColorPicker.Dispose()
                ColorPicker = Nothing
            End If
            If ConfirmItem IsNot Nothing Then
                ConfirmItem.Dispose()
                ConfirmItem = Nothing
            End If

            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
