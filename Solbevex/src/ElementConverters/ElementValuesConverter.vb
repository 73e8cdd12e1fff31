' Supplies a fixed list of choices for a string property in a designer such as a property grid.
' The empty entry lets the value be cleared. Because the list is not marked exclusive, other text
' can still be typed.
Imports System.ComponentModel

Namespace ElementConverters
Class ElementValuesConverter
    Inherits System.ComponentModel.StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        ' pre-defined Font names
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(New String() {"", "Arial", "Times New Roman", "Verdana", "Tahoma", "Helvetica"})
    End Function
End Class
End Namespace
