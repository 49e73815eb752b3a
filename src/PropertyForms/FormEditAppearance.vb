Imports ZallaLor.MathResourceStudio.Properties.Common

Namespace PropertyForms
''' <summary>
''' Edits a copy of an exercise set's appearance, and the set's exercises per row with it.
''' UpdatedProperties and AcquireExercisesPerRow return the values changed by OK; after Cancel
''' they are returned as they were loaded.
''' </summary>
Public Class FormEditAppearance

    Private _properties As AppearanceProperties
    Private _exercisesPerRow As String
    Private m_font As Font
    Private m_border As BorderProperties

    ''' <summary>
    ''' AppearanceProperties.Clone shares Padding and Border with the caller's object, so both
    ''' are cloned here as well; otherwise a cancelled edit would still change the set.
    ''' </summary>
    Public Sub LoadProperties(ByVal properties As AppearanceProperties, ByVal exercisesPerRow As String)
        If properties Is Nothing Then Throw New ArgumentNullException("properties")
        _properties = DirectCast(properties.Clone(), AppearanceProperties)
        _properties.Padding = DirectCast(properties.Padding.Clone(), PaddingProperties)
        _properties.Border = DirectCast(properties.Border.Clone(), BorderProperties)
        _exercisesPerRow = exercisesPerRow

        ' A value not in the list ("Auto", "1" to "10") leaves it unselected, and OK then keeps
        ' the value as it was.
        ComboBoxExercisesPerRow.SelectedItem = exercisesPerRow
        NumericUpDownRowSpacing.Value = Clamp(_properties.RowSpacing, NumericUpDownRowSpacing)
        m_font = _properties.MyFont
        LabelFontSample.Text = DescribeFont(m_font)
        ButtonColor.BackColor = _properties.MyColor
        ButtonBackgroundColor.BackColor = _properties.MyBackgroundColor
        ButtonKeyColor.BackColor = _properties.MyKeyColor
        NumericUpDownPaddingLeft.Value = Clamp(_properties.Padding.Left, NumericUpDownPaddingLeft)
        NumericUpDownPaddingRight.Value = Clamp(_properties.Padding.Right, NumericUpDownPaddingRight)
        NumericUpDownPaddingTop.Value = Clamp(_properties.Padding.Top, NumericUpDownPaddingTop)
        NumericUpDownPaddingBottom.Value = Clamp(_properties.Padding.Bottom, NumericUpDownPaddingBottom)
        m_border = _properties.Border
    End Sub

    Public Function UpdatedProperties() As AppearanceProperties
        Return _properties
    End Function

    Public Function AcquireExercisesPerRow() As String
        Return _exercisesPerRow
    End Function

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        If ComboBoxExercisesPerRow.SelectedIndex >= 0 Then _exercisesPerRow = CStr(ComboBoxExercisesPerRow.SelectedItem)
        _properties.RowSpacing = CInt(NumericUpDownRowSpacing.Value)
        _properties.MyFont = m_font
        _properties.MyColor = ButtonColor.BackColor
        _properties.MyBackgroundColor = ButtonBackgroundColor.BackColor
        _properties.MyKeyColor = ButtonKeyColor.BackColor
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
    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click, ButtonBackgroundColor.Click, ButtonKeyColor.Click
        Dim button As Button = DirectCast(sender, Button)
        Using dialog As New ColorDialog
            dialog.Color = button.BackColor
            If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                button.BackColor = dialog.Color
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The border dialog edits its own copy; it reaches the set only when this dialog is closed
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
    ''' For example "Arial, 12 pt".
    ''' </summary>
    Private Shared Function DescribeFont(ByVal font As Font) As String
        If font Is Nothing Then Return String.Empty
        Return font.Name & ", " & font.SizeInPoints & " pt"
    End Function

End Class
End Namespace
