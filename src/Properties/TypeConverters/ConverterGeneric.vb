Namespace Properties.TypeConverters
''' <summary>
''' For string properties the grid shows but does not let the user type into: "|" lists set
''' through a drop-down editor, and edit-button rows whose value stays empty. Refusing conversion
''' from text leaves the editor or the button as the only way to change the value.
''' </summary>
Public Class ConverterGeneric : Inherits System.ComponentModel.StringConverter

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return False
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

End Class
End Namespace
