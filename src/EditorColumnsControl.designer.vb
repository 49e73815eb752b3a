<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class EditorColumnsControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorColumnsControl))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RadioButtonTwoColumns = New System.Windows.Forms.RadioButton
        Me.RadioButtonOneColumn = New System.Windows.Forms.RadioButton
        Me.RadioButtonAutoColumns = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RadioButtonTwoColumns, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.RadioButtonOneColumn, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.RadioButtonAutoColumns, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'RadioButtonTwoColumns
        '
        resources.ApplyResources(Me.RadioButtonTwoColumns, "RadioButtonTwoColumns")
        Me.RadioButtonTwoColumns.Name = "RadioButtonTwoColumns"
        Me.RadioButtonTwoColumns.UseVisualStyleBackColor = True
        '
        'RadioButtonOneColumn
        '
        resources.ApplyResources(Me.RadioButtonOneColumn, "RadioButtonOneColumn")
        Me.RadioButtonOneColumn.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButtonOneColumn.Name = "RadioButtonOneColumn"
        Me.RadioButtonOneColumn.UseVisualStyleBackColor = True
        '
        'RadioButtonAutoColumns
        '
        resources.ApplyResources(Me.RadioButtonAutoColumns, "RadioButtonAutoColumns")
        Me.RadioButtonAutoColumns.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButtonAutoColumns.Checked = True
        Me.RadioButtonAutoColumns.Name = "RadioButtonAutoColumns"
        Me.RadioButtonAutoColumns.TabStop = True
        Me.RadioButtonAutoColumns.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'EditorColumnsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "EditorColumnsControl"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RadioButtonTwoColumns As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOneColumn As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAutoColumns As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
