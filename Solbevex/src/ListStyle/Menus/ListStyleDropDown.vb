' Shows a drop-down with a grid of list-style icons, three per row, holding either numbering
' styles or bullets depending on the kind passed in. The icons sit on an inner ToolStrip that is
' hosted as the drop-down's only item. A click stores the clicked icon's tooltip text in
' _selectedTooltip, raises the drop-down's own ItemClicked and then closes it. The tooltip text is
' the only record of which icon was picked.
Imports System.ComponentModel

Namespace ListStyle.Menus
	<DesignTimeVisible(False)>
	Friend Class ListStyleDropDown
		Inherits ToolStripDropDown

		Private WithEvents _ToolStrip As ToolStrip
		''' <summary>
		''' Holds the tooltip text of the last clicked icon; Nothing until the first click.
		''' </summary>
		Friend _selectedTooltip As String

		Public Sub New(style As ListStyles.ListStyleKind)
			MyBase.New()
			Me.BackColor = SystemColors.Control
			' With the table layout and three columns set below, the six numbering icons fill two
			' rows and the three bullet icons fill one.
			Me._ToolStrip = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden, .BackColor = SystemColors.Control, .ShowItemToolTips = True, .LayoutStyle = ToolStripLayoutStyle.Table, .ImageScalingSize = New Size(26, 26), .Margin = New Padding(8, 3, 8, 3), .Padding = New Padding(0)}
			DirectCast(Me._ToolStrip.LayoutSettings, System.Windows.Forms.TableLayoutSettings).ColumnCount = 3
			' Any kind other than ListDropDown gets the bullet icons.
			If style = ListStyles.ListStyleKind.ListDropDown Then
				Me._ToolStrip.Items.Add(My.Resources.Resources.lower_alpha).ToolTipText = StringResources.StringLookup.GetString(6846)
				Me._ToolStrip.Items.Add(My.Resources.Resources.lower_roman).ToolTipText = StringResources.StringLookup.GetString(6872)
				Me._ToolStrip.Items.Add(My.Resources.Resources.lower_greek).ToolTipText = StringResources.StringLookup.GetString(6898)
				Me._ToolStrip.Items.Add(My.Resources.Resources.upper_alpha).ToolTipText = StringResources.StringLookup.GetString(6924)
				Me._ToolStrip.Items.Add(My.Resources.Resources.upper_roman).ToolTipText = StringResources.StringLookup.GetString(6950)
				Me._ToolStrip.Items.Add(My.Resources.Resources.numbered).ToolTipText = StringResources.StringLookup.GetString(6976)
			Else
				Me._ToolStrip.Items.Add(My.Resources.Resources.BulletRound).ToolTipText = StringResources.StringLookup.GetString(658)
				Me._ToolStrip.Items.Add(My.Resources.Resources.BulletHollow).ToolTipText = StringResources.StringLookup.GetString(6996)
				Me._ToolStrip.Items.Add(My.Resources.Resources.Bullet).ToolTipText = StringResources.StringLookup.GetString(7026)
			End If
			Me.Items.Add(New ToolStripControlHost(Me._ToolStrip))
		End Sub

		Private Sub _ToolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles _ToolStrip.ItemClicked
			' Any exception from reading the tooltip or from ItemClicked handlers is swallowed, so
			' the drop-down still closes.
			Try
				Me._selectedTooltip = e.ClickedItem.ToolTipText
				' Passes the inner strip's click on as this drop-down's ItemClicked; ClickedItem
				' belongs to the inner strip, not to Me.Items.
				OnItemClicked(e)
			Catch
			End Try
			Me.Close()
		End Sub

		Private Sub ListStyleDropDown_Opened(sender As Object, e As EventArgs) Handles Me.Opened
			' Gives the inner strip focus when the drop-down opens, so it receives keyboard input.
			Me._ToolStrip.Focus()
		End Sub

	End Class

End Namespace
