Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace PropertyForms
''' <summary>
''' Edits a copy of an exercise set's numbering. UpdatedProperties returns that copy, changed by
''' OK; after Cancel it is returned as it was loaded.
''' </summary>
Public Class FormEditNumbering

    Private _properties As NumberingProperties
    Private m_font As Font

    ''' <summary>
    ''' The clone shares the font with the caller's object; the font is replaced, never changed,
    ''' so that is safe.
    ''' </summary>
    Public Sub LoadProperties(ByVal properties As NumberingProperties)
        If properties Is Nothing Then Throw New ArgumentNullException("properties")
        _properties = DirectCast(properties.Clone(), NumberingProperties)

        RadioButtonByRow.Checked = (_properties.Direction = NumberingDirectionEnumeration.ByRow)
        RadioButtonByColumn.Checked = (_properties.Direction = NumberingDirectionEnumeration.ByColumn)
        m_font = _properties.MyFont
        LabelFontSample.Text = DescribeFont(m_font)
        ButtonColor.BackColor = _properties.MyColor
    End Sub

    Public Function UpdatedProperties() As NumberingProperties
        Return _properties
    End Function

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        If RadioButtonByColumn.Checked Then
            _properties.Direction = NumberingDirectionEnumeration.ByColumn
        Else
            _properties.Direction = NumberingDirectionEnumeration.ByRow
        End If
        _properties.MyFont = m_font
        _properties.MyColor = ButtonColor.BackColor
    End Sub

    Private Sub ButtonFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFont.Click
        Using dialog As New FontDialog
            dialog.Font = m_font
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                m_font = dialog.Font
                LabelFontSample.Text = DescribeFont(m_font)
            End If
        End Using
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

    ''' <summary>
    ''' For example "Arial, 12 pt".
    ''' </summary>
    Private Shared Function DescribeFont(ByVal font As Font) As String
        If font Is Nothing Then Return String.Empty
        Return font.Name & ", " & font.SizeInPoints & " pt"
    End Function

End Class
End Namespace
