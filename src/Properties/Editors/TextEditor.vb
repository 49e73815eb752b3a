Imports System.Drawing.Design
Imports System.Windows.Forms

Namespace Properties.Editors
''' <summary>
''' Edits the Text of a text block or title in the text editor dialog, the same dialog the
''' element's own EditItem opens. Modal gives the grid an ellipsis button.
''' </summary>
Friend Class TextEditor

    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' Returns the edited text on OK and the value unchanged otherwise. The element's Text setter
    ''' then applies its own length limit.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Using dialog As New Dialogs.FormTextEditor
            dialog.MyText = CType(value, String)
            If dialog.ShowDialog() = DialogResult.OK Then
                Return dialog.MyText
            End If
        End Using
        Return value
    End Function

End Class
End Namespace
