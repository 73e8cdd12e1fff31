Namespace HtmlEntityMap
    Friend Class HtmlEntityDecoder

        Private EntitiesDict As Dictionary(Of String, String)

        Friend Sub New()
            EntitiesDict = New Generic.Dictionary(Of String, String)
            Try
                ' Each CR-separated line is read as "character,name". Lines without a comma are
                ' skipped, and the first line for a name wins.
                Dim SplFile() = My.Resources.HTMLEntities.Split(Chr(13))
                For Each S In SplFile
                    Dim spl1 = S.Split(",")
                    Try
                        If spl1.Length > 1 AndAlso EntitiesDict.ContainsKey("&" & spl1(1).ToLower & ";") = False Then
                            EntitiesDict.Add("&" & spl1(1).ToLower & ";", spl1(0).Replace(" ", ""))
                        End If
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        Friend Function ResolveEntity(ByVal linska As String) As String
            Try
                ' The lookup ignores case, and the argument must include the "&" and ";". Unknown
                ' entities come back unchanged.
                If EntitiesDict.ContainsKey(linska.ToLower) Then Return EntitiesDict.Item(linska.ToLower)
                Return linska
            Catch
                Return linska
            End Try
        End Function

    End Class
End Namespace
