Namespace Properties.Editors
Partial Class EditorAddendsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorAddendsControl))
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.chk4 = New System.Windows.Forms.CheckBox
        Me.chk5 = New System.Windows.Forms.CheckBox
        Me.chk3 = New System.Windows.Forms.CheckBox
        Me.chk1 = New System.Windows.Forms.CheckBox
        Me.chk2 = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabStop = False
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel
        '
        resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
        Me.TableLayoutPanel.Controls.Add(Me.chk4, 3, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk5, 4, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        '
        'chk4
        '
        resources.ApplyResources(Me.chk4, "chk4")
        Me.chk4.Name = "chk4"
        '
        'chk5
        '
        resources.ApplyResources(Me.chk5, "chk5")
        Me.chk5.Name = "chk5"
        '
        'chk3
        '
        resources.ApplyResources(Me.chk3, "chk3")
        Me.chk3.Name = "chk3"
        '
        'chk1
        '
        resources.ApplyResources(Me.chk1, "chk1")
        Me.chk1.Name = "chk1"
        '
        'chk2
        '
        resources.ApplyResources(Me.chk2, "chk2")
        Me.chk2.Name = "chk2"
        '
        'EditorAddendsControl
        '
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Name = "EditorAddendsControl"
        resources.ApplyResources(Me, "$this")
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk5 As System.Windows.Forms.CheckBox

End Class
End Namespace
