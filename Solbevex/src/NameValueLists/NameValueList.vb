' Holds name/value pairs parsed from text such as CSS declarations and filters them. Each
' NameValuePair splits its raw text at the first colon, then lowercases and trims the name and
' trims the value. For example, "Font : a:b" gives the name font and the value a:b.
Namespace NameValueLists
Class NameValueList
    Public _entries As List(Of NameValueList.NameValuePair) = New List(Of NameValueList.NameValuePair)

    ''' <summary>
    ''' Text with no colon leaves both parts as Nothing. VB treats Nothing as equal to "", but the
    ''' value test still excludes such entries, so only text like ":x" matches.
    ''' </summary>
    Public Function FindUnnamedEntries() As List(Of NameValueList.NameValuePair)
        Return Me._entries.FindAll(Function(ByVal p As NameValueList.NameValuePair) p.GetName() = "" And p.GetValue() <> "")
    End Function
    Public Function FindByName(ByVal searchName As String) As List(Of NameValueList.NameValuePair)
        ' Lowercasing the search name matches the lowercased names that NameValuePair stores.
        searchName = searchName.ToLower
        Return Me._entries.FindAll(Function(ByVal x As NameValueList.NameValuePair) x.GetName() = searchName And x.GetValue() <> "")
    End Function
    Friend Class NameValuePair
        Private _name As String
        Private _value As String
        Public Function GetName() As String
            Return _name
        End Function
        Public Sub SetName(ByVal value As String)
            _name = value
        End Sub
        Public Function GetValue() As String
            Return _value
        End Function
        Public Sub SetValue(ByVal value As String)
            _value = value
        End Sub
        Public Sub New(ByVal _raw As String)
            ' Text that contains a comment opener is skipped, and its name and value stay unset.
            If Not _raw.Contains("/*") Then
                Try
                    If _raw.Contains(":") Then
                        SetName(_raw.Substring(0, _raw.IndexOf(":")).ToLower.Trim)
                        SetValue(_raw.Substring(_raw.IndexOf(":") + 1).Trim)
                    End If
                Catch
                    'do nothing . I guess there are bad CSS strings that can break this code
                End Try
            End If
        End Sub
    End Class

End Class
End Namespace
