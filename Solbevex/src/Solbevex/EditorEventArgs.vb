Namespace Solbevex

    ''' <summary>
    ''' The key and modifiers of a key or mouse action, as the editor reports them to its host.
    ''' </summary>
    Public Structure EditorKeys
        Public Keycode As Keys
        Public Shift As Boolean
        Public Control As Boolean
        Public Alt As Boolean

        ''' <summary>
        ''' Combines Keycode with a modifier flag for each of Shift, Control and Alt that is set,
        ''' giving one Keys value. For example, Keycode A with Shift and Control set yields Keys.A
        ''' Or Keys.Shift Or Keys.Control, which KeyEventArgs then reports back as KeyCode and
        ''' Modifiers.
        ''' </summary>
        Public Function GetKeyEventArgData() As KeyEventArgs
            Return New KeyEventArgs(Keycode Or If(Shift, Keys.Shift, Keys.None) Or If(Control, Keys.Control, Keys.None) Or If(Alt, Keys.Alt, Keys.None))
        End Function

        ''' <summary>
        ''' The structure's fields are ignored here; the character comes only from the keyCode
        ''' argument through ChrW, so 65 yields "A".
        ''' </summary>
        Public Function GetKeyPressEventArgData(ByVal keyCode As Integer) As KeyPressEventArgs
            Return New KeyPressEventArgs(ChrW(keyCode))
        End Function
    End Structure

    Public Class UserInteractionEventsArgs
        Inherits EventArgs

        Public ReadOnly Description As String
        Public ReadOnly Keys As EditorKeys

        ''' <summary>
        ''' Keys stays at the structure's default: Keycode is zero and every modifier flag is False.
        ''' </summary>
        Public Sub New(ByVal description As String)
            Me.Description = description
        End Sub

        Public Sub New(ByVal description As String, ByVal keys As EditorKeys)
            Me.Description = description
            Me.Keys = keys
        End Sub
    End Class

    ''' <summary>
    ''' A handler sets Cancel to stop the action that raised the event.
    ''' </summary>
    Public Class CancellableUserInteractionEventsArgs
        Inherits UserInteractionEventsArgs

        Public Cancel As Boolean

        ''' <summary>
        ''' The cancel argument only sets the starting value; the code that raises the event reads
        ''' Cancel back after the handlers have run.
        ''' </summary>
        Public Sub New(ByVal description As String, ByVal cancel As Boolean, ByVal keys As EditorKeys)
            MyBase.New(description, keys)
            Me.Cancel = cancel
        End Sub
    End Class

    Public Class OperationErrorEventArgs
        Inherits EventArgs

        Public ReadOnly ErrorSource As String
        Public ReadOnly ErrorDescription As String

        Public Sub New(ByVal errorSource As String, ByVal errorDescription As String)
            Me.ErrorSource = errorSource
            Me.ErrorDescription = errorDescription
        End Sub
    End Class

    ''' <summary>
    ''' A separate type lets a handler tell configuration errors apart from other operation errors
    ''' by type, while both keep the same two fields.
    ''' </summary>
    Public Class ConfigurationErrorEventArgs
        Inherits OperationErrorEventArgs

        Public Sub New(ByVal errorSource As String, ByVal errorDescription As String)
            MyBase.New(errorSource, errorDescription)
        End Sub
    End Class

    Public Class SelectionInfoUpdatedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' SelectionStatus is a structure, so this field holds a copy taken at construction, and
        ''' later changes to the caller's variable do not appear here.
        ''' </summary>
        Public ReadOnly SelectionInfo As SelectionStatus

        Public Sub New(ByVal selectionInfo As SelectionStatus)
            Me.SelectionInfo = selectionInfo
        End Sub
    End Class

    ''' <summary>
    ''' A handler may change ImageURL, the picked file, or set Cancel to insert nothing.
    ''' </summary>
    Public Class BeforeInsertImageEventArgs
        Inherits EventArgs

        Public ImageURL As String
        Public Cancel As Boolean

        Public Sub New(ByVal imageURL As String)
            Me.ImageURL = imageURL
        End Sub
    End Class

    ''' <summary>
    ''' A handler sets NewWord to replace the word, or CancelFurtherSpelling to stop the walk.
    ''' </summary>
    Public Class SpellCheckWordEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Range is typed Object, so its members are resolved only at run time.
        ''' </summary>
        Public ReadOnly Range As Object
        Public ReadOnly Word As String
        Public NewWord As String
        Public CancelFurtherSpelling As Boolean

        ''' <summary>
        ''' The cancel argument sets CancelFurtherSpelling, while NewWord starts as Nothing until a
        ''' handler assigns it.
        ''' </summary>
        Public Sub New(ByVal range As Object, ByVal word As String, ByVal cancel As Boolean)
            Me.Range = range
            Me.Word = word
            Me.CancelFurtherSpelling = cancel
        End Sub
    End Class

    ''' <summary>
    ''' Carries no data; the event itself is the whole message.
    ''' </summary>
    Public Class AfterChangeEditingViewsEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Like the class above, it carries nothing beyond the fact that the event was raised.
    ''' </summary>
    Public Class BeforeGetDocumentHTMLEventArgs
        Inherits EventArgs
    End Class

    Public Class CommandsToolbarButtonClickedEventArgs
        Inherits EventArgs

        Public ReadOnly ClickedItem As ToolStripItem

        ''' <summary>
        ''' The toolbar item the user clicked is kept as given, so a handler can tell which button
        ''' fired.
        ''' </summary>
        Public Sub New(ByVal clickedItem As ToolStripItem)
            Me.ClickedItem = clickedItem
        End Sub
    End Class

End Namespace
