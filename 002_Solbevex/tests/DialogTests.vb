Imports Solbevex

' The dialogs as the control and the example program use them.
Public Class DialogTests

    <Fact>
    Public Sub TablePropertiesBuildsANewTableFromItsFields()
        Using dialog As New frmTableProperties("")
            dialog.Show()
            dialog.nupTableRows.Value = 2
            dialog.nupTableCols.Value = 3
            dialog.txtTableBorderWidth.Text = "1"
            dialog.txtTableWidth.Text = "50"
            dialog.cboTableWidthUnits.Text = "%"
            dialog.cmdOK.PerformClick()
            Assert.False(dialog.UserCancelled)
            Assert.Equal("<TABLE width=50% border=1><TR><TD></TD><TD></TD><TD></TD></TR><TR><TD></TD><TD></TD><TD></TD></TR></TABLE>", dialog.TableHTML)
        End Using
    End Sub

End Class
