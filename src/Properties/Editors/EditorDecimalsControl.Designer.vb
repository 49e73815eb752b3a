Namespace Properties.Editors

    Partial Class EditorDecimalsControl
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
        Friend WithEvents chk4 As System.Windows.Forms.CheckBox
        Friend WithEvents chk5 As System.Windows.Forms.CheckBox
        Friend WithEvents chk0 As System.Windows.Forms.CheckBox
        Friend WithEvents chk1 As System.Windows.Forms.CheckBox
        Friend WithEvents chk2 As System.Windows.Forms.CheckBox
        Friend WithEvents chk3 As System.Windows.Forms.CheckBox

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorDecimalsControl))
            Me.ButtonOk = New System.Windows.Forms.Button
            Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
            Me.chk3 = New System.Windows.Forms.CheckBox
            Me.chk4 = New System.Windows.Forms.CheckBox
            Me.chk5 = New System.Windows.Forms.CheckBox
            Me.chk0 = New System.Windows.Forms.CheckBox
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
            Me.TableLayoutPanel.Controls.Add(Me.chk3, 0, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk4, 1, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk5, 2, 1)
            Me.TableLayoutPanel.Controls.Add(Me.chk0, 0, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk1, 1, 0)
            Me.TableLayoutPanel.Controls.Add(Me.chk2, 2, 0)
            Me.TableLayoutPanel.Name = "TableLayoutPanel"
            '
            'chk3
            '
            resources.ApplyResources(Me.chk3, "chk3")
            Me.chk3.Name = "chk3"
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
            'chk0
            '
            resources.ApplyResources(Me.chk0, "chk0")
            Me.chk0.Name = "chk0"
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
            'EditorDecimalsControl
            '
            Me.Controls.Add(Me.TableLayoutPanel)
            Me.Controls.Add(Me.ButtonOk)
            Me.Name = "EditorDecimalsControl"
            resources.ApplyResources(Me, "$this")
            Me.TableLayoutPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
