' Dialog that either builds HTML markup for a new table or writes edited attributes back onto an
' existing table element. A caller that edits a table sets TableObject before showing the form;
' the setter fills the fields from the element and locks the row and column counts. On OK, the
' presence of that element decides between UpdateExistingTable and NewTable, and only NewTable
' fills TableHTML. Cancel sets UserCancelled, and errors from loading the language file during
' construction are passed on through ConfigurationError.
Namespace Solbevex
Friend Class frmTableProperties

    Public Event ConfigurationError(ByVal ErrSource As String, ByVal ErrDesc As String)

    ''' <summary>
    ''' Only the Cancel button sets this, so closing the form any other way leaves UserCancelled
    ''' False.
    ''' </summary>
    Private m_Cancelled As Boolean = False

    ''' <summary>
    ''' Stays Nothing unless NewTable ran, so after editing an existing table TableHTML returns
    ''' Nothing.
    ''' </summary>
    Private m_Table As String = Nothing

    ''' <summary>
    ''' Late-bound element; when set, OK edits it in place instead of producing new markup.
    ''' </summary>
    Private m_TableObject As Object

    Public Sub New(ByVal LanguageFile As String)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If LanguageFile <> "" Then
            ' Localization is applied only for a non-empty path, and the lambda re-raises loader
            ' errors as this form's own event so the caller sees them.
            Dim loc As New ToolbarConfig.MenuConfigLoader()
            AddHandler loc.ErrorOccurred, Sub(errSource As String, errDesc As String) RaiseEvent ConfigurationError(errSource, errDesc)
            loc.ApplyConfigToForm(LanguageFile, Me)
            loc = Nothing
        End If

    End Sub

    Friend ReadOnly Property TableHTML() As String
        Get
            Return m_Table
        End Get
    End Property

    Friend ReadOnly Property UserCancelled() As Boolean
        Get
            Return m_Cancelled
        End Get
    End Property

    Friend Property TableObject() As Object
        Get
            Return m_TableObject
        End Get
        Set(ByVal Value As Object)

            m_TableObject = Value

            ' The value must not be Nothing. It is used late bound and needs getattribute,
            ' removeattribute, the attribute properties set below and style.cssText.
            txtTableID.Text = m_TableObject.getattribute("ID")
            txtTableWidth.Text = m_TableObject.getattribute("width")
            txtTableCellSpacing.Text = m_TableObject.getattribute("cellSpacing")
            txtTableCellPadding.Text = m_TableObject.getattribute("cellPadding")
            txtTableBorderWidth.Text = m_TableObject.getattribute("border")
            txtTableBorderColor.Text = m_TableObject.getattribute("bordercolor")
            ' Comparing a String to Nothing also matches the empty string, so a blank attribute
            ' leaves the Tag untouched. Here the Tag holds a Color, while the colour buttons store
            ' an Integer ARGB value, so code reading Tag must accept both.
            If txtTableBorderColor.Text <> Nothing Then
                cmdBorderColor.Tag = Color.FromName(txtTableBorderColor.Text)
            End If
            txtTableBackgroundColor.Text = m_TableObject.getattribute("bgcolor")
            If txtTableBackgroundColor.Text <> Nothing Then
                cmdBackColor.Tag = Color.FromName(txtTableBackgroundColor.Text)
            End If
            txtTableCSSRules.Text = m_TableObject.style.cssText

            ' Don't allow changing the number of rows or columns in an existing
            ' table.  It gets confusing and will complicate the editor on the
            ' returning end.  To change the number of rows or columns, delete
            ' the table and start over.
            nupTableCols.Enabled = False
            nupTableRows.Enabled = False

        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_Cancelled = True
        ' A dialog result rather than Close, so the caller can still read UserCancelled and
        ' TableHTML afterwards.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Create versus edit depends only on whether TableObject was assigned before the dialog
        ' was shown.
        If m_TableObject IsNot Nothing Then
            ' Update existing table
            UpdateExistingTable()
        Else
            ' Create new table
            NewTable()
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub NewTable()

        Dim i, j As Integer

        ' Field text goes into the markup unescaped; ID and style are quoted, the other values are
        ' not. Example: ID t1, width 50 with unit %, border 1, 2 rows and 1 column give <TABLE
        ' ID="t1" width=50% border=1><TR><TD></TD></TR><TR><TD></TD></TR></TABLE>.
        m_Table = "<TABLE"
        ' Len returns an Integer that converts to True when non-zero, so blank fields add no
        ' attribute.
        If Len(txtTableID.Text) Then
            m_Table &= " ID=""" & txtTableID.Text & """"
        End If
        If Len(txtTableWidth.Text) Then
            m_Table &= " width=" & txtTableWidth.Text & cboTableWidthUnits.Text
        End If
        If Len(txtTableCellSpacing.Text) Then
            m_Table &= " cellSpacing=" & txtTableCellSpacing.Text
        End If
        If Len(txtTableCellPadding.Text) Then
            m_Table &= " cellPadding=" & txtTableCellPadding.Text
        End If
        If Len(txtTableBorderWidth.Text) Then
            m_Table &= " border=" & txtTableBorderWidth.Text
        End If
        If Len(txtTableBorderColor.Text) Then
            m_Table &= " bordercolor=" & txtTableBorderColor.Text
        End If
        If Len(txtTableBackgroundColor.Text) Then
            m_Table &= " bgcolor=" & txtTableBackgroundColor.Text
        End If
        If Len(txtTableCSSRules.Text) Then
            m_Table &= " style=""" & txtTableCSSRules.Text & """"
        End If
        m_Table &= ">"
        ' With zero rows the loop runs 0 To -1 and never executes, leaving just the opening and
        ' closing TABLE tags.
        For i = 0 To Val(nupTableRows.Value) - 1
            m_Table &= "<TR>"
            For j = 0 To Val(nupTableCols.Value) - 1
                m_Table &= "<TD"
                m_Table &= "></TD>"
            Next
            m_Table &= "</TR>"
        Next
        m_Table &= "</TABLE>"

    End Sub

    Private Sub UpdateExistingTable()

        With m_TableObject
            ' ID is always assigned, even when empty, whereas the other blank fields remove their
            ' attribute.
            .ID = txtTableID.Text
            If txtTableWidth.Text <> Nothing Then
                ' As for a new table, the unit follows the number: 50 and % give 50%.
                .width = txtTableWidth.Text & cboTableWidthUnits.Text
            Else
                .removeattribute("width")
            End If
            If txtTableCellSpacing.Text <> Nothing Then
                .cellSpacing = txtTableCellSpacing.Text
            Else
                .removeattribute("cellSpacing")
            End If
            If txtTableCellPadding.Text <> Nothing Then
                .cellPadding = txtTableCellPadding.Text
            Else
                .removeattribute("cellPadding")
            End If
            If txtTableBorderWidth.Text <> Nothing Then
                .border = txtTableBorderWidth.Text
            Else
                .removeattribute("border")
            End If
            If txtTableBorderColor.Text <> Nothing Then
                .bordercolor = txtTableBorderColor.Text
            Else
                .removeattribute("bordercolor")
            End If
            If txtTableBackgroundColor.Text <> Nothing Then
                .bgcolor = txtTableBackgroundColor.Text
            Else
                .removeattribute("bgcolor")
            End If
            ' The whole style text is replaced, so an empty box clears every inline rule.
            .style.cssText = txtTableCSSRules.Text
        End With

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub cmdBorderColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorderColor.Click
        If ColorDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Hex returns uppercase digits without padding, so each channel is padded to two
            ' digits; R=10, G=255, B=0 gives #0AFF00. The alpha channel is dropped.
            txtTableBorderColor.Text = "#" & Hex(ColorDialog1.Color.R).PadLeft(2, "0"c) & Hex(ColorDialog1.Color.G).PadLeft(2, "0"c) & Hex(ColorDialog1.Color.B).PadLeft(2, "0"c)
            cmdBorderColor.Tag = ColorDialog1.Color.ToArgb
        End If
    End Sub

    Private Sub cmdBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackColor.Click
        ' Same conversion as for the border colour, applied to the background field and its button
        ' Tag.
        If ColorDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtTableBackgroundColor.Text = "#" & Hex(ColorDialog1.Color.R).PadLeft(2, "0"c) & Hex(ColorDialog1.Color.G).PadLeft(2, "0"c) & Hex(ColorDialog1.Color.B).PadLeft(2, "0"c)
            cmdBackColor.Tag = ColorDialog1.Color.ToArgb
        End If
    End Sub

    Private Sub frmTableProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmTableProperties_Load_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
End Namespace
