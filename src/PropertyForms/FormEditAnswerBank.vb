Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace PropertyForms
''' <summary>
''' Edits a copy of an exercise set's answer bank. UpdatedProperties returns that copy, changed by
''' OK; after Cancel it is returned as it was loaded.
''' </summary>
Public Class FormEditAnswerBank

    Private _properties As AnswerBank
    Private m_font As Font
    Private m_border As BorderProperties

    ''' <summary>
    ''' AnswerBank.Clone shares Border and Padding with the caller's bank, so both are cloned
    ''' here as well; otherwise a cancelled edit would still change the bank on the page.
    ''' </summary>
    Public Sub LoadProperties(ByVal properties As AnswerBank)
        If properties Is Nothing Then Throw New ArgumentNullException("properties")
        _properties = DirectCast(properties.Clone(), AnswerBank)
        _properties.Border = DirectCast(properties.Border.Clone(), BorderProperties)
        _properties.Padding = DirectCast(properties.Padding.Clone(), PaddingProperties)

        CheckBoxVisible.Checked = _properties.Visible
        m_font = _properties.MyFont
        LabelFontSample.Text = DescribeFont(m_font)
        ButtonColor.BackColor = _properties.MyColor
        ButtonBackgroundColor.BackColor = _properties.MyBackgroundColor
        ' A value not in a list leaves it unselected, and OK then keeps the value as it was.
        ComboBoxColumns.SelectedItem = _properties.Columns
        ComboBoxNumbering.SelectedItem = _properties.Numbering
        NumericUpDownSpacing.Value = Clamp(_properties.Spacing, NumericUpDownSpacing)
        NumericUpDownRowSpacing.Value = Clamp(_properties.RowSpacing, NumericUpDownRowSpacing)
        NumericUpDownPaddingLeft.Value = Clamp(_properties.Padding.Left, NumericUpDownPaddingLeft)
        NumericUpDownPaddingRight.Value = Clamp(_properties.Padding.Right, NumericUpDownPaddingRight)
        NumericUpDownPaddingTop.Value = Clamp(_properties.Padding.Top, NumericUpDownPaddingTop)
        NumericUpDownPaddingBottom.Value = Clamp(_properties.Padding.Bottom, NumericUpDownPaddingBottom)
        m_border = _properties.Border
    End Sub

    Public Function UpdatedProperties() As AnswerBank
        Return _properties
    End Function

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        _properties.Visible = CheckBoxVisible.Checked
        _properties.MyFont = m_font
        _properties.MyColor = ButtonColor.BackColor
        _properties.MyBackgroundColor = ButtonBackgroundColor.BackColor
        If ComboBoxColumns.SelectedIndex >= 0 Then _properties.Columns = CStr(ComboBoxColumns.SelectedItem)
        If ComboBoxNumbering.SelectedIndex >= 0 Then _properties.Numbering = CStr(ComboBoxNumbering.SelectedItem)
        _properties.Spacing = CInt(NumericUpDownSpacing.Value)
        _properties.RowSpacing = CInt(NumericUpDownRowSpacing.Value)
        _properties.Padding.Left = CInt(NumericUpDownPaddingLeft.Value)
        _properties.Padding.Right = CInt(NumericUpDownPaddingRight.Value)
        _properties.Padding.Top = CInt(NumericUpDownPaddingTop.Value)
        _properties.Padding.Bottom = CInt(NumericUpDownPaddingBottom.Value)
        _properties.Border = m_border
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
    ''' Each color button's face shows the chosen color; OK copies it from there.
    ''' </summary>
    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click, ButtonBackgroundColor.Click
        Dim button As Button = DirectCast(sender, Button)
        Using dialog As New ColorDialog
            dialog.Color = button.BackColor
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                button.BackColor = dialog.Color
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The border dialog edits its own copy; it reaches the bank only when this dialog is closed
    ''' with OK as well.
    ''' </summary>
    Private Sub ButtonBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBorder.Click
        Using dialog As New FormEditBorder
            dialog.LoadProperties(m_border)
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                m_border = dialog.UpdatedProperties()
            End If
        End Using
    End Sub

    Private Shared Function Clamp(ByVal value As Integer, ByVal upDown As NumericUpDown) As Decimal
        Return System.Math.Min(System.Math.Max(CDec(value), upDown.Minimum), upDown.Maximum)
    End Function

    ''' <summary>
    ''' For example "Arial, 10 pt".
    ''' </summary>
    Private Shared Function DescribeFont(ByVal font As Font) As String
        If font Is Nothing Then Return String.Empty
        Return font.Name & ", " & font.SizeInPoints & " pt"
    End Function

End Class
End Namespace
