' Holds two value types for the editor. EditorUIEvents names DOM events as string constants.
' SelectionStatus is a plain bundle of the current selection's clipboard, undo and formatting
' state, and it has no logic of its own.
Imports System.Drawing


Namespace Solbevex
''' <summary>
''' Each constant's value equals its own name, so code can refer to an event name without risk of
''' misspelling it.
''' </summary>
Public Structure EditorUIEvents
    Public Const onbeforepaste As String = "onbeforepaste"
    Public Const onbeforecopy As String = "onbeforecopy"
    Public Const ondrop As String = "ondrop"
    Public Const onkeydown As String = "onkeydown"
    Public Const onkeypress As String = "onkeypress"
    Public Const onmousedown As String = "onmousedown"
    Public Const onmouseup As String = "onmouseup"
    Public Const ondblclick As String = "ondblclick"
    Public Const onexternaldrop As String = "onexternaldrop"
    Public Const ondrag As String = "ondrag"

End Structure

Public Structure SelectionStatus
    Public CanCut As Boolean
    Public CanCopy As Boolean
    Public CanPaste As Boolean
    Public IsBold As Boolean
    Public IsUnderline As Boolean
    Public IsStrikeout As Boolean
    Public IsSuperscript As Boolean
    Public IsSubScript As Boolean
    Public IsCodeView As Boolean
    Public IsItalic As Boolean
    Public CanUndo As Boolean
    Public CanRedo As Boolean
    Public IsTableParent As Boolean
    Public IsHyperlinkParent As Boolean
    ''' <summary>
    ''' Font name, font size and block format are kept as strings rather than parsed values, so a
    ''' consumer must parse them if it needs numbers.
    ''' </summary>
    Public Fontname As String
    Public Fontsize As String
    Public FormatBlockType As String
    ''' <summary>
    ''' A new SelectionStatus leaves both colours at Color.Empty, because the zero value of a Color
    ''' structure is Color.Empty.
    ''' </summary>
    Public ForeColor As Color
    Public BackColor As Color
    Public SelectionType As String

End Structure
End Namespace
