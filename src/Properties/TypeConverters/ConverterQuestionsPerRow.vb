' Gives a string property a fixed drop-down list of "Auto" or 1 through 10.
Namespace Properties.TypeConverters
Public Class ConverterQuestionsPerRow : Inherits System.ComponentModel.StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(New String() {"Auto", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Returning True makes the list exclusive, so the grid offers only these eleven values
        ' instead of free text.
        Return True
    End Function

End Class
End Namespace
