Imports ZallaLor.MathResourceStudio.DocData

Namespace PropertyForms
''' <summary>
''' Edits a copy of an exercise set's instructions. UpdatedProperties returns that copy, changed
''' by OK; after Cancel it is returned as it was loaded.
''' </summary>
Public Class FormEditInstructions

    Private _properties As SetInstructions
    Private m_font As Font

    ''' <summary>
    ''' SetInstructions.Clone copies the label, so the layout state of the caller's object is not
    ''' shared; the font is replaced, never changed, so sharing it is safe.
    ''' </summary>
    Public Sub LoadProperties(ByVal properties As SetInstructions)
        If properties Is Nothing Then Throw New ArgumentNullException("properties")
        _properties = DirectCast(properties.Clone(), SetInstructions)

        CheckBoxVisible.Checked = _properties.Visible
        TextBoxText.Text = _properties.Text
        m_font = _properties.MyFont
        LabelFontSample.Text = DescribeFont(m_font)
        ButtonColor.BackColor = _properties.MyColor
        ' The grid allows 0 to 100; a value set outside that range by code is shown at the
        ' nearest limit.
        NumericUpDownSpacing.Value = System.Math.Min(System.Math.Max(_properties.Spacing, 0), 100)
    End Sub

    Public Function UpdatedProperties() As SetInstructions
        Return _properties
    End Function

    ''' <summary>
    ''' The SetInstructions setters keep their own limits: text past 2000 characters is cut and a
    ''' font of 145 points or more is refused.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        _properties.Visible = CheckBoxVisible.Checked
        _properties.Text = TextBoxText.Text
        _properties.MyFont = m_font
        _properties.MyColor = ButtonColor.BackColor
        _properties.Spacing = CInt(NumericUpDownSpacing.Value)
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
    ''' For example "Arial, 10 pt".
    ''' </summary>
    Private Shared Function DescribeFont(ByVal font As Font) As String
        If font Is Nothing Then Return String.Empty
        Return font.Name & ", " & font.SizeInPoints & " pt"
    End Function

End Class
End Namespace
