Namespace AdvancedOps
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatternsEditor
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
        Me.DataGridViewPatterns = New System.Windows.Forms.DataGridView
        Me.ColumnActive = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.ColumnPattern = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ButtonRemove = New System.Windows.Forms.Button
        Me.LabelPattern = New System.Windows.Forms.Label
        Me.TextBoxPattern = New System.Windows.Forms.TextBox
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.LabelHelp = New System.Windows.Forms.Label
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.DataGridViewPatterns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewPatterns
        '
        Me.DataGridViewPatterns.AllowUserToAddRows = False
        Me.DataGridViewPatterns.AllowUserToResizeRows = False
        Me.DataGridViewPatterns.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.DataGridViewPatterns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPatterns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnActive, Me.ColumnPattern})
        Me.DataGridViewPatterns.Location = New System.Drawing.Point(12, 12)
        Me.DataGridViewPatterns.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewPatterns.Size = New System.Drawing.Size(360, 260)
        Me.DataGridViewPatterns.Name = "DataGridViewPatterns"
        Me.DataGridViewPatterns.TabIndex = 0
        '
        'ColumnActive
        '
        Me.ColumnActive.HeaderText = "Active"
        Me.ColumnActive.Width = 50
        Me.ColumnActive.Name = "ColumnActive"
        '
        'ColumnPattern
        '
        Me.ColumnPattern.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnPattern.HeaderText = "Pattern"
        Me.ColumnPattern.Name = "ColumnPattern"
        '
        'ButtonRemove
        '
        Me.ButtonRemove.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.ButtonRemove.Location = New System.Drawing.Point(12, 278)
        Me.ButtonRemove.Size = New System.Drawing.Size(110, 23)
        Me.ButtonRemove.Text = "Remove Selected"
        Me.ButtonRemove.UseVisualStyleBackColor = True
        Me.ButtonRemove.Name = "ButtonRemove"
        Me.ButtonRemove.TabIndex = 1
        '
        'LabelPattern
        '
        Me.LabelPattern.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.LabelPattern.AutoSize = True
        Me.LabelPattern.Location = New System.Drawing.Point(12, 314)
        Me.LabelPattern.Text = "New pattern:"
        Me.LabelPattern.Name = "LabelPattern"
        Me.LabelPattern.TabIndex = 2
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxPattern.Location = New System.Drawing.Point(90, 311)
        Me.TextBoxPattern.Size = New System.Drawing.Size(201, 20)
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.TabIndex = 3
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonAdd.Location = New System.Drawing.Point(297, 309)
        Me.ButtonAdd.Size = New System.Drawing.Size(75, 23)
        Me.ButtonAdd.Text = "Add"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.TabIndex = 4
        '
        'LabelHelp
        '
        Me.LabelHelp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.LabelHelp.Location = New System.Drawing.Point(12, 338)
        Me.LabelHelp.Size = New System.Drawing.Size(360, 30)
        Me.LabelHelp.Text = "n whole number, d decimal, e exponent, ^ power; operations + - * /; groups ( ) [ ]. Example: n * (n + n)"
        Me.LabelHelp.Name = "LabelHelp"
        Me.LabelHelp.TabIndex = 5
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(216, 376)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabIndex = 6
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(297, 376)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 7
        '
        'PatternsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(384, 411)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.LabelHelp)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.TextBoxPattern)
        Me.Controls.Add(Me.LabelPattern)
        Me.Controls.Add(Me.ButtonRemove)
        Me.Controls.Add(Me.DataGridViewPatterns)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 300)
        Me.Name = "PatternsEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Multiple Operations Patterns"
        CType(Me.DataGridViewPatterns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewPatterns As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnPattern As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents LabelPattern As System.Windows.Forms.Label
    Friend WithEvents TextBoxPattern As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents LabelHelp As System.Windows.Forms.Label
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
