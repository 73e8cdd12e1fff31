' Keeps a list of rules whose selector strings are split at the first dot into an element name and
' a class. The ContainsSelectors overloads return the rules that have a class and either no
' element name or one matching a Like pattern.
Namespace Solbevex
Class HTMLStyleSheet

    Public Rules As New List(Of HTMLStyleSheetRule)

    ''' <summary>
    ''' ".note" splits to an empty element name and class note, so it is returned; "p.note" is not.
    ''' </summary>
    Public Function ContainsSelectors() As List(Of HTMLStyleSheetRule)
        Dim x As String = "ContainsSelectors: "

        Debug.Print(x & Rules.FindAll(Function(p) p.ElementName = "" And p._Class <> "").Count)

        Return Rules.FindAll(Function(p) p.ElementName = "" And p._Class <> "")
    End Function

    ''' <summary>
    ''' ForTagName is a Like pattern: "p" keeps only p rules, "h*" keeps h1, h2 and so on.
    ''' </summary>
    Public Function ContainsSelectors(ByVal ForTagName As String) As List(Of HTMLStyleSheetRule)
        Dim x As String = "ContainsSelectors: " & ForTagName & ": "

        Debug.Print(x & Rules.FindAll(Function(p) p.ElementName Like ForTagName And p._Class <> "").Count)

        Return Rules.FindAll(Function(p) p.ElementName Like ForTagName And p._Class <> "")
    End Function

    Friend Class HTMLStyleSheetRule
        Implements System.Collections.IEnumerable

        Public Property selectorText As String
        Public Property ElementName As String
        Public Property _Class As String

        Public Sub New(ByVal _selectorText As String)
            selectorText = _selectorText

            Debug.Print(_selectorText)
            ' A selector with # keeps both parts unset, so neither overload returns it.
            If selectorText.Contains("#") Then Return
            Try
                ' "p.a.b" gives element p and class a.b. With no dot, IndexOf is -1, Substring
                ' throws, and the empty Catch leaves both parts unset.
                ElementName = selectorText.Substring(0, selectorText.IndexOf("."))
                _Class = selectorText.Substring(selectorText.IndexOf(".") + 1)
                Debug.Print("****: " & ElementName)
            Catch ex As Exception

            End Try

        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Throw New NotImplementedException
        End Function
    End Class

End Class
End Namespace
