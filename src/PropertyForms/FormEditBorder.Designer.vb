Namespace PropertyForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditBorder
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
        Me.GroupBoxSides = New System.Windows.Forms.GroupBox
        Me.CheckBoxLeft = New System.Windows.Forms.CheckBox
        Me.CheckBoxRight = New System.Windows.Forms.CheckBox
        Me.CheckBoxTop = New System.Windows.Forms.CheckBox
        Me.CheckBoxBottom = New System.Windows.Forms.CheckBox
        Me.LabelColor = New System.Windows.Forms.Label
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.LabelWidth = New System.Windows.Forms.Label
        Me.NumericUpDownWidth = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxRounded = New System.Windows.Forms.CheckBox
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxSides.SuspendLayout()
        CType(Me.NumericUpDownWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBoxSides
        '
        Me.GroupBoxSides.Controls.Add(Me.CheckBoxLeft)
        Me.GroupBoxSides.Controls.Add(Me.CheckBoxRight)
        Me.GroupBoxSides.Controls.Add(Me.CheckBoxTop)
        Me.GroupBoxSides.Controls.Add(Me.CheckBoxBottom)
        Me.GroupBoxSides.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxSides.Name = "GroupBoxSides"
        Me.GroupBoxSides.Size = New System.Drawing.Size(240, 72)
        Me.GroupBoxSides.TabIndex = 0
        Me.GroupBoxSides.TabStop = False
        Me.GroupBoxSides.Text = "Sides"
        '
        'CheckBoxLeft
        '
        Me.CheckBoxLeft.AutoSize = True
        Me.CheckBoxLeft.Location = New System.Drawing.Point(12, 20)
        Me.CheckBoxLeft.Name = "CheckBoxLeft"
        Me.CheckBoxLeft.TabIndex = 0
        Me.CheckBoxLeft.Text = "Left"
        Me.CheckBoxLeft.UseVisualStyleBackColor = True
        '
        'CheckBoxRight
        '
        Me.CheckBoxRight.AutoSize = True
        Me.CheckBoxRight.Location = New System.Drawing.Point(12, 44)
        Me.CheckBoxRight.Name = "CheckBoxRight"
        Me.CheckBoxRight.TabIndex = 1
        Me.CheckBoxRight.Text = "Right"
        Me.CheckBoxRight.UseVisualStyleBackColor = True
        '
        'CheckBoxTop
        '
        Me.CheckBoxTop.AutoSize = True
        Me.CheckBoxTop.Location = New System.Drawing.Point(120, 20)
        Me.CheckBoxTop.Name = "CheckBoxTop"
        Me.CheckBoxTop.TabIndex = 2
        Me.CheckBoxTop.Text = "Top"
        Me.CheckBoxTop.UseVisualStyleBackColor = True
        '
        'CheckBoxBottom
        '
        Me.CheckBoxBottom.AutoSize = True
        Me.CheckBoxBottom.Location = New System.Drawing.Point(120, 44)
        Me.CheckBoxBottom.Name = "CheckBoxBottom"
        Me.CheckBoxBottom.TabIndex = 3
        Me.CheckBoxBottom.Text = "Bottom"
        Me.CheckBoxBottom.UseVisualStyleBackColor = True
        '
        'LabelColor
        '
        Me.LabelColor.AutoSize = True
        Me.LabelColor.Location = New System.Drawing.Point(12, 97)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.TabIndex = 1
        Me.LabelColor.Text = "Color:"
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(100, 92)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.Size = New System.Drawing.Size(60, 23)
        Me.ButtonColor.TabIndex = 2
        Me.ButtonColor.UseVisualStyleBackColor = False
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(12, 127)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.TabIndex = 3
        Me.LabelWidth.Text = "Width:"
        '
        'NumericUpDownWidth
        '
        Me.NumericUpDownWidth.Location = New System.Drawing.Point(100, 124)
        Me.NumericUpDownWidth.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownWidth.Name = "NumericUpDownWidth"
        Me.NumericUpDownWidth.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownWidth.TabIndex = 4
        '
        'CheckBoxRounded
        '
        Me.CheckBoxRounded.AutoSize = True
        Me.CheckBoxRounded.Location = New System.Drawing.Point(15, 156)
        Me.CheckBoxRounded.Name = "CheckBoxRounded"
        Me.CheckBoxRounded.TabIndex = 5
        Me.CheckBoxRounded.Text = "Rounded corners"
        Me.CheckBoxRounded.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(96, 188)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 6
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(177, 188)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormEditBorder
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(264, 223)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.CheckBoxRounded)
        Me.Controls.Add(Me.NumericUpDownWidth)
        Me.Controls.Add(Me.LabelWidth)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.GroupBoxSides)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditBorder"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Border"
        Me.GroupBoxSides.ResumeLayout(False)
        Me.GroupBoxSides.PerformLayout()
        CType(Me.NumericUpDownWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxSides As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxLeft As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRight As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTop As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBottom As System.Windows.Forms.CheckBox
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxRounded As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
