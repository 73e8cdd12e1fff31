' Maps HTML entity references to replacement text read from a comma-separated resource, loaded
' once in the constructor; keys and queries are both lowercased, so lookups ignore case.
Namespace HtmlEntityMap
    Friend Class HtmlEntityDecoder

        Private EntitiesDict As Dictionary(Of String, String)

        Friend Sub New()
            EntitiesDict = New Generic.Dictionary(Of String, String)
            Try
                Dim SplFile() = My.Resources.HTMLEntities.Split(Chr(13))
                For Each S In SplFile
                    Dim fields = S.Split(",")
                    Try
                        ' A record with fewer than two fields is skipped, and when a name repeats
                        ' the first record wins.
                        If fields.Length > 1 AndAlso EntitiesDict.ContainsKey("&" & fields(1).ToLower & ";") = False Then
                            EntitiesDict.Add("&" & fields(1).ToLower & ";", fields(0).Replace(" ", ""))
                        End If
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        Friend Function ResolveEntity(ByVal entity As String) As String
            Try
                ' An unknown entity comes back unchanged, and a Nothing input returns Nothing
                ' through the Catch.
                If EntitiesDict.ContainsKey(entity.ToLower) Then Return EntitiesDict.Item(entity.ToLower)
                Return entity
            Catch
                Return entity
            End Try
        End Function

    End Class
End Namespace
