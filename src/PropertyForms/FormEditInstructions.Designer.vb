Namespace PropertyForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditInstructions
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
        Me.LabelText = New System.Windows.Forms.Label
        Me.TextBoxText = New System.Windows.Forms.TextBox
        Me.LabelFont = New System.Windows.Forms.Label
        Me.LabelFontSample = New System.Windows.Forms.Label
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.LabelColor = New System.Windows.Forms.Label
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.LabelSpacing = New System.Windows.Forms.Label
        Me.NumericUpDownSpacing = New System.Windows.Forms.NumericUpDown
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBoxVisible
        '
        Me.CheckBoxVisible.AutoSize = True
        Me.CheckBoxVisible.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxVisible.Name = "CheckBoxVisible"
        Me.CheckBoxVisible.TabIndex = 0
        Me.CheckBoxVisible.Text = "Show the instructions"
        Me.CheckBoxVisible.UseVisualStyleBackColor = True
        '
        'LabelText
        '
        Me.LabelText.AutoSize = True
        Me.LabelText.Location = New System.Drawing.Point(12, 40)
        Me.LabelText.Name = "LabelText"
        Me.LabelText.TabIndex = 1
        Me.LabelText.Text = "Text:"
        '
        'TextBoxText
        '
        Me.TextBoxText.AcceptsReturn = True
        Me.TextBoxText.Location = New System.Drawing.Point(12, 58)
        Me.TextBoxText.MaxLength = 2000
        Me.TextBoxText.Multiline = True
        Me.TextBoxText.Name = "TextBoxText"
        Me.TextBoxText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxText.Size = New System.Drawing.Size(360, 80)
        Me.TextBoxText.TabIndex = 2
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.Location = New System.Drawing.Point(12, 153)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.TabIndex = 3
        Me.LabelFont.Text = "Font:"
        '
        'LabelFontSample
        '
        Me.LabelFontSample.Location = New System.Drawing.Point(100, 153)
        Me.LabelFontSample.Name = "LabelFontSample"
        Me.LabelFontSample.Size = New System.Drawing.Size(190, 16)
        Me.LabelFontSample.TabIndex = 4
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(297, 148)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFont.TabIndex = 5
        Me.ButtonFont.Text = "Font..."
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'LabelColor
        '
        Me.LabelColor.AutoSize = True
        Me.LabelColor.Location = New System.Drawing.Point(12, 185)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.TabIndex = 6
        Me.LabelColor.Text = "Color:"
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(100, 180)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.Size = New System.Drawing.Size(60, 23)
        Me.ButtonColor.TabIndex = 7
        Me.ButtonColor.UseVisualStyleBackColor = False
        '
        'LabelSpacing
        '
        Me.LabelSpacing.AutoSize = True
        Me.LabelSpacing.Location = New System.Drawing.Point(12, 215)
        Me.LabelSpacing.Name = "LabelSpacing"
        Me.LabelSpacing.TabIndex = 8
        Me.LabelSpacing.Text = "Spacing:"
        '
        'NumericUpDownSpacing
        '
        Me.NumericUpDownSpacing.Location = New System.Drawing.Point(100, 212)
        Me.NumericUpDownSpacing.Name = "NumericUpDownSpacing"
        Me.NumericUpDownSpacing.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownSpacing.TabIndex = 9
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(216, 248)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 10
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(297, 248)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormEditInstructions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(384, 283)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.NumericUpDownSpacing)
        Me.Controls.Add(Me.LabelSpacing)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.LabelFontSample)
        Me.Controls.Add(Me.LabelFont)
        Me.Controls.Add(Me.TextBoxText)
        Me.Controls.Add(Me.LabelText)
        Me.Controls.Add(Me.CheckBoxVisible)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditInstructions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Instructions"
        CType(Me.NumericUpDownSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxVisible As System.Windows.Forms.CheckBox
    Friend WithEvents LabelText As System.Windows.Forms.Label
    Friend WithEvents TextBoxText As System.Windows.Forms.TextBox
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents LabelFontSample As System.Windows.Forms.Label
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents LabelSpacing As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
