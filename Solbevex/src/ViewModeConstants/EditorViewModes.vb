' Holds two read-only integer view codes, zero and one, for the editor.
Namespace ViewModeConstants

    Friend Module EditorViewModes

        Public ReadOnly DesignView As Integer = 0
        Public ReadOnly CodeView As Integer = 1

    End Module

End Namespace
