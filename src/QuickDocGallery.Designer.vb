<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickDocGallery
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuickDocGallery))
        Me.tabQuickDocs = New System.Windows.Forms.TabControl
        Me.tabpgStandardDocs = New System.Windows.Forms.TabPage
        Me.btnClose1 = New System.Windows.Forms.Button
        Me.btnShow1 = New System.Windows.Forms.Button
        Me.lstvwStandardDocs = New System.Windows.Forms.ListView
        Me.tabpgMyDocs = New System.Windows.Forms.TabPage
        Me.btnClose2 = New System.Windows.Forms.Button
        Me.btnShow2 = New System.Windows.Forms.Button
        Me.lstvwMyDocs = New System.Windows.Forms.ListView
        Me.imglstStandardDocs = New System.Windows.Forms.ImageList(Me.components)
        Me.imglstMyDocs = New System.Windows.Forms.ImageList(Me.components)
        Me.tabQuickDocs.SuspendLayout()
        Me.tabpgStandardDocs.SuspendLayout()
        Me.tabpgMyDocs.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabQuickDocs
        '
        Me.tabQuickDocs.Controls.Add(Me.tabpgStandardDocs)
        Me.tabQuickDocs.Controls.Add(Me.tabpgMyDocs)
        resources.ApplyResources(Me.tabQuickDocs, "tabQuickDocs")
        Me.tabQuickDocs.Name = "tabQuickDocs"
        Me.tabQuickDocs.SelectedIndex = 0
        '
        'tabpgStandardDocs
        '
        Me.tabpgStandardDocs.Controls.Add(Me.btnClose1)
        Me.tabpgStandardDocs.Controls.Add(Me.btnShow1)
        Me.tabpgStandardDocs.Controls.Add(Me.lstvwStandardDocs)
        resources.ApplyResources(Me.tabpgStandardDocs, "tabpgStandardDocs")
        Me.tabpgStandardDocs.Name = "tabpgStandardDocs"
        '
        'btnClose1
        '
        Me.btnClose1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose1, "btnClose1")
        Me.btnClose1.Name = "btnClose1"
        Me.btnClose1.UseVisualStyleBackColor = True
        '
        'btnShow1
        '
        Me.btnShow1.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btnShow1, "btnShow1")
        Me.btnShow1.Name = "btnShow1"
        Me.btnShow1.UseVisualStyleBackColor = True
        '
        'lstvwStandardDocs
        '
        Me.lstvwStandardDocs.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lstvwStandardDocs, "lstvwStandardDocs")
        Me.lstvwStandardDocs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvwStandardDocs.HideSelection = False
        Me.lstvwStandardDocs.MultiSelect = False
        Me.lstvwStandardDocs.Name = "lstvwStandardDocs"
        Me.lstvwStandardDocs.ShowGroups = False
        Me.lstvwStandardDocs.UseCompatibleStateImageBehavior = False
        '
        'tabpgMyDocs
        '
        Me.tabpgMyDocs.Controls.Add(Me.btnClose2)
        Me.tabpgMyDocs.Controls.Add(Me.btnShow2)
        Me.tabpgMyDocs.Controls.Add(Me.lstvwMyDocs)
        resources.ApplyResources(Me.tabpgMyDocs, "tabpgMyDocs")
        Me.tabpgMyDocs.Name = "tabpgMyDocs"
        '
        'btnClose2
        '
        Me.btnClose2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose2, "btnClose2")
        Me.btnClose2.Name = "btnClose2"
        Me.btnClose2.UseVisualStyleBackColor = True
        '
        'btnShow2
        '
        Me.btnShow2.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btnShow2, "btnShow2")
        Me.btnShow2.Name = "btnShow2"
        Me.btnShow2.UseVisualStyleBackColor = True
        '
        'lstvwMyDocs
        '
        Me.lstvwMyDocs.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lstvwMyDocs, "lstvwMyDocs")
        Me.lstvwMyDocs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstvwMyDocs.HideSelection = False
        Me.lstvwMyDocs.MultiSelect = False
        Me.lstvwMyDocs.Name = "lstvwMyDocs"
        Me.lstvwMyDocs.ShowGroups = False
        Me.lstvwMyDocs.UseCompatibleStateImageBehavior = False
        '
        'imglstStandardDocs
        '
        Me.imglstStandardDocs.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.imglstStandardDocs, "imglstStandardDocs")
        Me.imglstStandardDocs.TransparentColor = System.Drawing.Color.Transparent
        '
        'imglstMyDocs
        '
        Me.imglstMyDocs.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.imglstMyDocs, "imglstMyDocs")
        Me.imglstMyDocs.TransparentColor = System.Drawing.Color.Transparent
        '
        'QuickDocGallery
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabQuickDocs)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuickDocGallery"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.tabQuickDocs.ResumeLayout(False)
        Me.tabpgStandardDocs.ResumeLayout(False)
        Me.tabpgMyDocs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabQuickDocs As System.Windows.Forms.TabControl
    Friend WithEvents tabpgStandardDocs As System.Windows.Forms.TabPage
    Friend WithEvents tabpgMyDocs As System.Windows.Forms.TabPage
    Friend WithEvents lstvwStandardDocs As System.Windows.Forms.ListView
    Friend WithEvents lstvwMyDocs As System.Windows.Forms.ListView
    Friend WithEvents btnClose1 As System.Windows.Forms.Button
    Friend WithEvents btnShow1 As System.Windows.Forms.Button
    Friend WithEvents btnClose2 As System.Windows.Forms.Button
    Friend WithEvents btnShow2 As System.Windows.Forms.Button
    Friend WithEvents imglstStandardDocs As System.Windows.Forms.ImageList
    Friend WithEvents imglstMyDocs As System.Windows.Forms.ImageList
End Class
