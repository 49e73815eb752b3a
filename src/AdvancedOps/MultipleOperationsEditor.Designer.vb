Imports System.ComponentModel

Namespace AdvancedOps
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultipleOperationsEditor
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
      Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(MultipleOperationsEditor))
      Me.ButtonOk = New System.Windows.Forms.Button
      Me.ButtonCancel = New System.Windows.Forms.Button
      Me.GroupBox1 = New System.Windows.Forms.GroupBox
      Me.TextBox2 = New System.Windows.Forms.TextBox
      Me.btnCheck = New System.Windows.Forms.Button
      Me.grpSymbols = New System.Windows.Forms.GroupBox
      Me.Label24 = New System.Windows.Forms.Label
      Me.Label25 = New System.Windows.Forms.Label
      Me.Label1 = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      Me.Label11 = New System.Windows.Forms.Label
      Me.Label12 = New System.Windows.Forms.Label
      Me.Label13 = New System.Windows.Forms.Label
      Me.Label14 = New System.Windows.Forms.Label
      Me.Label15 = New System.Windows.Forms.Label
      Me.Label16 = New System.Windows.Forms.Label
      Me.Label18 = New System.Windows.Forms.Label
      Me.Label7 = New System.Windows.Forms.Label
      Me.Label8 = New System.Windows.Forms.Label
      Me.Label9 = New System.Windows.Forms.Label
      Me.Label10 = New System.Windows.Forms.Label
      Me.Label5 = New System.Windows.Forms.Label
      Me.Label6 = New System.Windows.Forms.Label
      Me.Label2 = New System.Windows.Forms.Label
      Me.TextBox1 = New System.Windows.Forms.TextBox
      Me.GroupBox1.SuspendLayout()
      Me.grpSymbols.SuspendLayout()
      Me.SuspendLayout()
      '
      'ButtonOk
      '
      Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
      resources.ApplyResources(Me.ButtonOk, "ButtonOk")
      Me.ButtonOk.Name = "ButtonOk"
      Me.ButtonOk.UseVisualStyleBackColor = True
      '
      'ButtonCancel
      '
      Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
      Me.ButtonCancel.Name = "ButtonCancel"
      Me.ButtonCancel.UseVisualStyleBackColor = True
      '
      'GroupBox1
      '
      Me.GroupBox1.Controls.Add(Me.TextBox2)
      Me.GroupBox1.Controls.Add(Me.btnCheck)
      Me.GroupBox1.Controls.Add(Me.grpSymbols)
      Me.GroupBox1.Controls.Add(Me.TextBox1)
      resources.ApplyResources(Me.GroupBox1, "GroupBox1")
      Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.TabStop = False
      '
      'TextBox2
      '
      Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
      resources.ApplyResources(Me.TextBox2, "TextBox2")
      Me.TextBox2.ForeColor = System.Drawing.Color.Red
      Me.TextBox2.Name = "TextBox2"
      Me.TextBox2.ReadOnly = True
      '
      'btnCheck
      '
      resources.ApplyResources(Me.btnCheck, "btnCheck")
      Me.btnCheck.Name = "btnCheck"
      Me.btnCheck.UseVisualStyleBackColor = True
      '
      'grpSymbols
      '
      Me.grpSymbols.Controls.Add(Me.Label24)
      Me.grpSymbols.Controls.Add(Me.Label25)
      Me.grpSymbols.Controls.Add(Me.Label1)
      Me.grpSymbols.Controls.Add(Me.Label3)
      Me.grpSymbols.Controls.Add(Me.Label11)
      Me.grpSymbols.Controls.Add(Me.Label12)
      Me.grpSymbols.Controls.Add(Me.Label13)
      Me.grpSymbols.Controls.Add(Me.Label14)
      Me.grpSymbols.Controls.Add(Me.Label15)
      Me.grpSymbols.Controls.Add(Me.Label16)
      Me.grpSymbols.Controls.Add(Me.Label18)
      Me.grpSymbols.Controls.Add(Me.Label7)
      Me.grpSymbols.Controls.Add(Me.Label8)
      Me.grpSymbols.Controls.Add(Me.Label9)
      Me.grpSymbols.Controls.Add(Me.Label10)
      Me.grpSymbols.Controls.Add(Me.Label5)
      Me.grpSymbols.Controls.Add(Me.Label6)
      Me.grpSymbols.Controls.Add(Me.Label2)
      resources.ApplyResources(Me.grpSymbols, "grpSymbols")
      Me.grpSymbols.Name = "grpSymbols"
      Me.grpSymbols.TabStop = False
      '
      'Label24
      '
      resources.ApplyResources(Me.Label24, "Label24")
      Me.Label24.Name = "Label24"
      '
      'Label25
      '
      resources.ApplyResources(Me.Label25, "Label25")
      Me.Label25.Name = "Label25"
      '
      'Label1
      '
      resources.ApplyResources(Me.Label1, "Label1")
      Me.Label1.Name = "Label1"
      '
      'Label3
      '
      resources.ApplyResources(Me.Label3, "Label3")
      Me.Label3.Name = "Label3"
      '
      'Label11
      '
      resources.ApplyResources(Me.Label11, "Label11")
      Me.Label11.Name = "Label11"
      '
      'Label12
      '
      resources.ApplyResources(Me.Label12, "Label12")
      Me.Label12.Name = "Label12"
      '
      'Label13
      '
      resources.ApplyResources(Me.Label13, "Label13")
      Me.Label13.Name = "Label13"
      '
      'Label14
      '
      resources.ApplyResources(Me.Label14, "Label14")
      Me.Label14.Name = "Label14"
      '
      'Label15
      '
      resources.ApplyResources(Me.Label15, "Label15")
      Me.Label15.Name = "Label15"
      '
      'Label16
      '
      resources.ApplyResources(Me.Label16, "Label16")
      Me.Label16.Name = "Label16"
      '
      'Label18
      '
      resources.ApplyResources(Me.Label18, "Label18")
      Me.Label18.Name = "Label18"
      '
      'Label7
      '
      resources.ApplyResources(Me.Label7, "Label7")
      Me.Label7.Name = "Label7"
      '
      'Label8
      '
      resources.ApplyResources(Me.Label8, "Label8")
      Me.Label8.Name = "Label8"
      '
      'Label9
      '
      resources.ApplyResources(Me.Label9, "Label9")
      Me.Label9.Name = "Label9"
      '
      'Label10
      '
      resources.ApplyResources(Me.Label10, "Label10")
      Me.Label10.Name = "Label10"
      '
      'Label5
      '
      resources.ApplyResources(Me.Label5, "Label5")
      Me.Label5.Name = "Label5"
      '
      'Label6
      '
      resources.ApplyResources(Me.Label6, "Label6")
      Me.Label6.Name = "Label6"
      '
      'Label2
      '
      resources.ApplyResources(Me.Label2, "Label2")
      Me.Label2.Name = "Label2"
      '
      'TextBox1
      '
      resources.ApplyResources(Me.TextBox1, "TextBox1")
      Me.TextBox1.Name = "TextBox1"
      '
      'MultipleOperationsEditor
      '
      Me.AcceptButton = Me.ButtonOk
      resources.ApplyResources(Me, "$this")
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.CancelButton = Me.ButtonCancel
      Me.Controls.Add(Me.GroupBox1)
      Me.Controls.Add(Me.ButtonCancel)
      Me.Controls.Add(Me.ButtonOk)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "MultipleOperationsEditor"
      Me.ShowIcon = False
      Me.ShowInTaskbar = False
      Me.GroupBox1.ResumeLayout(False)
      Me.GroupBox1.PerformLayout()
      Me.grpSymbols.ResumeLayout(False)
      Me.grpSymbols.PerformLayout()
      Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents grpSymbols As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
  Friend WithEvents Label24 As System.Windows.Forms.Label
  Friend WithEvents Label25 As System.Windows.Forms.Label
End Class
End Namespace
