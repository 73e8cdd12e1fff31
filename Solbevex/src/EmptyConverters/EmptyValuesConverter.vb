' Gives a string property a drop-down whose only choice is the empty string, so a property grid
' can clear the value while still accepting typed text.
Imports System
Imports System.ComponentModel

Namespace EmptyConverters
Friend Class EmptyValuesConverter
    Inherits StringConverter
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal e As ITypeDescriptorContext) _
        As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal e As ITypeDescriptorContext) _
        As StandardValuesCollection
        Return New StandardValuesCollection(New String() {""})
    End Function
End Class
End Namespace
