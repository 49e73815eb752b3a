<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHeaderFooter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' The layout is set here in code; the form has no resource file.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxVisible = New System.Windows.Forms.CheckBox
        Me.LabelStartPage = New System.Windows.Forms.Label
        Me.NumericUpDownStartPage = New System.Windows.Forms.NumericUpDown
        Me.GroupBoxFields = New System.Windows.Forms.GroupBox
        Me.LabelField1 = New System.Windows.Forms.Label
        Me.TextBoxField1 = New System.Windows.Forms.TextBox
        Me.LabelField2 = New System.Windows.Forms.Label
        Me.TextBoxField2 = New System.Windows.Forms.TextBox
        Me.LabelField3 = New System.Windows.Forms.Label
        Me.TextBoxField3 = New System.Windows.Forms.TextBox
        Me.LabelCodes = New System.Windows.Forms.Label
        Me.LabelPageNumberField = New System.Windows.Forms.Label
        Me.ComboBoxPageNumberField = New System.Windows.Forms.ComboBox
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.LabelFontName = New System.Windows.Forms.Label
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.PanelColor = New System.Windows.Forms.Panel
        Me.GroupBoxLine = New System.Windows.Forms.GroupBox
        Me.CheckBoxLine = New System.Windows.Forms.CheckBox
        Me.LabelLineWidth = New System.Windows.Forms.Label
        Me.ComboBoxLineWidth = New System.Windows.Forms.ComboBox
        Me.ButtonLineColor = New System.Windows.Forms.Button
        Me.PanelLineColor = New System.Windows.Forms.Panel
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.NumericUpDownStartPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxFields.SuspendLayout()
        Me.GroupBoxLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxVisible
        '
        Me.CheckBoxVisible.AutoSize = True
        Me.CheckBoxVisible.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxVisible.Name = "CheckBoxVisible"
        Me.CheckBoxVisible.Text = "Show on the pages"
        '
        'LabelStartPage
        '
        Me.LabelStartPage.AutoSize = True
        Me.LabelStartPage.Location = New System.Drawing.Point(12, 44)
        Me.LabelStartPage.Name = "LabelStartPage"
        Me.LabelStartPage.Text = "Start on page"
        '
        'NumericUpDownStartPage
        '
        Me.NumericUpDownStartPage.Location = New System.Drawing.Point(130, 42)
        Me.NumericUpDownStartPage.Minimum = New Decimal(1)
        Me.NumericUpDownStartPage.Maximum = New Decimal(999)
        Me.NumericUpDownStartPage.Name = "NumericUpDownStartPage"
        Me.NumericUpDownStartPage.Size = New System.Drawing.Size(60, 20)
        '
        'GroupBoxFields
        '
        Me.GroupBoxFields.Controls.Add(Me.LabelField1)
        Me.GroupBoxFields.Controls.Add(Me.TextBoxField1)
        Me.GroupBoxFields.Controls.Add(Me.LabelField2)
        Me.GroupBoxFields.Controls.Add(Me.TextBoxField2)
        Me.GroupBoxFields.Controls.Add(Me.LabelField3)
        Me.GroupBoxFields.Controls.Add(Me.TextBoxField3)
        Me.GroupBoxFields.Controls.Add(Me.LabelCodes)
        Me.GroupBoxFields.Location = New System.Drawing.Point(12, 74)
        Me.GroupBoxFields.Name = "GroupBoxFields"
        Me.GroupBoxFields.Size = New System.Drawing.Size(430, 140)
        Me.GroupBoxFields.Text = "Fields"
        '
        'LabelField1
        '
        Me.LabelField1.AutoSize = True
        Me.LabelField1.Location = New System.Drawing.Point(10, 25)
        Me.LabelField1.Name = "LabelField1"
        Me.LabelField1.Text = "Left"
        '
        'TextBoxField1
        '
        Me.TextBoxField1.Location = New System.Drawing.Point(80, 22)
        Me.TextBoxField1.MaxLength = 100
        Me.TextBoxField1.Name = "TextBoxField1"
        Me.TextBoxField1.Size = New System.Drawing.Size(335, 20)
        '
        'LabelField2
        '
        Me.LabelField2.AutoSize = True
        Me.LabelField2.Location = New System.Drawing.Point(10, 53)
        Me.LabelField2.Name = "LabelField2"
        Me.LabelField2.Text = "Centre"
        '
        'TextBoxField2
        '
        Me.TextBoxField2.Location = New System.Drawing.Point(80, 50)
        Me.TextBoxField2.MaxLength = 100
        Me.TextBoxField2.Name = "TextBoxField2"
        Me.TextBoxField2.Size = New System.Drawing.Size(335, 20)
        '
        'LabelField3
        '
        Me.LabelField3.AutoSize = True
        Me.LabelField3.Location = New System.Drawing.Point(10, 81)
        Me.LabelField3.Name = "LabelField3"
        Me.LabelField3.Text = "Right"
        '
        'TextBoxField3
        '
        Me.TextBoxField3.Location = New System.Drawing.Point(80, 78)
        Me.TextBoxField3.MaxLength = 100
        Me.TextBoxField3.Name = "TextBoxField3"
        Me.TextBoxField3.Size = New System.Drawing.Size(335, 20)
        '
        'LabelCodes
        '
        Me.LabelCodes.AutoSize = True
        Me.LabelCodes.Location = New System.Drawing.Point(10, 110)
        Me.LabelCodes.Name = "LabelCodes"
        Me.LabelCodes.Text = "<p> page number    <d> short date    <D> long date"
        '
        'LabelPageNumberField
        '
        Me.LabelPageNumberField.AutoSize = True
        Me.LabelPageNumberField.Location = New System.Drawing.Point(12, 227)
        Me.LabelPageNumberField.Name = "LabelPageNumberField"
        Me.LabelPageNumberField.Text = "Page number field"
        '
        'ComboBoxPageNumberField
        '
        Me.ComboBoxPageNumberField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPageNumberField.Location = New System.Drawing.Point(130, 224)
        Me.ComboBoxPageNumberField.Name = "ComboBoxPageNumberField"
        Me.ComboBoxPageNumberField.Size = New System.Drawing.Size(100, 21)
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(12, 256)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(100, 23)
        Me.ButtonFont.Text = "Font..."
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'LabelFontName
        '
        Me.LabelFontName.AutoSize = True
        Me.LabelFontName.Location = New System.Drawing.Point(130, 261)
        Me.LabelFontName.Name = "LabelFontName"
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(12, 286)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.Size = New System.Drawing.Size(100, 23)
        Me.ButtonColor.Text = "Colour..."
        Me.ButtonColor.UseVisualStyleBackColor = True
        '
        'PanelColor
        '
        Me.PanelColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelColor.Location = New System.Drawing.Point(130, 288)
        Me.PanelColor.Name = "PanelColor"
        Me.PanelColor.Size = New System.Drawing.Size(40, 20)
        '
        'GroupBoxLine
        '
        Me.GroupBoxLine.Controls.Add(Me.CheckBoxLine)
        Me.GroupBoxLine.Controls.Add(Me.LabelLineWidth)
        Me.GroupBoxLine.Controls.Add(Me.ComboBoxLineWidth)
        Me.GroupBoxLine.Controls.Add(Me.ButtonLineColor)
        Me.GroupBoxLine.Controls.Add(Me.PanelLineColor)
        Me.GroupBoxLine.Location = New System.Drawing.Point(12, 320)
        Me.GroupBoxLine.Name = "GroupBoxLine"
        Me.GroupBoxLine.Size = New System.Drawing.Size(430, 58)
        Me.GroupBoxLine.Text = "Line"
        '
        'CheckBoxLine
        '
        Me.CheckBoxLine.AutoSize = True
        Me.CheckBoxLine.Location = New System.Drawing.Point(10, 25)
        Me.CheckBoxLine.Name = "CheckBoxLine"
        Me.CheckBoxLine.Text = "Show the line"
        '
        'LabelLineWidth
        '
        Me.LabelLineWidth.AutoSize = True
        Me.LabelLineWidth.Location = New System.Drawing.Point(130, 27)
        Me.LabelLineWidth.Name = "LabelLineWidth"
        Me.LabelLineWidth.Text = "Width"
        '
        'ComboBoxLineWidth
        '
        Me.ComboBoxLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLineWidth.Location = New System.Drawing.Point(175, 23)
        Me.ComboBoxLineWidth.Name = "ComboBoxLineWidth"
        Me.ComboBoxLineWidth.Size = New System.Drawing.Size(70, 21)
        '
        'ButtonLineColor
        '
        Me.ButtonLineColor.Location = New System.Drawing.Point(260, 22)
        Me.ButtonLineColor.Name = "ButtonLineColor"
        Me.ButtonLineColor.Size = New System.Drawing.Size(100, 23)
        Me.ButtonLineColor.Text = "Colour..."
        Me.ButtonLineColor.UseVisualStyleBackColor = True
        '
        'PanelLineColor
        '
        Me.PanelLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLineColor.Location = New System.Drawing.Point(375, 24)
        Me.PanelLineColor.Name = "PanelLineColor"
        Me.PanelLineColor.Size = New System.Drawing.Size(40, 20)
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(286, 392)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(367, 392)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormHeaderFooter
        '
        Me.AcceptButton = Me.ButtonOk
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(454, 427)
        Me.Controls.Add(Me.CheckBoxVisible)
        Me.Controls.Add(Me.LabelStartPage)
        Me.Controls.Add(Me.NumericUpDownStartPage)
        Me.Controls.Add(Me.GroupBoxFields)
        Me.Controls.Add(Me.LabelPageNumberField)
        Me.Controls.Add(Me.ComboBoxPageNumberField)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.LabelFontName)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.PanelColor)
        Me.Controls.Add(Me.GroupBoxLine)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormHeaderFooter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.NumericUpDownStartPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxFields.ResumeLayout(False)
        Me.GroupBoxFields.PerformLayout()
        Me.GroupBoxLine.ResumeLayout(False)
        Me.GroupBoxLine.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxVisible As System.Windows.Forms.CheckBox
    Friend WithEvents LabelStartPage As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownStartPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBoxFields As System.Windows.Forms.GroupBox
    Friend WithEvents LabelField1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxField1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelField2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxField2 As System.Windows.Forms.TextBox
    Friend WithEvents LabelField3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxField3 As System.Windows.Forms.TextBox
    Friend WithEvents LabelCodes As System.Windows.Forms.Label
    Friend WithEvents LabelPageNumberField As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPageNumberField As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents LabelFontName As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents PanelColor As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxLine As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxLine As System.Windows.Forms.CheckBox
    Friend WithEvents LabelLineWidth As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLineWidth As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonLineColor As System.Windows.Forms.Button
    Friend WithEvents PanelLineColor As System.Windows.Forms.Panel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
