Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPictureEditor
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
        Me.components = New System.ComponentModel.Container
        Me.ImageListClipart = New System.Windows.Forms.ImageList(Me.components)
        Me.LabelClipart = New System.Windows.Forms.Label
        Me.ListViewClipart = New System.Windows.Forms.ListView
        Me.LabelPreview = New System.Windows.Forms.Label
        Me.PictureBoxPreview = New System.Windows.Forms.PictureBox
        Me.ButtonBrowse = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.PictureBoxPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageListClipart
        '
        Me.ImageListClipart.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListClipart.ImageSize = New System.Drawing.Size(64, 64)
        Me.ImageListClipart.TransparentColor = System.Drawing.Color.Transparent
        '
        'LabelClipart
        '
        Me.LabelClipart.AutoSize = True
        Me.LabelClipart.Location = New System.Drawing.Point(12, 9)
        Me.LabelClipart.Text = "Clipart:"
        Me.LabelClipart.Name = "LabelClipart"
        Me.LabelClipart.TabIndex = 0
        '
        'ListViewClipart
        '
        Me.ListViewClipart.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ListViewClipart.HideSelection = False
        Me.ListViewClipart.LargeImageList = Me.ImageListClipart
        Me.ListViewClipart.Location = New System.Drawing.Point(12, 27)
        Me.ListViewClipart.MultiSelect = False
        Me.ListViewClipart.Size = New System.Drawing.Size(360, 300)
        Me.ListViewClipart.Name = "ListViewClipart"
        Me.ListViewClipart.TabIndex = 1
        '
        'LabelPreview
        '
        Me.LabelPreview.AutoSize = True
        Me.LabelPreview.Location = New System.Drawing.Point(384, 9)
        Me.LabelPreview.Text = "Picture:"
        Me.LabelPreview.Name = "LabelPreview"
        Me.LabelPreview.TabIndex = 2
        '
        'PictureBoxPreview
        '
        Me.PictureBoxPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.PictureBoxPreview.BackColor = System.Drawing.Color.White
        Me.PictureBoxPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxPreview.Location = New System.Drawing.Point(384, 27)
        Me.PictureBoxPreview.Size = New System.Drawing.Size(200, 200)
        Me.PictureBoxPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxPreview.TabStop = False
        Me.PictureBoxPreview.Name = "PictureBoxPreview"
        Me.PictureBoxPreview.TabIndex = 3
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonBrowse.Location = New System.Drawing.Point(384, 237)
        Me.ButtonBrowse.Size = New System.Drawing.Size(100, 23)
        Me.ButtonBrowse.Text = "Browse..."
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.TabIndex = 4
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(428, 339)
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabIndex = 5
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(509, 339)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 6
        '
        'FormPictureEditor
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(596, 374)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.PictureBoxPreview)
        Me.Controls.Add(Me.LabelPreview)
        Me.Controls.Add(Me.ListViewClipart)
        Me.Controls.Add(Me.LabelClipart)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 300)
        Me.Name = "FormPictureEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Picture"
        CType(Me.PictureBoxPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageListClipart As System.Windows.Forms.ImageList
    Friend WithEvents LabelClipart As System.Windows.Forms.Label
    Friend WithEvents ListViewClipart As System.Windows.Forms.ListView
    Friend WithEvents LabelPreview As System.Windows.Forms.Label
    Friend WithEvents PictureBoxPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
