Namespace PropertyForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditAnswerBank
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxVisible = New System.Windows.Forms.CheckBox
        Me.LabelFont = New System.Windows.Forms.Label
        Me.LabelFontSample = New System.Windows.Forms.Label
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.LabelColor = New System.Windows.Forms.Label
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.LabelBackgroundColor = New System.Windows.Forms.Label
        Me.ButtonBackgroundColor = New System.Windows.Forms.Button
        Me.LabelColumns = New System.Windows.Forms.Label
        Me.ComboBoxColumns = New System.Windows.Forms.ComboBox
        Me.LabelNumbering = New System.Windows.Forms.Label
        Me.ComboBoxNumbering = New System.Windows.Forms.ComboBox
        Me.LabelSpacing = New System.Windows.Forms.Label
        Me.NumericUpDownSpacing = New System.Windows.Forms.NumericUpDown
        Me.LabelRowSpacing = New System.Windows.Forms.Label
        Me.NumericUpDownRowSpacing = New System.Windows.Forms.NumericUpDown
        Me.GroupBoxPadding = New System.Windows.Forms.GroupBox
        Me.LabelPaddingLeft = New System.Windows.Forms.Label
        Me.NumericUpDownPaddingLeft = New System.Windows.Forms.NumericUpDown
        Me.LabelPaddingRight = New System.Windows.Forms.Label
        Me.NumericUpDownPaddingRight = New System.Windows.Forms.NumericUpDown
        Me.LabelPaddingTop = New System.Windows.Forms.Label
        Me.NumericUpDownPaddingTop = New System.Windows.Forms.NumericUpDown
        Me.LabelPaddingBottom = New System.Windows.Forms.Label
        Me.NumericUpDownPaddingBottom = New System.Windows.Forms.NumericUpDown
        Me.ButtonBorder = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownRowSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPaddingLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPaddingRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPaddingTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPaddingBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxPadding.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxVisible
        '
        Me.CheckBoxVisible.AutoSize = True
        Me.CheckBoxVisible.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxVisible.Text = "Show the answer bank"
        Me.CheckBoxVisible.UseVisualStyleBackColor = True
        Me.CheckBoxVisible.Name = "CheckBoxVisible"
        Me.CheckBoxVisible.TabIndex = 0
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.Location = New System.Drawing.Point(12, 44)
        Me.LabelFont.Text = "Font:"
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.TabIndex = 1
        '
        'LabelFontSample
        '
        Me.LabelFontSample.Location = New System.Drawing.Point(110, 44)
        Me.LabelFontSample.Size = New System.Drawing.Size(180, 16)
        Me.LabelFontSample.Name = "LabelFontSample"
        Me.LabelFontSample.TabIndex = 2
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(297, 39)
        Me.ButtonFont.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFont.Text = "Font..."
        Me.ButtonFont.UseVisualStyleBackColor = True
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.TabIndex = 3
        '
        'LabelColor
        '
        Me.LabelColor.AutoSize = True
        Me.LabelColor.Location = New System.Drawing.Point(12, 76)
        Me.LabelColor.Text = "Color:"
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.TabIndex = 4
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(110, 71)
        Me.ButtonColor.Size = New System.Drawing.Size(60, 23)
        Me.ButtonColor.UseVisualStyleBackColor = False
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.TabIndex = 5
        '
        'LabelBackgroundColor
        '
        Me.LabelBackgroundColor.AutoSize = True
        Me.LabelBackgroundColor.Location = New System.Drawing.Point(200, 76)
        Me.LabelBackgroundColor.Text = "Background:"
        Me.LabelBackgroundColor.Name = "LabelBackgroundColor"
        Me.LabelBackgroundColor.TabIndex = 6
        '
        'ButtonBackgroundColor
        '
        Me.ButtonBackgroundColor.Location = New System.Drawing.Point(312, 71)
        Me.ButtonBackgroundColor.Size = New System.Drawing.Size(60, 23)
        Me.ButtonBackgroundColor.UseVisualStyleBackColor = False
        Me.ButtonBackgroundColor.Name = "ButtonBackgroundColor"
        Me.ButtonBackgroundColor.TabIndex = 7
        '
        'LabelColumns
        '
        Me.LabelColumns.AutoSize = True
        Me.LabelColumns.Location = New System.Drawing.Point(12, 108)
        Me.LabelColumns.Text = "Columns:"
        Me.LabelColumns.Name = "LabelColumns"
        Me.LabelColumns.TabIndex = 8
        '
        'ComboBoxColumns
        '
        Me.ComboBoxColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColumns.Items.AddRange(New Object() {"Auto", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.ComboBoxColumns.Location = New System.Drawing.Point(110, 105)
        Me.ComboBoxColumns.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxColumns.Name = "ComboBoxColumns"
        Me.ComboBoxColumns.TabIndex = 9
        '
        'LabelNumbering
        '
        Me.LabelNumbering.AutoSize = True
        Me.LabelNumbering.Location = New System.Drawing.Point(12, 138)
        Me.LabelNumbering.Text = "Numbering:"
        Me.LabelNumbering.Name = "LabelNumbering"
        Me.LabelNumbering.TabIndex = 10
        '
        'ComboBoxNumbering
        '
        Me.ComboBoxNumbering.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNumbering.Items.AddRange(New Object() {"None", "Numeric", "Uppercase Alphabetic", "Lowercase Alphabetic"})
        Me.ComboBoxNumbering.Location = New System.Drawing.Point(110, 135)
        Me.ComboBoxNumbering.Size = New System.Drawing.Size(160, 21)
        Me.ComboBoxNumbering.Name = "ComboBoxNumbering"
        Me.ComboBoxNumbering.TabIndex = 11
        '
        'LabelSpacing
        '
        Me.LabelSpacing.AutoSize = True
        Me.LabelSpacing.Location = New System.Drawing.Point(12, 170)
        Me.LabelSpacing.Text = "Spacing:"
        Me.LabelSpacing.Name = "LabelSpacing"
        Me.LabelSpacing.TabIndex = 12
        '
        'NumericUpDownSpacing
        '
        Me.NumericUpDownSpacing.Location = New System.Drawing.Point(110, 167)
        Me.NumericUpDownSpacing.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.NumericUpDownSpacing.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownSpacing.Name = "NumericUpDownSpacing"
        Me.NumericUpDownSpacing.TabIndex = 13
        '
        'LabelRowSpacing
        '
        Me.LabelRowSpacing.AutoSize = True
        Me.LabelRowSpacing.Location = New System.Drawing.Point(200, 170)
        Me.LabelRowSpacing.Text = "Row spacing:"
        Me.LabelRowSpacing.Name = "LabelRowSpacing"
        Me.LabelRowSpacing.TabIndex = 14
        '
        'NumericUpDownRowSpacing
        '
        Me.NumericUpDownRowSpacing.Location = New System.Drawing.Point(312, 167)
        Me.NumericUpDownRowSpacing.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.NumericUpDownRowSpacing.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownRowSpacing.Name = "NumericUpDownRowSpacing"
        Me.NumericUpDownRowSpacing.TabIndex = 15
        '
        'GroupBoxPadding
        '
        Me.GroupBoxPadding.Controls.Add(Me.LabelPaddingLeft)
        Me.GroupBoxPadding.Controls.Add(Me.NumericUpDownPaddingLeft)
        Me.GroupBoxPadding.Controls.Add(Me.LabelPaddingRight)
        Me.GroupBoxPadding.Controls.Add(Me.NumericUpDownPaddingRight)
        Me.GroupBoxPadding.Controls.Add(Me.LabelPaddingTop)
        Me.GroupBoxPadding.Controls.Add(Me.NumericUpDownPaddingTop)
        Me.GroupBoxPadding.Controls.Add(Me.LabelPaddingBottom)
        Me.GroupBoxPadding.Controls.Add(Me.NumericUpDownPaddingBottom)
        Me.GroupBoxPadding.Location = New System.Drawing.Point(12, 200)
        Me.GroupBoxPadding.Size = New System.Drawing.Size(360, 76)
        Me.GroupBoxPadding.TabStop = False
        Me.GroupBoxPadding.Text = "Padding"
        Me.GroupBoxPadding.Name = "GroupBoxPadding"
        Me.GroupBoxPadding.TabIndex = 16
        '
        'LabelPaddingLeft
        '
        Me.LabelPaddingLeft.AutoSize = True
        Me.LabelPaddingLeft.Location = New System.Drawing.Point(12, 22)
        Me.LabelPaddingLeft.Text = "Left:"
        Me.LabelPaddingLeft.Name = "LabelPaddingLeft"
        Me.LabelPaddingLeft.TabIndex = 0
        '
        'NumericUpDownPaddingLeft
        '
        Me.NumericUpDownPaddingLeft.Location = New System.Drawing.Point(98, 20)
        Me.NumericUpDownPaddingLeft.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownPaddingLeft.Name = "NumericUpDownPaddingLeft"
        Me.NumericUpDownPaddingLeft.TabIndex = 1
        '
        'LabelPaddingRight
        '
        Me.LabelPaddingRight.AutoSize = True
        Me.LabelPaddingRight.Location = New System.Drawing.Point(188, 22)
        Me.LabelPaddingRight.Text = "Right:"
        Me.LabelPaddingRight.Name = "LabelPaddingRight"
        Me.LabelPaddingRight.TabIndex = 2
        '
        'NumericUpDownPaddingRight
        '
        Me.NumericUpDownPaddingRight.Location = New System.Drawing.Point(288, 20)
        Me.NumericUpDownPaddingRight.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownPaddingRight.Name = "NumericUpDownPaddingRight"
        Me.NumericUpDownPaddingRight.TabIndex = 3
        '
        'LabelPaddingTop
        '
        Me.LabelPaddingTop.AutoSize = True
        Me.LabelPaddingTop.Location = New System.Drawing.Point(12, 48)
        Me.LabelPaddingTop.Text = "Top:"
        Me.LabelPaddingTop.Name = "LabelPaddingTop"
        Me.LabelPaddingTop.TabIndex = 4
        '
        'NumericUpDownPaddingTop
        '
        Me.NumericUpDownPaddingTop.Location = New System.Drawing.Point(98, 46)
        Me.NumericUpDownPaddingTop.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownPaddingTop.Name = "NumericUpDownPaddingTop"
        Me.NumericUpDownPaddingTop.TabIndex = 5
        '
        'LabelPaddingBottom
        '
        Me.LabelPaddingBottom.AutoSize = True
        Me.LabelPaddingBottom.Location = New System.Drawing.Point(188, 48)
        Me.LabelPaddingBottom.Text = "Bottom:"
        Me.LabelPaddingBottom.Name = "LabelPaddingBottom"
        Me.LabelPaddingBottom.TabIndex = 6
        '
        'NumericUpDownPaddingBottom
        '
        Me.NumericUpDownPaddingBottom.Location = New System.Drawing.Point(288, 46)
        Me.NumericUpDownPaddingBottom.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownPaddingBottom.Name = "NumericUpDownPaddingBottom"
        Me.NumericUpDownPaddingBottom.TabIndex = 7
        '
        'ButtonBorder
        '
        Me.ButtonBorder.Location = New System.Drawing.Point(12, 288)
        Me.ButtonBorder.Size = New System.Drawing.Size(75, 23)
        Me.ButtonBorder.Text = "Border..."
        Me.ButtonBorder.UseVisualStyleBackColor = True
        Me.ButtonBorder.Name = "ButtonBorder"
        Me.ButtonBorder.TabIndex = 17
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(216, 324)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabIndex = 18
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(297, 324)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 19
        '
        'FormEditAnswerBank
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(384, 359)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonBorder)
        Me.Controls.Add(Me.GroupBoxPadding)
        Me.Controls.Add(Me.NumericUpDownRowSpacing)
        Me.Controls.Add(Me.LabelRowSpacing)
        Me.Controls.Add(Me.NumericUpDownSpacing)
        Me.Controls.Add(Me.LabelSpacing)
        Me.Controls.Add(Me.ComboBoxNumbering)
        Me.Controls.Add(Me.LabelNumbering)
        Me.Controls.Add(Me.ComboBoxColumns)
        Me.Controls.Add(Me.LabelColumns)
        Me.Controls.Add(Me.ButtonBackgroundColor)
        Me.Controls.Add(Me.LabelBackgroundColor)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.LabelFontSample)
        Me.Controls.Add(Me.LabelFont)
        Me.Controls.Add(Me.CheckBoxVisible)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditAnswerBank"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Answer Bank"
        Me.GroupBoxPadding.ResumeLayout(False)
        Me.GroupBoxPadding.PerformLayout()
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownRowSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPaddingLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPaddingRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPaddingTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPaddingBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxVisible As System.Windows.Forms.CheckBox
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents LabelFontSample As System.Windows.Forms.Label
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents LabelBackgroundColor As System.Windows.Forms.Label
    Friend WithEvents ButtonBackgroundColor As System.Windows.Forms.Button
    Friend WithEvents LabelColumns As System.Windows.Forms.Label
    Friend WithEvents ComboBoxColumns As System.Windows.Forms.ComboBox
    Friend WithEvents LabelNumbering As System.Windows.Forms.Label
    Friend WithEvents ComboBoxNumbering As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSpacing As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelRowSpacing As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownRowSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBoxPadding As System.Windows.Forms.GroupBox
    Friend WithEvents LabelPaddingLeft As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPaddingLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPaddingRight As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPaddingRight As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPaddingTop As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPaddingTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPaddingBottom As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPaddingBottom As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonBorder As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
