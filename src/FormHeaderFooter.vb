''' <summary>
''' Edits a document's header or footer: whether it shows and from which page, its three fields
''' (left, centre, right), font and colour, and the line. Set HeaderProperties or FooterProperties
''' before showing the dialog; OK writes the changes into that same object.
''' </summary>
Public Class FormHeaderFooter

    ''' <summary>
    ''' The dialog edits whichever of these two objects is set, and the header object wins when both
    ''' are set (see EditedProperties).
    ''' </summary>
    Private _headerProperties As MyDocument.MyHeaderProperties
    Private _footerProperties As MyDocument.MyFooterProperties
    ''' <summary>
    ''' Holds the font chosen in the dialog. ButtonFont_Click changes only this field, and the
    ''' edited object receives it only when OK is clicked.
    ''' </summary>
    Private m_fieldsFont As Font

    Public Property HeaderProperties() As MyDocument.MyHeaderProperties
        Get
            Return _headerProperties
        End Get
        Set(ByVal value As MyDocument.MyHeaderProperties)
            _headerProperties = value
        End Set
    End Property

    Public Property FooterProperties() As MyDocument.MyFooterProperties
        Get
            Return _footerProperties
        End Get
        Set(ByVal value As MyDocument.MyFooterProperties)
            _footerProperties = value
        End Set
    End Property

    ''' <summary>
    ''' The header and footer property classes have the same members (Visible, StartPage, Fields,
    ''' Line), so one late-bound reference serves both.
    ''' </summary>
    Private ReadOnly Property EditedProperties() As Object
        Get
            ' Checking the header first means that when both objects are set, every read and write
            ' goes to the header and the footer is left untouched.
            If _headerProperties IsNot Nothing Then Return _headerProperties
            Return _footerProperties
        End Get
    End Property

    Private Sub FormHeaderFooter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim edited As Object = EditedProperties
        ' The title uses the same header-first test as EditedProperties, so the caption always
        ' names the object actually being edited.
        If _headerProperties IsNot Nothing Then Me.Text = "Header" Else Me.Text = "Footer"

        CheckBoxVisible.Checked = edited.Visible
        ' Assigning a NumericUpDown value outside Minimum..Maximum throws, so the stored page is
        ' clamped first. For example, with Minimum 1, a StartPage of 0 shows as 1.
        NumericUpDownStartPage.Value = System.Math.Max(NumericUpDownStartPage.Minimum, System.Math.Min(NumericUpDownStartPage.Maximum, CDec(edited.StartPage)))

        TextBoxField1.Text = edited.Fields.Field1
        TextBoxField2.Text = edited.Fields.Field2
        TextBoxField3.Text = edited.Fields.Field3
        ' The combo box lists the enumeration names in value order, so a list position maps
        ' straight back to an enumeration value on OK.
        FillEnumerationList(ComboBoxPageNumberField, GetType(Enums.PageNumberFieldEnumeration), edited.Fields.PageNumberField)
        m_fieldsFont = edited.Fields.MyFont
        ShowFontName()
        PanelColor.BackColor = edited.Fields.MyColor

        CheckBoxLine.Checked = edited.Line.Visible
        FillEnumerationList(ComboBoxLineWidth, GetType(Enums.LineWidthEnumeration), edited.Line.LineWidth)
        PanelLineColor.BackColor = edited.Line.MyColor
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Nothing is written before this point, so closing the dialog any other way leaves the
        ' edited object unchanged. The colours are read back from the swatch panels' BackColor.
        Dim edited As Object = EditedProperties
        edited.Visible = CheckBoxVisible.Checked
        edited.StartPage = CInt(NumericUpDownStartPage.Value)

        edited.Fields.Field1 = TextBoxField1.Text
        edited.Fields.Field2 = TextBoxField2.Text
        edited.Fields.Field3 = TextBoxField3.Text
        ' SelectedIndex picks the value at the same position in Enum.GetValues that
        ' FillEnumerationList used to fill the list. FillEnumerationList never leaves a non-empty
        ' list at -1.
        edited.Fields.PageNumberField = [Enum].GetValues(GetType(Enums.PageNumberFieldEnumeration)).GetValue(ComboBoxPageNumberField.SelectedIndex)
        edited.Fields.MyFont = m_fieldsFont
        edited.Fields.MyColor = PanelColor.BackColor

        edited.Line.Visible = CheckBoxLine.Checked
        edited.Line.LineWidth = [Enum].GetValues(GetType(Enums.LineWidthEnumeration)).GetValue(ComboBoxLineWidth.SelectedIndex)
        edited.Line.MyColor = PanelLineColor.BackColor

        ' Setting DialogResult on a modal form closes it and returns OK to the caller that showed
        ' it.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ButtonFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonFont.Click
        Using fontPicker As New FontDialog
            ' The picker opens on the current font if there is one; otherwise it keeps the
            ' FontDialog default.
            If m_fieldsFont IsNot Nothing Then fontPicker.Font = m_fieldsFont
            If fontPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                m_fieldsFont = fontPicker.Font
                ShowFontName()
            End If
        End Using
    End Sub

    Private Sub ButtonColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonColor.Click
        PickColor(PanelColor)
    End Sub

    Private Sub ButtonLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonLineColor.Click
        PickColor(PanelLineColor)
    End Sub

    ''' <summary>
    ''' The colour is shown as the back colour of the swatch panel, and read from there on OK.
    ''' </summary>
    Private Sub PickColor(ByVal swatch As Panel)
        Using colorPicker As New ColorDialog
            ' Custom colours are shared through GlobalSettings across both swatches. They are
            ' saved back only when a colour is accepted.
            colorPicker.CustomColors = GlobalSettings.CustomColors
            colorPicker.Color = swatch.BackColor
            If colorPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                swatch.BackColor = colorPicker.Color
                GlobalSettings.CustomColors = colorPicker.CustomColors
            End If
        End Using
    End Sub

    Private Sub ShowFontName()
        If m_fieldsFont Is Nothing Then
            LabelFontName.Text = String.Empty
        Else
            ' For example, a 12-point Arial font shows as "Arial, 12 pt", with the size formatted
            ' for the current culture.
            LabelFontName.Text = m_fieldsFont.Name & ", " & m_fieldsFont.SizeInPoints.ToString(Globalization.CultureInfo.CurrentCulture) & " pt"
        End If
    End Sub

    ''' <summary>
    ''' Lists the names of an enumeration in value order and selects the current value.
    ''' </summary>
    Private Shared Sub FillEnumerationList(ByVal list As ComboBox, ByVal enumerationType As Type, ByVal currentValue As Object)
        Dim values As Array = [Enum].GetValues(enumerationType)
        list.Items.Clear()
        For Each value As Object In values
            list.Items.Add(value.ToString())
        Next
        ' Array.IndexOf returns -1 when currentValue is not found among the values, and Max turns
        ' that into 0, which selects the first name.
        list.SelectedIndex = System.Math.Max(0, Array.IndexOf(values, currentValue))
    End Sub

End Class
