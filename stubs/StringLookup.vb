' Stand-in: the lookup of the strings that the code hides from a reader. Its table is not in the
' tree, so every number answers an empty string. No decoder.
Namespace StringResources
    Friend NotInheritable Class StringLookup

        Friend Shared Function GetString(ByVal id As Integer) As String
            Return String.Empty
        End Function

    End Class
End Namespace
