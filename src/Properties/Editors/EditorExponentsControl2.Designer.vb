Namespace Properties.Editors

    Partial Class EditorExponentsControl2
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
        Friend WithEvents chk4 As System.Windows.Forms.CheckBox
        Friend WithEvents chk5 As System.Windows.Forms.CheckBox
        Friend WithEvents chk6 As System.Windows.Forms.CheckBox
        Friend WithEvents chk7 As System.Windows.Forms.CheckBox
        Friend WithEvents chk8 As System.Windows.Forms.CheckBox
        Friend WithEvents chk9 As System.Windows.Forms.CheckBox
        Friend WithEvents chk10 As System.Windows.Forms.CheckBox
        Friend WithEvents chk11 As System.Windows.Forms.CheckBox
        Friend WithEvents chk12 As System.Windows.Forms.CheckBox
        Friend WithEvents chk13 As System.Windows.Forms.CheckBox
        Friend WithEvents chk14 As System.Windows.Forms.CheckBox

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
            Me.chk4 = New System.Windows.Forms.CheckBox
            Me.chk5 = New System.Windows.Forms.CheckBox
            Me.chk6 = New System.Windows.Forms.CheckBox
            Me.chk7 = New System.Windows.Forms.CheckBox
            Me.chk8 = New System.Windows.Forms.CheckBox
            Me.chk9 = New System.Windows.Forms.CheckBox
            Me.chk10 = New System.Windows.Forms.CheckBox
            Me.chk11 = New System.Windows.Forms.CheckBox
            Me.chk12 = New System.Windows.Forms.CheckBox
            Me.chk13 = New System.Windows.Forms.CheckBox
            Me.chk14 = New System.Windows.Forms.CheckBox
            Me.TableLayoutPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'ButtonOk
            '
            Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ButtonOk.Location = New System.Drawing.Point(217, 74)
            Me.ButtonOk.Name = "ButtonOk"
            Me.ButtonOk.Size = New System.Drawing.Size(60, 23)
            Me.ButtonOk.TabStop = False
            Me.ButtonOk.Text = "OK"
            Me.ButtonOk.UseVisualStyleBackColor = True
            '
            'TableLayoutPanel
            '
            Me.TableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TableLayoutPanel.ColumnCount = 5
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20!))
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20!))
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20!))
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20!))
            Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20!))
            Me.TableLayoutPanel.RowCount = 3
            Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
            Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
            Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
            Me.TableLayoutPanel.Controls.Add(Me.chk0, 0, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk1, 1, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk2, 2, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk3, 3, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk4, 4, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk5, 0, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk6, 1, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk7, 2, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk8, 3, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk9, 4, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk10, 0, 2)
            Me.TableLayoutPanel.Controls.Add(Me.chk11, 1, 2)
            Me.TableLayoutPanel.Controls.Add(Me.chk12, 2, 2)
            Me.TableLayoutPanel.Controls.Add(Me.chk13, 3, 2)
            Me.TableLayoutPanel.Controls.Add(Me.chk14, 4, 2)
            Me.TableLayoutPanel.Location = New System.Drawing.Point(3, 3)
            Me.TableLayoutPanel.Name = "TableLayoutPanel"
            Me.TableLayoutPanel.Size = New System.Drawing.Size(274, 66)
            '
            'chk0
            '
            Me.chk0.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk0.AutoSize = True
            Me.chk0.Name = "chk0"
            Me.chk0.Text = "-5"
            Me.chk0.UseVisualStyleBackColor = True
            '
            'chk1
            '
            Me.chk1.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk1.AutoSize = True
            Me.chk1.Name = "chk1"
            Me.chk1.Text = "-4"
            Me.chk1.UseVisualStyleBackColor = True
            '
            'chk2
            '
            Me.chk2.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk2.AutoSize = True
            Me.chk2.Name = "chk2"
            Me.chk2.Text = "-3"
            Me.chk2.UseVisualStyleBackColor = True
            '
            'chk3
            '
            Me.chk3.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk3.AutoSize = True
            Me.chk3.Name = "chk3"
            Me.chk3.Text = "-2"
            Me.chk3.UseVisualStyleBackColor = True
            '
            'chk4
            '
            Me.chk4.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk4.AutoSize = True
            Me.chk4.Name = "chk4"
            Me.chk4.Text = "-1"
            Me.chk4.UseVisualStyleBackColor = True
            '
            'chk5
            '
            Me.chk5.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk5.AutoSize = True
            Me.chk5.Name = "chk5"
            Me.chk5.Text = "0"
            Me.chk5.UseVisualStyleBackColor = True
            '
            'chk6
            '
            Me.chk6.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk6.AutoSize = True
            Me.chk6.Name = "chk6"
            Me.chk6.Text = "1"
            Me.chk6.UseVisualStyleBackColor = True
            '
            'chk7
            '
            Me.chk7.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk7.AutoSize = True
            Me.chk7.Name = "chk7"
            Me.chk7.Text = "2"
            Me.chk7.UseVisualStyleBackColor = True
            '
            'chk8
            '
            Me.chk8.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk8.AutoSize = True
            Me.chk8.Name = "chk8"
            Me.chk8.Text = "3"
            Me.chk8.UseVisualStyleBackColor = True
            '
            'chk9
            '
            Me.chk9.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk9.AutoSize = True
            Me.chk9.Name = "chk9"
            Me.chk9.Text = "4"
            Me.chk9.UseVisualStyleBackColor = True
            '
            'chk10
            '
            Me.chk10.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk10.AutoSize = True
            Me.chk10.Name = "chk10"
            Me.chk10.Text = "5"
            Me.chk10.UseVisualStyleBackColor = True
            '
            'chk11
            '
            Me.chk11.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk11.AutoSize = True
            Me.chk11.Name = "chk11"
            Me.chk11.Text = "6"
            Me.chk11.UseVisualStyleBackColor = True
            '
            'chk12
            '
            Me.chk12.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk12.AutoSize = True
            Me.chk12.Name = "chk12"
            Me.chk12.Text = "7"
            Me.chk12.UseVisualStyleBackColor = True
            '
            'chk13
            '
            Me.chk13.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk13.AutoSize = True
            Me.chk13.Name = "chk13"
            Me.chk13.Text = "8"
            Me.chk13.UseVisualStyleBackColor = True
            '
            'chk14
            '
            Me.chk14.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.chk14.AutoSize = True
            Me.chk14.Name = "chk14"
            Me.chk14.Text = "9"
            Me.chk14.UseVisualStyleBackColor = True
            '
            'EditorExponentsControl2
            '
            Me.Controls.Add(Me.TableLayoutPanel)
            Me.Controls.Add(Me.ButtonOk)
            Me.Name = "EditorExponentsControl2"
            Me.Size = New System.Drawing.Size(280, 102)
            Me.TableLayoutPanel.ResumeLayout(False)
            Me.TableLayoutPanel.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
