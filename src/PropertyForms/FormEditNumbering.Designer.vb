Namespace PropertyForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditNumbering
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
        Me.GroupBoxDirection = New System.Windows.Forms.GroupBox
        Me.RadioButtonByRow = New System.Windows.Forms.RadioButton
        Me.RadioButtonByColumn = New System.Windows.Forms.RadioButton
        Me.LabelFont = New System.Windows.Forms.Label
        Me.LabelFontSample = New System.Windows.Forms.Label
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.LabelColor = New System.Windows.Forms.Label
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxDirection
        '
        Me.GroupBoxDirection.Controls.Add(Me.RadioButtonByRow)
        Me.GroupBoxDirection.Controls.Add(Me.RadioButtonByColumn)
        Me.GroupBoxDirection.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxDirection.Name = "GroupBoxDirection"
        Me.GroupBoxDirection.Size = New System.Drawing.Size(300, 48)
        Me.GroupBoxDirection.TabIndex = 0
        Me.GroupBoxDirection.TabStop = False
        Me.GroupBoxDirection.Text = "Direction"
        '
        'RadioButtonByRow
        '
        Me.RadioButtonByRow.AutoSize = True
        Me.RadioButtonByRow.Location = New System.Drawing.Point(12, 20)
        Me.RadioButtonByRow.Name = "RadioButtonByRow"
        Me.RadioButtonByRow.TabIndex = 0
        Me.RadioButtonByRow.TabStop = True
        Me.RadioButtonByRow.Text = "By row"
        Me.RadioButtonByRow.UseVisualStyleBackColor = True
        '
        'RadioButtonByColumn
        '
        Me.RadioButtonByColumn.AutoSize = True
        Me.RadioButtonByColumn.Location = New System.Drawing.Point(150, 20)
        Me.RadioButtonByColumn.Name = "RadioButtonByColumn"
        Me.RadioButtonByColumn.TabIndex = 1
        Me.RadioButtonByColumn.Text = "By column"
        Me.RadioButtonByColumn.UseVisualStyleBackColor = True
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.Location = New System.Drawing.Point(12, 75)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.TabIndex = 3
        Me.LabelFont.Text = "Font:"
        '
        'LabelFontSample
        '
        Me.LabelFontSample.Location = New System.Drawing.Point(100, 75)
        Me.LabelFontSample.Name = "LabelFontSample"
        Me.LabelFontSample.Size = New System.Drawing.Size(130, 16)
        Me.LabelFontSample.TabIndex = 4
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(237, 70)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFont.TabIndex = 5
        Me.ButtonFont.Text = "Font..."
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'LabelColor
        '
        Me.LabelColor.AutoSize = True
        Me.LabelColor.Location = New System.Drawing.Point(12, 107)
        Me.LabelColor.Name = "LabelColor"
        Me.LabelColor.TabIndex = 6
        Me.LabelColor.Text = "Color:"
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(100, 102)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.Size = New System.Drawing.Size(60, 23)
        Me.ButtonColor.TabIndex = 7
        Me.ButtonColor.UseVisualStyleBackColor = False
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(156, 140)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 8
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(237, 140)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormEditNumbering
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(324, 175)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonColor)
        Me.Controls.Add(Me.LabelColor)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.LabelFontSample)
        Me.Controls.Add(Me.LabelFont)
        Me.Controls.Add(Me.GroupBoxDirection)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditNumbering"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Numbering"
        Me.GroupBoxDirection.ResumeLayout(False)
        Me.GroupBoxDirection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxDirection As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonByRow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonByColumn As System.Windows.Forms.RadioButton
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents LabelFontSample As System.Windows.Forms.Label
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
