' Offers a drop-down of alignment keywords for a string property edited through a property grid,
' with middle in place of center and an empty entry for clearing the value.
Imports System
Imports System.ComponentModel

Namespace AlignmentConverters
Friend Class VerticalAlignValuesConverter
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
        'Return valid Alignment values
        Return New StandardValuesCollection(New String() {"", "left", "right", "middle", "justify"})
    End Function
End Class
End Namespace
