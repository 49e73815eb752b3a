<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDesignGallery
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDesignGallery))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ButtonClose1 = New System.Windows.Forms.Button
        Me.ButtonInsert1 = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ImageListThumbNailsDefault = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ButtonOptions = New System.Windows.Forms.Button
        Me.ButtonClose2 = New System.Windows.Forms.Button
        Me.ButtonInsert2 = New System.Windows.Forms.Button
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ContextMenuStripOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemAddSelection = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListThumbnailsCustom = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ContextMenuStripOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.ButtonClose1)
        Me.TabPage1.Controls.Add(Me.ButtonInsert1)
        Me.TabPage1.Controls.Add(Me.ListView1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'ButtonClose1
        '
        Me.ButtonClose1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonClose1, "ButtonClose1")
        Me.ButtonClose1.Name = "ButtonClose1"
        Me.ButtonClose1.UseVisualStyleBackColor = True
        '
        'ButtonInsert1
        '
        resources.ApplyResources(Me.ButtonInsert1, "ButtonInsert1")
        Me.ButtonInsert1.Name = "ButtonInsert1"
        Me.ButtonInsert1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageListThumbNailsDefault
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowGroups = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ImageListThumbNailsDefault
        '
        Me.ImageListThumbNailsDefault.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.ImageListThumbNailsDefault, "ImageListThumbNailsDefault")
        Me.ImageListThumbNailsDefault.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.ButtonOptions)
        Me.TabPage2.Controls.Add(Me.ButtonClose2)
        Me.TabPage2.Controls.Add(Me.ButtonInsert2)
        Me.TabPage2.Controls.Add(Me.ListView2)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'ButtonOptions
        '
        resources.ApplyResources(Me.ButtonOptions, "ButtonOptions")
        Me.ButtonOptions.Name = "ButtonOptions"
        Me.ButtonOptions.UseVisualStyleBackColor = True
        '
        'ButtonClose2
        '
        Me.ButtonClose2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonClose2, "ButtonClose2")
        Me.ButtonClose2.Name = "ButtonClose2"
        Me.ButtonClose2.UseVisualStyleBackColor = True
        '
        'ButtonInsert2
        '
        resources.ApplyResources(Me.ButtonInsert2, "ButtonInsert2")
        Me.ButtonInsert2.Name = "ButtonInsert2"
        Me.ButtonInsert2.UseVisualStyleBackColor = True
        '
        'ListView2
        '
        Me.ListView2.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ListView2, "ListView2")
        Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView2.HideSelection = False
        Me.ListView2.LargeImageList = Me.ImageListThumbNailsDefault
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.ShowGroups = False
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStripOptions
        '
        Me.ContextMenuStripOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddSelection, Me.ToolStripMenuItemDelete})
        Me.ContextMenuStripOptions.Name = "ContextMenuStripOptions"
        resources.ApplyResources(Me.ContextMenuStripOptions, "ContextMenuStripOptions")
        '
        'ToolStripMenuItemAddSelection
        '
        Me.ToolStripMenuItemAddSelection.Name = "ToolStripMenuItemAddSelection"
        resources.ApplyResources(Me.ToolStripMenuItemAddSelection, "ToolStripMenuItemAddSelection")
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        resources.ApplyResources(Me.ToolStripMenuItemDelete, "ToolStripMenuItemDelete")
        '
        'ImageListThumbnailsCustom
        '
        Me.ImageListThumbnailsCustom.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.ImageListThumbnailsCustom, "ImageListThumbnailsCustom")
        Me.ImageListThumbnailsCustom.TransparentColor = System.Drawing.Color.Transparent
        '
        'FormDesignGallery
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDesignGallery"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ContextMenuStripOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ImageListThumbNailsDefault As System.Windows.Forms.ImageList
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ButtonClose1 As System.Windows.Forms.Button
    Friend WithEvents ButtonInsert1 As System.Windows.Forms.Button
    Friend WithEvents ButtonClose2 As System.Windows.Forms.Button
    Friend WithEvents ButtonInsert2 As System.Windows.Forms.Button
    Friend WithEvents ButtonOptions As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripOptions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemAddSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageListThumbnailsCustom As System.Windows.Forms.ImageList
End Class
