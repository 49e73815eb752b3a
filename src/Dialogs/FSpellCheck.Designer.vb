Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSpellCheck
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
        Me.LabelNotInDictionary = New System.Windows.Forms.Label
        Me.TextBoxNotInDictionary = New System.Windows.Forms.TextBox
        Me.LabelChangeTo = New System.Windows.Forms.Label
        Me.TextBoxChangeTo = New System.Windows.Forms.TextBox
        Me.LabelSuggestions = New System.Windows.Forms.Label
        Me.ListBoxSuggestions = New System.Windows.Forms.ListBox
        Me.ButtonIgnore = New System.Windows.Forms.Button
        Me.ButtonIgnoreAll = New System.Windows.Forms.Button
        Me.ButtonChange = New System.Windows.Forms.Button
        Me.ButtonChangeAll = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelNotInDictionary
        '
        Me.LabelNotInDictionary.AutoSize = True
        Me.LabelNotInDictionary.Location = New System.Drawing.Point(12, 9)
        Me.LabelNotInDictionary.Text = "Not in dictionary:"
        Me.LabelNotInDictionary.Name = "LabelNotInDictionary"
        Me.LabelNotInDictionary.TabIndex = 0
        '
        'TextBoxNotInDictionary
        '
        Me.TextBoxNotInDictionary.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxNotInDictionary.HideSelection = False
        Me.TextBoxNotInDictionary.Location = New System.Drawing.Point(12, 27)
        Me.TextBoxNotInDictionary.Multiline = True
        Me.TextBoxNotInDictionary.ReadOnly = True
        Me.TextBoxNotInDictionary.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxNotInDictionary.Size = New System.Drawing.Size(330, 60)
        Me.TextBoxNotInDictionary.Name = "TextBoxNotInDictionary"
        Me.TextBoxNotInDictionary.TabIndex = 1
        '
        'LabelChangeTo
        '
        Me.LabelChangeTo.AutoSize = True
        Me.LabelChangeTo.Location = New System.Drawing.Point(12, 99)
        Me.LabelChangeTo.Text = "Change to:"
        Me.LabelChangeTo.Name = "LabelChangeTo"
        Me.LabelChangeTo.TabIndex = 2
        '
        'TextBoxChangeTo
        '
        Me.TextBoxChangeTo.Location = New System.Drawing.Point(12, 117)
        Me.TextBoxChangeTo.Size = New System.Drawing.Size(330, 20)
        Me.TextBoxChangeTo.Name = "TextBoxChangeTo"
        Me.TextBoxChangeTo.TabIndex = 3
        '
        'LabelSuggestions
        '
        Me.LabelSuggestions.AutoSize = True
        Me.LabelSuggestions.Location = New System.Drawing.Point(12, 147)
        Me.LabelSuggestions.Text = "Suggestions:"
        Me.LabelSuggestions.Name = "LabelSuggestions"
        Me.LabelSuggestions.TabIndex = 4
        '
        'ListBoxSuggestions
        '
        Me.ListBoxSuggestions.IntegralHeight = False
        Me.ListBoxSuggestions.Location = New System.Drawing.Point(12, 165)
        Me.ListBoxSuggestions.Size = New System.Drawing.Size(330, 110)
        Me.ListBoxSuggestions.Name = "ListBoxSuggestions"
        Me.ListBoxSuggestions.TabIndex = 5
        '
        'ButtonIgnore
        '
        Me.ButtonIgnore.Location = New System.Drawing.Point(354, 27)
        Me.ButtonIgnore.Size = New System.Drawing.Size(90, 23)
        Me.ButtonIgnore.Text = "Ignore"
        Me.ButtonIgnore.UseVisualStyleBackColor = True
        Me.ButtonIgnore.Name = "ButtonIgnore"
        Me.ButtonIgnore.TabIndex = 6
        '
        'ButtonIgnoreAll
        '
        Me.ButtonIgnoreAll.Location = New System.Drawing.Point(354, 56)
        Me.ButtonIgnoreAll.Size = New System.Drawing.Size(90, 23)
        Me.ButtonIgnoreAll.Text = "Ignore All"
        Me.ButtonIgnoreAll.UseVisualStyleBackColor = True
        Me.ButtonIgnoreAll.Name = "ButtonIgnoreAll"
        Me.ButtonIgnoreAll.TabIndex = 7
        '
        'ButtonChange
        '
        Me.ButtonChange.Location = New System.Drawing.Point(354, 115)
        Me.ButtonChange.Size = New System.Drawing.Size(90, 23)
        Me.ButtonChange.Text = "Change"
        Me.ButtonChange.UseVisualStyleBackColor = True
        Me.ButtonChange.Name = "ButtonChange"
        Me.ButtonChange.TabIndex = 8
        '
        'ButtonChangeAll
        '
        Me.ButtonChangeAll.Location = New System.Drawing.Point(354, 144)
        Me.ButtonChangeAll.Size = New System.Drawing.Size(90, 23)
        Me.ButtonChangeAll.Text = "Change All"
        Me.ButtonChangeAll.UseVisualStyleBackColor = True
        Me.ButtonChangeAll.Name = "ButtonChangeAll"
        Me.ButtonChangeAll.TabIndex = 9
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(354, 252)
        Me.ButtonCancel.Size = New System.Drawing.Size(90, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 10
        '
        'FSpellCheck
        '
        Me.AcceptButton = Me.ButtonChange
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(456, 287)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonChangeAll)
        Me.Controls.Add(Me.ButtonChange)
        Me.Controls.Add(Me.ButtonIgnoreAll)
        Me.Controls.Add(Me.ButtonIgnore)
        Me.Controls.Add(Me.ListBoxSuggestions)
        Me.Controls.Add(Me.LabelSuggestions)
        Me.Controls.Add(Me.TextBoxChangeTo)
        Me.Controls.Add(Me.LabelChangeTo)
        Me.Controls.Add(Me.TextBoxNotInDictionary)
        Me.Controls.Add(Me.LabelNotInDictionary)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSpellCheck"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Spelling"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelNotInDictionary As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotInDictionary As System.Windows.Forms.TextBox
    Friend WithEvents LabelChangeTo As System.Windows.Forms.Label
    Friend WithEvents TextBoxChangeTo As System.Windows.Forms.TextBox
    Friend WithEvents LabelSuggestions As System.Windows.Forms.Label
    Friend WithEvents ListBoxSuggestions As System.Windows.Forms.ListBox
    Friend WithEvents ButtonIgnore As System.Windows.Forms.Button
    Friend WithEvents ButtonIgnoreAll As System.Windows.Forms.Button
    Friend WithEvents ButtonChange As System.Windows.Forms.Button
    Friend WithEvents ButtonChangeAll As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
