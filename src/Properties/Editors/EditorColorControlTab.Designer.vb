Namespace Properties.Editors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditorColorControlTab
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorColorControlTab))
        Me.customColor = New System.Windows.Forms.PictureBox
        Me.standardColor = New System.Windows.Forms.PictureBox
        Me.RecentColor = New System.Windows.Forms.PictureBox
        CType(Me.customColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.standardColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RecentColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'customColor
        '
        resources.ApplyResources(Me.customColor, "customColor")
        Me.customColor.BackColor = System.Drawing.Color.Transparent
        Me.customColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.customColor.Name = "customColor"
        Me.customColor.TabStop = False
        '
        'standardColor
        '
        resources.ApplyResources(Me.standardColor, "standardColor")
        Me.standardColor.BackColor = System.Drawing.Color.Transparent
        Me.standardColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.standardColor.Name = "standardColor"
        Me.standardColor.TabStop = False
        '
        'RecentColor
        '
        resources.ApplyResources(Me.RecentColor, "RecentColor")
        Me.RecentColor.BackColor = System.Drawing.Color.Transparent
        Me.RecentColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RecentColor.Name = "RecentColor"
        Me.RecentColor.TabStop = False
        '
        'EditorColorControlTab
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.RecentColor)
        Me.Controls.Add(Me.customColor)
        Me.Controls.Add(Me.standardColor)
        Me.Name = "EditorColorControlTab"
        CType(Me.customColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.standardColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RecentColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents customColor As System.Windows.Forms.PictureBox
    Friend WithEvents standardColor As System.Windows.Forms.PictureBox
    Friend WithEvents RecentColor As System.Windows.Forms.PictureBox

End Class
End Namespace
