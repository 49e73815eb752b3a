Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomTextSelector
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
        Me.LabelEntries = New System.Windows.Forms.Label
        Me.ListBoxEntries = New System.Windows.Forms.ListBox
        Me.LabelSelection = New System.Windows.Forms.Label
        Me.txtSelection = New System.Windows.Forms.TextBox
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelEntries
        '
        Me.LabelEntries.AutoSize = True
        Me.LabelEntries.Location = New System.Drawing.Point(12, 9)
        Me.LabelEntries.Text = "Custom text:"
        Me.LabelEntries.Name = "LabelEntries"
        Me.LabelEntries.TabIndex = 0
        '
        'ListBoxEntries
        '
        Me.ListBoxEntries.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ListBoxEntries.HorizontalScrollbar = True
        Me.ListBoxEntries.IntegralHeight = False
        Me.ListBoxEntries.Location = New System.Drawing.Point(12, 27)
        Me.ListBoxEntries.Size = New System.Drawing.Size(460, 220)
        Me.ListBoxEntries.Name = "ListBoxEntries"
        Me.ListBoxEntries.TabIndex = 1
        '
        'LabelSelection
        '
        Me.LabelSelection.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.LabelSelection.AutoSize = True
        Me.LabelSelection.Location = New System.Drawing.Point(12, 257)
        Me.LabelSelection.Text = "Text:"
        Me.LabelSelection.Name = "LabelSelection"
        Me.LabelSelection.TabIndex = 2
        '
        'txtSelection
        '
        Me.txtSelection.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtSelection.Location = New System.Drawing.Point(12, 275)
        Me.txtSelection.Multiline = True
        Me.txtSelection.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSelection.Size = New System.Drawing.Size(460, 60)
        Me.txtSelection.Name = "txtSelection"
        Me.txtSelection.TabIndex = 3
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(316, 347)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabIndex = 4
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(397, 347)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 5
        '
        'CustomTextSelector
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(484, 382)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.txtSelection)
        Me.Controls.Add(Me.LabelSelection)
        Me.Controls.Add(Me.ListBoxEntries)
        Me.Controls.Add(Me.LabelEntries)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 300)
        Me.Name = "CustomTextSelector"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Text"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelEntries As System.Windows.Forms.Label
    Friend WithEvents ListBoxEntries As System.Windows.Forms.ListBox
    Friend WithEvents LabelSelection As System.Windows.Forms.Label
    Friend WithEvents txtSelection As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
