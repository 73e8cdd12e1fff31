' Offers a fixed drop-down of horizontal alignment keywords for a string property edited through a
' property grid.
Imports System
Imports System.ComponentModel
Namespace AlignConverters
Friend Class AlignValuesConverter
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
        ' The empty entry lets users clear the value; typed text stays allowed because exclusivity
        ' is not overridden.
        Return New StandardValuesCollection(New String() {"", "left", "right", "center", "justify"})
    End Function
End Class
End Namespace
