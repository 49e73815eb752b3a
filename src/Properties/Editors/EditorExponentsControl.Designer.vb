Namespace Properties.Editors

    Partial Class EditorExponentsControl
        Inherits System.Windows.Forms.UserControl

        Private components As System.ComponentModel.IContainer

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub


#Region " Windows Forms Designer Generated Code "


        Friend WithEvents ButtonOk As System.Windows.Forms.Button
        Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents chk0 As System.Windows.Forms.CheckBox
        Friend WithEvents chk1 As System.Windows.Forms.CheckBox
        Friend WithEvents chk2 As System.Windows.Forms.CheckBox
        Friend WithEvents chk3 As System.Windows.Forms.CheckBox

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.ButtonOk = New System.Windows.Forms.Button
            Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
            Me.chk0 = New System.Windows.Forms.CheckBox
            Me.chk1 = New System.Windows.Forms.CheckBox
            Me.chk2 = New System.Windows.Forms.CheckBox
            Me.chk3 = New System.Windows.Forms.CheckBox
            Me.TableLayoutPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'ButtonOk
            '
            Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonOk.Location = New System.Drawing.Point(55, 52)
            Me.ButtonOk.Name = "ButtonOk"
            Me.ButtonOk.Size = New System.Drawing.Size(60, 23)
            Me.ButtonOk.TabStop = False
            Me.ButtonOk.Text = "OK"
            Me.ButtonOk.UseVisualStyleBackColor = True
            '
            'TableLayoutPanel
            '
            Me.TableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TableLayoutPanel.ColumnCount = 2
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
            Me.TableLayoutPanel.RowCount = 2
            Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
            Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
            Me.TableLayoutPanel.Controls.Add(Me.chk0, 0, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk1, 1, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk2, 0, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk3, 1, 1)
            Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
            Me.TableLayoutPanel.Name = "TableLayoutPanel"
            Me.TableLayoutPanel.Size = New System.Drawing.Size(112, 44)
            '
            'chk0
            '
            Me.chk0.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk0.AutoSize = True
            Me.chk0.Name = "chk0"
            Me.chk0.Text = "2"
            Me.chk0.UseVisualStyleBackColor = True
            '
            'chk1
            '
            Me.chk1.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk1.AutoSize = True
            Me.chk1.Name = "chk1"
            Me.chk1.Text = "3"
            Me.chk1.UseVisualStyleBackColor = True
            '
            'chk2
            '
            Me.chk2.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk2.AutoSize = True
            Me.chk2.Name = "chk2"
            Me.chk2.Text = "4"
            Me.chk2.UseVisualStyleBackColor = True
            '
            'chk3
            '
            Me.chk3.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk3.AutoSize = True
            Me.chk3.Name = "chk3"
            Me.chk3.Text = "5"
            Me.chk3.UseVisualStyleBackColor = True
            '
            'EditorExponentsControl
            '
            Me.Controls.Add(Me.TableLayoutPanel)
            Me.Controls.Add(Me.ButtonOk)
            Me.Name = "EditorExponentsControl"
            Me.Size = New System.Drawing.Size(118, 80)
            Me.TableLayoutPanel.ResumeLayout(False)
            Me.TableLayoutPanel.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
