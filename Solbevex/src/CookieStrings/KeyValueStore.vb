' Keeps key/value pairs as one string of the form key:value;key:value, and that string is the only
' state. Every public operation parses the string into a dictionary and works on it through the
' shared helpers. Operations that change the data write the string back. Keys are lowercased at
' every step, so lookups ignore case. Parsing drops any piece that does not split into exactly one
' non-empty key and one non-empty value.
Imports System.Text

Namespace CookieStrings
Friend NotInheritable Class KeyValueStore
    Private _properties As String

    ''' <summary>
    ''' A Nothing argument becomes an empty string, so the parse helpers always get a string.
    ''' </summary>
    Public Sub New(ByVal properties As String)
        Me.SetRawValue(If(properties, String.Empty))
    End Sub

    Public Function GetRawValue() As String
        Return Me._properties
    End Function

    Public Sub SetRawValue(ByVal value As String)
        Me._properties = value
    End Sub

    ''' <summary>
    ''' Setting a key parses and rebuilds the whole string, so malformed pieces already in the raw
    ''' string are removed as a side effect. A value that contains a colon, or an empty value, is
    ''' written as is but is skipped by the next parse.
    ''' </summary>
    Public Overloads Sub SetKey(ByVal key As String, ByVal value As String)
        Dim items As Dictionary(Of String, String) = KeyValueStore._properties2Dictionary(Me.GetRawValue())
        KeyValueStore._addProperty(items, key, value)
        Me.SetRawValue(KeyValueStore._dictionary2Properties(items))
    End Sub
    ''' <summary>
    ''' Returns Nothing when the key is absent.
    ''' </summary>
    Public Overloads Function GetValue(ByVal key As String) As String
        Return KeyValueStore._getProperty(KeyValueStore._properties2Dictionary(Me.GetRawValue()), key)
    End Function

    Public Overloads Sub RemoveKey(ByVal key As String)
        Dim items As Dictionary(Of String, String) = KeyValueStore._properties2Dictionary(Me.GetRawValue())
        KeyValueStore._removeProperty(items, key)
        Me.SetRawValue(KeyValueStore._dictionary2Properties(items))
    End Sub
    Public Overloads Function ContainsKey(ByVal key As String) As Boolean
        Return KeyValueStore._hasProperty(KeyValueStore._properties2Dictionary(Me.GetRawValue()), key)
    End Function

    ''' <summary>
    ''' Pairs are joined with ';' in the dictionary's enumeration order, with no escaping. An empty
    ''' or Nothing collection gives an empty string.
    ''' </summary>
    Private Shared Function _dictionary2Properties(ByVal properties As ICollection(Of KeyValuePair(Of String, String))) As String
        If properties IsNot Nothing AndAlso properties.Count > 0 Then
            Dim builder As New StringBuilder
            For Each Item As KeyValuePair(Of String, String) In properties
                If builder.Length > 0 Then
                    builder.Append(";")
                End If
                builder.AppendFormat("{0}:{1}", Item.Key, Item.Value)
            Next
            Return builder.ToString
        End If
        Return String.Empty
    End Function

    Private Shared Function _properties2Dictionary(ByVal properties As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        If properties IsNot Nothing Then
            ' Example: "A:1; b : 2;;c" splits into "A:1", " b : 2" and "c". The first two give a=1
            ' and b=2; "c" has only one part and is skipped.
            Dim strArray As String() = properties.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer
            For i = 0 To strArray.Length - 1
                Dim s As String = strArray(i)
                Dim trimmed As String = s.Trim
                If Not String.IsNullOrEmpty(trimmed) Then
                    ' Empty entries are also removed from the colon split, so "x::y" still gives
                    ' x=y, while "x:y:z" has three parts and is dropped.
                    Dim parts As String() = trimmed.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
                    If parts.Length = 2 Then
                        Dim name As String = parts(0).Trim.ToLowerInvariant
                        Dim value As String = parts(1).Trim
                        If (Not String.IsNullOrEmpty(name) AndAlso Not String.IsNullOrEmpty(value)) Then
                            ' When a key appears more than once, the last value seen is kept.
                            _addProperty(result, name, value)
                        End If
                    End If
                End If
            Next
        End If
        Return result
    End Function
    Private Shared Function _getProperty(ByVal properties As IDictionary(Of String, String), ByVal key As String) As String
        If Not properties.ContainsKey(key.ToLowerInvariant) Then
            Return Nothing
        End If
        Return properties(key.ToLowerInvariant)
    End Function
    Private Shared Function _hasProperty(ByVal properties As IDictionary(Of String, String), ByVal key As String) As Boolean
        Return properties.ContainsKey(key.ToLowerInvariant)
    End Function
    Private Shared Sub _removeProperty(ByVal properties As IDictionary(Of String, String), ByVal key As String)
        If properties.ContainsKey(key.ToLowerInvariant) Then
            properties.Remove(key.ToLowerInvariant)
        End If
    End Sub
    ''' <summary>
    ''' Stores the value under the lowercased key and replaces any existing value, where Add alone
    ''' would throw on a duplicate.
    ''' </summary>
    Private Shared Sub _addProperty(ByVal properties As IDictionary(Of String, String), ByVal key As String, ByVal value As String)
        If properties.ContainsKey(key.ToLowerInvariant) Then
            properties(key.ToLowerInvariant) = value
        Else
            properties.Add(key.ToLowerInvariant, value)
        End If
    End Sub

End Class

End Namespace
