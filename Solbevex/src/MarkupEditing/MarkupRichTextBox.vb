Imports App.Settings

Namespace MarkupEditing
<System.ComponentModel.DesignTimeVisible(False)> _
Class MarkupRichTextBox
    Inherits RichTextBox
    ''' <summary>
    ''' KeyDown sets this flag when Control is held with a key. The next qualifying KeyUp only
    ''' clears it and skips the highlight pass.
    ''' </summary>
    Private _controlKeyPressed As Boolean
    ''' <summary>
    ''' KeyPress records this character, and KeyDown reads it on Space, so it always holds the
    ''' character typed before the current key.
    ''' </summary>
    Private _lastChar As Char
    Private _highlighter As RtfHighlighting.RtfHighlighter
    Private _locked As Boolean
    Public Sub New()
        MyBase.New()
        ' The highlighter's Process turns the plain text into the RTF that KeyUp assigns back to
        ' the control.
        _highlighter = New RtfHighlighting.RtfHighlighter
    End Sub
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _highlighter = Nothing
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' While Locked, two keyboard message numbers are dropped in WndProc, and the key events are
    ''' marked handled, so the text cannot be edited from the keyboard.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal value As Boolean)
            _locked = value
        End Set
    End Property
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case 256, 257
                If Me.Locked Then
                    Exit Sub
                End If
            ' The base control never receives this message, because the selection is set here.
            ' Find returns -1 when the character is absent.
            Case 515
                Try
                    ' If the next "<" comes before the next ">", the caret is treated as lying
                    ' between tags. For "<b>hi</b>" with the caret at 4, the walk back stops after
                    ' ">" at 3, end_idx is 5, and "hi" is selected.
                    If Find({"<"c}, Me.SelectionStart) < Find({">"c}, Me.SelectionStart) Then
                        Dim idx As Int32 = Me.SelectionStart
                        Me.SelectionStart = idx
                        While idx > 0
                            Dim c1 As String = Me.Text.Substring(idx, 1)
                            If c1 = ">" Then
                                idx += 1
                                Exit While
                            End If
                            idx -= 1
                            Me.SelectionStart = idx
                        End While
                        Dim end_idx As Int32 = Find({"<"c}, idx)
                        If end_idx > -1 Then
                            Me.SelectionStart = idx
                            Me.SelectionLength = end_idx - idx
                        End If
                    Else
                        ' The caret is inside a tag. For "x<b>hi</b>" with the caret at 2, the
                        ' walk stops after "<" at 2, ">" is at 3, and only "b" is selected,
                        ' without the brackets.
                        Dim idx As Int32 = Me.SelectionStart
                        While idx > 0
                            Dim c1 As String = Me.Text.Substring(idx, 1)
                            If c1 = "<" Then
                                idx += 1
                                Exit While
                            End If
                            idx -= 1
                        End While
                        Dim end_idx As Int32 = Find({">"c}, idx)
                        If end_idx > -1 AndAlso end_idx > -1 Then
                            Me.SelectionStart = idx
                            Me.SelectionLength = end_idx - idx
                        End If
                    End If
                Catch
                End Try
                Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub
    Private Sub MarkupRichTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If Me.Locked Then
            e.Handled = True
            e.SuppressKeyPress = True
            Exit Sub
        End If
        If Not (e.Control And (Not e.KeyCode = Keys.V)) Then
            If _controlKeyPressed Then
                _controlKeyPressed = False
                Exit Sub
            End If
            If e.KeyCode = Keys.Enter Then
                Try
                    ' Enter on the last line skips the highlight pass, and so does a failed line
                    ' lookup.
                    If Me.GetLineFromCharIndex(Me.SelectionStart) = Me.Lines.Length - 1 Then
                        Exit Sub
                    End If
                Catch
                    Exit Sub
                End Try
            End If
            ' Assigning Rtf replaces the whole content, so the selection and the scroll position
            ' are saved first and restored afterwards.
            Dim s As Int64 = Me.SelectionStart
            Dim l As Int64 = Me.SelectionLength
            Try
                Me.SuspendLayout()
                Dim pt As New Point
                NativeMethods.SendMessage(Me.Handle, EM_GETSCROLLPOS, IntPtr.Zero, pt)
                Me.Rtf = _highlighter.Process(Me.Text)
                Me.SelectionStart = s
                Me.SelectionLength = l
                NativeMethods.SendMessage(Me.Handle, EM_SETSCROLLPOS, IntPtr.Zero, pt)
            Catch
            Finally
                Me.ResumeLayout()
            End Try
        End If
    End Sub
    Private Const EM_GETSCROLLPOS As Int32 = 1245
    Private Const EM_SETSCROLLPOS As Int32 = 1246
    Private Sub MarkupRichTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Me.Locked Then
            e.Handled = True
            e.SuppressKeyPress = True
            Exit Sub
        End If
        If e.Control AndAlso e.KeyCode <> 0 Then
            _controlKeyPressed = True
        End If
        ' The Space key is not suppressed, so typing "<" and then Space leaves "¦ ".
        Select Case e.KeyCode
            Case Keys.OemPipe
                Me.SelectedText = "¦"
                e.SuppressKeyPress = True
            Case Keys.Space
                Select Case _lastChar
                    Case "&"c
                        Me.SelectionStart -= 1
                        Me.SelectionLength = 1
                        Me.SelectedText = "¦"
                    Case "<"c
                        Me.SelectionStart -= 1
                        Me.SelectionLength = 1
                        Me.SelectedText = "¦"
                End Select
        End Select
    End Sub
    Private Sub MarkupRichTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Me.Locked Then
            e.Handled = True
            Exit Sub
        End If
        _lastChar = e.KeyChar
    End Sub
End Class
End Namespace
