Namespace TargetConverters
''' <summary>
''' Gives a string property a drop-down of link-target values. Exclusivity is not overridden, so
''' other text can still be typed.
''' </summary>
Class TargetValuesConverter
    Inherits System.ComponentModel.StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        Return True
    End Function

    ''' <summary>
    ''' The leading empty string lets the list offer no target at all.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        ' HTML target attributes
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(New String() {"", "_blank", "_parent", "_self", "_top"})
    End Function
End Class
End Namespace
