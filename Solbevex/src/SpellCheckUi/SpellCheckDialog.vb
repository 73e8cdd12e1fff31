' Shows one misspelled word and reports the user's single decision through flags that the caller
' reads after the dialog closes. Each action button sets its own flag or property and then sets
' DialogResult to OK, which ends a modal ShowDialog; Cancel and the window's close box set the
' cancelled flag instead. Picking a suggestion copies it into the text box and enables the change
' buttons. Typing in the text box swaps Ignore for Undo Edit, which puts back the text held in the
' form's Tag. Only the constructor sets a flag back to False, so a reused instance keeps the
' choices made in earlier showings.
Namespace SpellCheckUi
Partial Class SpellCheckDialog

    ''' <summary>
    ''' Set by the Cancel button and by closing the window when the result is not OK; each of the
    ''' other flags is set by exactly one button.
    ''' </summary>
    Private cancelled As Boolean
    Private ignoreRequested As Boolean
    Private ignoreAllRequested As Boolean
    Private changeAllRequested As Boolean

    Public Sub New()
        SetCancelled(False)
        InitializeComponent()
    End Sub

    Public Function GetCancelled() As Boolean
        Return cancelled
    End Function

    Public Sub SetCancelled(ByVal value As Boolean)
        cancelled = value
    End Sub

    Public Function GetIgnoreRequested() As Boolean
        Return ignoreRequested
    End Function

    Public Sub SetIgnoreRequested(ByVal value As Boolean)
        ignoreRequested = value
    End Sub

    Public Function GetIgnoreAllRequested() As Boolean
        Return ignoreAllRequested
    End Function

    Public Sub SetIgnoreAllRequested(ByVal value As Boolean)
        ignoreAllRequested = value
    End Sub

    Public Property Change As Boolean

    Public Function GetChangeAllRequested() As Boolean
        Return changeAllRequested
    End Function

    Public Sub SetChangeAllRequested(ByVal value As Boolean)
        changeAllRequested = value
    End Sub

    Public Property AddToDictionary As Boolean

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        SetCancelled(True)
        ' A dialog result ends a modal ShowDialog and leaves the flags readable by the caller.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub lstSpellingSuggestions_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstSpellingSuggestions.DoubleClick
        If lstSpellingSuggestions.SelectedIndex <> -1 Then
            txtSpellingError.Text = lstSpellingSuggestions.Items(lstSpellingSuggestions.SelectedIndex).ToString()
            ' Runs the Change handler directly, so a double-click acts like choosing a suggestion
            ' and pressing Change. Passing Nothing works because that handler uses neither
            ' argument.
            cmdChange_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmdChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdChange.Click
        Change = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdChangeAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdChangeAll.Click
        SetChangeAllRequested(True)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdAddToDictionary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddToDictionary.Click
        AddToDictionary = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdIgnoreAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdIgnoreAll.Click
        SetIgnoreAllRequested(True)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdIgnore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdIgnore.Click
        SetIgnoreRequested(True)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub lstSpellingSuggestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstSpellingSuggestions.SelectedIndexChanged
        If lstSpellingSuggestions.SelectedIndex <> -1 Then
            ' The caller's placeholder entries ("<No Suggestions>", "<<More>>") are not words, so
            ' selecting one moves the selection back to the first item.
            If lstSpellingSuggestions.Items(lstSpellingSuggestions.SelectedIndex).ToString().StartsWith("<") Then
                Try
                    lstSpellingSuggestions.SelectedIndex = 0
                Catch ex As Exception
                End Try
            Else
                ' A real suggestion becomes the replacement text and enables Change and Change
                ' All, which stay disabled until then. Enter now triggers Change.
                txtSpellingError.Text = lstSpellingSuggestions.Items(lstSpellingSuggestions.SelectedIndex).ToString()
                EnableChangeButtons(True)
                AcceptButton = cmdChange
            End If
        End If
    End Sub

    Private Sub SpellCheckDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Every showing starts with no suggestion chosen, so the change buttons are off and Ignore
        ' is shown in place of Undo Edit.
        EnableChangeButtons(False)
        cmdUndoEdit.Visible = False
        cmdIgnore.Visible = True
    End Sub

    Private Sub EnableChangeButtons(ByVal enable As Boolean)
        ' Change and Change All are always enabled or disabled together.
        cmdChange.Enabled = enable
        cmdChangeAll.Enabled = enable
    End Sub

    Private Sub cmdUndoEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUndoEdit.Click
        cmdUndoEdit.Visible = False
        cmdIgnore.Visible = True
        AcceptButton = cmdIgnore
        ' Restores the text from the form's Tag, so the caller has to set Tag to a value CStr can
        ' convert before showing the dialog.
        txtSpellingError.Text = CStr(Me.Tag)
    End Sub

    Private Sub txtSpellingError_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSpellingError.TextChanged
        ' Only typing counts as an edit. When the list or Undo Edit sets the text, the focus is on
        ' that control, so the buttons are not swapped.
        If Me.ActiveControl Is txtSpellingError Then
            cmdUndoEdit.Visible = True
            cmdIgnore.Visible = False
            AcceptButton = cmdUndoEdit
        End If
    End Sub

    Private Sub SpellCheckDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the window with its close box counts as Cancel. A button's OK is kept: Mono
        ' gives every close, a dialog result's too, as the user's.
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult <> DialogResult.OK Then
            SetCancelled(True)
            Me.Hide()
        End If
    End Sub
End Class
End Namespace
