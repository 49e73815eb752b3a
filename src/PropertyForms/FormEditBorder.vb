Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace PropertyForms
''' <summary>
''' Edits a copy of the border it is given. UpdatedProperties returns that copy, changed by OK;
''' after Cancel it is returned as it was loaded.
''' </summary>
Public Class FormEditBorder

    Private _properties As BorderProperties

    ''' <summary>
    ''' BorderProperties holds only value types, so its clone shares nothing with the caller's
    ''' object.
    ''' </summary>
    Public Sub LoadProperties(ByVal properties As BorderProperties)
        If properties Is Nothing Then Throw New ArgumentNullException("properties")
        _properties = DirectCast(properties.Clone(), BorderProperties)

        CheckBoxLeft.Checked = _properties.Left
        CheckBoxRight.Checked = _properties.Right
        CheckBoxTop.Checked = _properties.Top
        CheckBoxBottom.Checked = _properties.Bottom
        ButtonColor.BackColor = _properties.MyColor
        ' The grid allows 0 to 5; a value set outside that range by code is shown at the nearest
        ' limit.
        NumericUpDownWidth.Value = System.Math.Min(System.Math.Max(_properties.LineWidth, 0), 5)
        CheckBoxRounded.Checked = _properties.Rounded
    End Sub

    Public Function UpdatedProperties() As BorderProperties
        Return _properties
    End Function

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        _properties.Left = CheckBoxLeft.Checked
        _properties.Right = CheckBoxRight.Checked
        _properties.Top = CheckBoxTop.Checked
        _properties.Bottom = CheckBoxBottom.Checked
        _properties.MyColor = ButtonColor.BackColor
        _properties.LineWidth = CInt(NumericUpDownWidth.Value)
        _properties.Rounded = CheckBoxRounded.Checked
    End Sub

    ''' <summary>
    ''' The button face shows the chosen color; OK copies it from there.
    ''' </summary>
    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click
        Using dialog As New ColorDialog
            dialog.Color = ButtonColor.BackColor
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ButtonColor.BackColor = dialog.Color
            End If
        End Using
    End Sub

End Class
End Namespace
