<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),  _
 System.CLSCompliant(False)> _
Partial Public Class Introduction
	Inherits Crownwood.DotNetMagic.Forms.WizardDialog

	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Introduction))
		Me.WizardPage1 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.LabelPage1 = New System.Windows.Forms.Label()
		Me.WizardPage2 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage2 = New System.Windows.Forms.PictureBox()
		Me.LabelPage2 = New System.Windows.Forms.Label()
		Me.WizardPage3 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage3 = New System.Windows.Forms.PictureBox()
		Me.LabelPage3 = New System.Windows.Forms.Label()
		Me.WizardPage4 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage4c = New System.Windows.Forms.PictureBox()
		Me.PictureBoxPage4b = New System.Windows.Forms.PictureBox()
		Me.PictureBoxPage4a = New System.Windows.Forms.PictureBox()
		Me.LabelPage4 = New System.Windows.Forms.Label()
		Me.WizardPage5 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage5 = New System.Windows.Forms.PictureBox()
		Me.LabelPage5 = New System.Windows.Forms.Label()
		Me.WizardPage6 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage6 = New System.Windows.Forms.PictureBox()
		Me.LabelPage6 = New System.Windows.Forms.Label()
		Me.WizardPage7 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.PictureBoxPage7 = New System.Windows.Forms.PictureBox()
		Me.LabelPage7 = New System.Windows.Forms.Label()
		Me.WizardPage8 = New Crownwood.DotNetMagic.Controls.WizardPage()
		Me.LabelPage8 = New System.Windows.Forms.Label()
		Me.WizardPage1.SuspendLayout()
		Me.WizardPage2.SuspendLayout()
		CType(Me.PictureBoxPage2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage3.SuspendLayout()
		CType(Me.PictureBoxPage3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage4.SuspendLayout()
		CType(Me.PictureBoxPage4c, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBoxPage4b, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBoxPage4a, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage5.SuspendLayout()
		CType(Me.PictureBoxPage5, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage6.SuspendLayout()
		CType(Me.PictureBoxPage6, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage7.SuspendLayout()
		CType(Me.PictureBoxPage7, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.WizardPage8.SuspendLayout()
		Me.SuspendLayout()
		'
		'WizardControl
		'
		Me.WizardControlField.HeaderPanel.BackColor = System.Drawing.SystemColors.Window
		Me.WizardControlField.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
		Me.WizardControlField.HeaderPanel.Location = New System.Drawing.Point(0, 0)
		Me.WizardControlField.HeaderPanel.Name = "_panelTop"
		Me.WizardControlField.HeaderPanel.Size = New System.Drawing.Size(472, 59)
		Me.WizardControlField.HeaderPanel.TabIndex = 1
		Me.WizardControlField.Picture = CType(My.Resources.math_logo, System.Drawing.Image)
		Me.WizardControlField.SelectedIndex = 0
		Me.WizardControlField.ShowFinishButton = Crownwood.DotNetMagic.Controls.Status.No
		Me.WizardControlField.Size = New System.Drawing.Size(472, 366)
		Me.WizardControlField.Style = Crownwood.DotNetMagic.Common.VisualStyle.Plain
		Me.WizardControlField.Title = "Introduction to Math Resource Studio"
		Me.WizardControlField.TrailerPanel.BackColor = System.Drawing.SystemColors.Control
		Me.WizardControlField.TrailerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.WizardControlField.TrailerPanel.Location = New System.Drawing.Point(0, 318)
		Me.WizardControlField.TrailerPanel.Name = "_panelBottom"
		Me.WizardControlField.TrailerPanel.Size = New System.Drawing.Size(472, 48)
		Me.WizardControlField.TrailerPanel.TabIndex = 2
		Me.WizardControlField.WizardPages.AddRange(New Crownwood.DotNetMagic.Controls.WizardPage() {Me.WizardPage1, Me.WizardPage2, Me.WizardPage3, Me.WizardPage4, Me.WizardPage5, Me.WizardPage6, Me.WizardPage7, Me.WizardPage8})
		'
		'WizardPage1
		'
		Me.WizardPage1.CaptionTitle = "(Page Title)"
		Me.WizardPage1.Controls.Add(Me.LabelPage1)
		Me.WizardPage1.FullPage = False
		Me.WizardPage1.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage1.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage1.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage1.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage1.Name = "WizardPage1"
		Me.WizardPage1.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage1.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage1.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage1.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage1.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage1.SubTitle = "Welcome to Math Resource Studio"
		Me.WizardPage1.TabIndex = 3
		Me.WizardPage1.ToolTip = "Page"
		'
		'LabelPage1
		'
		Me.LabelPage1.Font = New System.Drawing.Font("Tahoma", 8.25!)
		Me.LabelPage1.Location = New System.Drawing.Point(20, 20)
		Me.LabelPage1.Name = "LabelPage1"
		Me.LabelPage1.Size = New System.Drawing.Size(400, 217)
		Me.LabelPage1.TabIndex = 0
		Me.LabelPage1.Text = resources.GetString("LabelPage1.Text")
		'
		'WizardPage2
		'
		Me.WizardPage2.CaptionTitle = "(Page Title)"
		Me.WizardPage2.Controls.Add(Me.PictureBoxPage2)
		Me.WizardPage2.Controls.Add(Me.LabelPage2)
		Me.WizardPage2.FullPage = False
		Me.WizardPage2.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage2.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage2.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage2.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage2.Name = "WizardPage2"
		Me.WizardPage2.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage2.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage2.Selected = False
		Me.WizardPage2.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage2.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage2.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage2.SubTitle = "Exercise Sets"
		Me.WizardPage2.TabIndex = 4
		Me.WizardPage2.ToolTip = "Page"
		'
		'PictureBoxPage2
		'
		Me.PictureBoxPage2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PictureBoxPage2.Image = CType(My.Resources.intro_exercise_sets, System.Drawing.Image)
		Me.PictureBoxPage2.Location = New System.Drawing.Point(277, 23)
		Me.PictureBoxPage2.Name = "PictureBoxPage2"
		Me.PictureBoxPage2.Size = New System.Drawing.Size(172, 210)
		Me.PictureBoxPage2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBoxPage2.TabIndex = 1
		Me.PictureBoxPage2.TabStop = False
		'
		'LabelPage2
		'
		Me.LabelPage2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage2.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage2.Name = "LabelPage2"
		Me.LabelPage2.Size = New System.Drawing.Size(248, 227)
		Me.LabelPage2.TabIndex = 0
		Me.LabelPage2.Text = resources.GetString("LabelPage2.Text")
		'
		'WizardPage3
		'
		Me.WizardPage3.CaptionTitle = "(Page Title)"
		Me.WizardPage3.Controls.Add(Me.PictureBoxPage3)
		Me.WizardPage3.Controls.Add(Me.LabelPage3)
		Me.WizardPage3.FullPage = False
		Me.WizardPage3.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage3.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage3.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage3.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage3.Name = "WizardPage3"
		Me.WizardPage3.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage3.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage3.Selected = False
		Me.WizardPage3.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage3.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage3.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage3.SubTitle = "Design Elements"
		Me.WizardPage3.TabIndex = 5
		Me.WizardPage3.ToolTip = "Page"
		'
		'PictureBoxPage3
		'
		Me.PictureBoxPage3.Image = CType(My.Resources.intro_design_elements, System.Drawing.Image)
		Me.PictureBoxPage3.Location = New System.Drawing.Point(398, 23)
		Me.PictureBoxPage3.Name = "PictureBoxPage3"
		Me.PictureBoxPage3.Size = New System.Drawing.Size(24, 217)
		Me.PictureBoxPage3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBoxPage3.TabIndex = 3
		Me.PictureBoxPage3.TabStop = False
		'
		'LabelPage3
		'
		Me.LabelPage3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage3.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage3.Name = "LabelPage3"
		Me.LabelPage3.Size = New System.Drawing.Size(342, 217)
		Me.LabelPage3.TabIndex = 2
		Me.LabelPage3.Text = resources.GetString("LabelPage3.Text")
		'
		'WizardPage4
		'
		Me.WizardPage4.CaptionTitle = "(Page Title)"
		Me.WizardPage4.Controls.Add(Me.PictureBoxPage4c)
		Me.WizardPage4.Controls.Add(Me.PictureBoxPage4b)
		Me.WizardPage4.Controls.Add(Me.PictureBoxPage4a)
		Me.WizardPage4.Controls.Add(Me.LabelPage4)
		Me.WizardPage4.FullPage = False
		Me.WizardPage4.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage4.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage4.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage4.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage4.Name = "WizardPage4"
		Me.WizardPage4.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage4.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage4.Selected = False
		Me.WizardPage4.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage4.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage4.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage4.SubTitle = "Generate New Exercises and Show Answers"
		Me.WizardPage4.TabIndex = 6
		Me.WizardPage4.ToolTip = "Page"
		'
		'PictureBoxPage4c
		'
		Me.PictureBoxPage4c.Image = CType(My.Resources.intro_show_answers, System.Drawing.Image)
		Me.PictureBoxPage4c.Location = New System.Drawing.Point(395, 179)
		Me.PictureBoxPage4c.Name = "PictureBoxPage4c"
		Me.PictureBoxPage4c.Size = New System.Drawing.Size(28, 21)
		Me.PictureBoxPage4c.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.PictureBoxPage4c.TabIndex = 5
		Me.PictureBoxPage4c.TabStop = False
		'
		'PictureBoxPage4b
		'
		Me.PictureBoxPage4b.Image = CType(My.Resources.intro_generate_sets, System.Drawing.Image)
		Me.PictureBoxPage4b.Location = New System.Drawing.Point(395, 108)
		Me.PictureBoxPage4b.Name = "PictureBoxPage4b"
		Me.PictureBoxPage4b.Size = New System.Drawing.Size(33, 22)
		Me.PictureBoxPage4b.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.PictureBoxPage4b.TabIndex = 4
		Me.PictureBoxPage4b.TabStop = False
		'
		'PictureBoxPage4a
		'
		Me.PictureBoxPage4a.Image = CType(My.Resources.intro_generate_active_set, System.Drawing.Image)
		Me.PictureBoxPage4a.Location = New System.Drawing.Point(395, 37)
		Me.PictureBoxPage4a.Name = "PictureBoxPage4a"
		Me.PictureBoxPage4a.Size = New System.Drawing.Size(26, 22)
		Me.PictureBoxPage4a.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.PictureBoxPage4a.TabIndex = 3
		Me.PictureBoxPage4a.TabStop = False
		'
		'LabelPage4
		'
		Me.LabelPage4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage4.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage4.Name = "LabelPage4"
		Me.LabelPage4.Size = New System.Drawing.Size(347, 217)
		Me.LabelPage4.TabIndex = 2
		Me.LabelPage4.Text = resources.GetString("LabelPage4.Text")
		'
		'WizardPage5
		'
		Me.WizardPage5.CaptionTitle = "(Page Title)"
		Me.WizardPage5.Controls.Add(Me.PictureBoxPage5)
		Me.WizardPage5.Controls.Add(Me.LabelPage5)
		Me.WizardPage5.FullPage = False
		Me.WizardPage5.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage5.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage5.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage5.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage5.Name = "WizardPage5"
		Me.WizardPage5.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage5.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage5.Selected = False
		Me.WizardPage5.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage5.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage5.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage5.SubTitle = "The Options Pane"
		Me.WizardPage5.TabIndex = 7
		Me.WizardPage5.ToolTip = "Page"
		'
		'PictureBoxPage5
		'
		Me.PictureBoxPage5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PictureBoxPage5.Image = CType(My.Resources.intro_options_pane, System.Drawing.Image)
		Me.PictureBoxPage5.Location = New System.Drawing.Point(273, 23)
		Me.PictureBoxPage5.Name = "PictureBoxPage5"
		Me.PictureBoxPage5.Size = New System.Drawing.Size(182, 224)
		Me.PictureBoxPage5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBoxPage5.TabIndex = 6
		Me.PictureBoxPage5.TabStop = False
		'
		'LabelPage5
		'
		Me.LabelPage5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage5.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage5.Name = "LabelPage5"
		Me.LabelPage5.Size = New System.Drawing.Size(244, 238)
		Me.LabelPage5.TabIndex = 5
		Me.LabelPage5.Text = resources.GetString("LabelPage5.Text")
		'
		'WizardPage6
		'
		Me.WizardPage6.CaptionTitle = "(Page Title)"
		Me.WizardPage6.Controls.Add(Me.PictureBoxPage6)
		Me.WizardPage6.Controls.Add(Me.LabelPage6)
		Me.WizardPage6.FullPage = False
		Me.WizardPage6.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage6.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage6.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage6.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage6.Name = "WizardPage6"
		Me.WizardPage6.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage6.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage6.Selected = False
		Me.WizardPage6.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage6.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage6.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage6.SubTitle = "The Format Menu"
		Me.WizardPage6.TabIndex = 8
		Me.WizardPage6.ToolTip = "Page"
		'
		'PictureBoxPage6
		'
		Me.PictureBoxPage6.Image = CType(My.Resources.intro_format_menu, System.Drawing.Image)
		Me.PictureBoxPage6.Location = New System.Drawing.Point(272, 23)
		Me.PictureBoxPage6.Name = "PictureBoxPage6"
		Me.PictureBoxPage6.Size = New System.Drawing.Size(177, 205)
		Me.PictureBoxPage6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBoxPage6.TabIndex = 6
		Me.PictureBoxPage6.TabStop = False
		'
		'LabelPage6
		'
		Me.LabelPage6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage6.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage6.Name = "LabelPage6"
		Me.LabelPage6.Size = New System.Drawing.Size(243, 217)
		Me.LabelPage6.TabIndex = 5
		Me.LabelPage6.Text = resources.GetString("LabelPage6.Text")
		'
		'WizardPage7
		'
		Me.WizardPage7.CaptionTitle = "(Page Title)"
		Me.WizardPage7.Controls.Add(Me.PictureBoxPage7)
		Me.WizardPage7.Controls.Add(Me.LabelPage7)
		Me.WizardPage7.FullPage = False
		Me.WizardPage7.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage7.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage7.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage7.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage7.Name = "WizardPage7"
		Me.WizardPage7.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage7.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage7.Selected = False
		Me.WizardPage7.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage7.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage7.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage7.SubTitle = "The Print Dialog"
		Me.WizardPage7.TabIndex = 9
		Me.WizardPage7.ToolTip = "Page"
		'
		'PictureBoxPage7
		'
		Me.PictureBoxPage7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PictureBoxPage7.Image = CType(My.Resources.intro_print, System.Drawing.Image)
		Me.PictureBoxPage7.Location = New System.Drawing.Point(244, 23)
		Me.PictureBoxPage7.Name = "PictureBoxPage7"
		Me.PictureBoxPage7.Size = New System.Drawing.Size(205, 162)
		Me.PictureBoxPage7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBoxPage7.TabIndex = 6
		Me.PictureBoxPage7.TabStop = False
		'
		'LabelPage7
		'
		Me.LabelPage7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage7.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage7.Name = "LabelPage7"
		Me.LabelPage7.Size = New System.Drawing.Size(215, 217)
		Me.LabelPage7.TabIndex = 5
		Me.LabelPage7.Text = resources.GetString("LabelPage7.Text")
		'
		'WizardPage8
		'
		Me.WizardPage8.CaptionTitle = "(Page Title)"
		Me.WizardPage8.Controls.Add(Me.LabelPage8)
		Me.WizardPage8.FullPage = False
		Me.WizardPage8.InactiveBackColor = System.Drawing.Color.Empty
		Me.WizardPage8.InactiveTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage8.InactiveTextColor = System.Drawing.Color.Empty
		Me.WizardPage8.Location = New System.Drawing.Point(0, 0)
		Me.WizardPage8.Name = "WizardPage8"
		Me.WizardPage8.Padding = New System.Windows.Forms.Padding(20)
		Me.WizardPage8.SelectBackColor = System.Drawing.Color.Empty
		Me.WizardPage8.Selected = False
		Me.WizardPage8.SelectTextBackColor = System.Drawing.Color.Empty
		Me.WizardPage8.SelectTextColor = System.Drawing.Color.Empty
		Me.WizardPage8.Size = New System.Drawing.Size(472, 259)
		Me.WizardPage8.SubTitle = "Start Using Math Resource Studio"
		Me.WizardPage8.TabIndex = 10
		Me.WizardPage8.ToolTip = "Page"
		'
		'LabelPage8
		'
		Me.LabelPage8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelPage8.Location = New System.Drawing.Point(23, 20)
		Me.LabelPage8.Name = "LabelPage8"
		Me.LabelPage8.Size = New System.Drawing.Size(426, 217)
		Me.LabelPage8.TabIndex = 5
		Me.LabelPage8.Text = resources.GetString("LabelPage8.Text")
		'
		'Introduction
		'
		Me.ClientSize = New System.Drawing.Size(472, 366)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Introduction"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Style = Crownwood.DotNetMagic.Common.VisualStyle.Plain
		Me.Text = "Introduction"
		Me.TitleMode = Crownwood.DotNetMagic.Forms.WizardDialog.TitleModes.Steps
		Me.WizardPage1.ResumeLayout(False)
		Me.WizardPage2.ResumeLayout(False)
		Me.WizardPage2.PerformLayout()
		CType(Me.PictureBoxPage2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage3.ResumeLayout(False)
		Me.WizardPage3.PerformLayout()
		CType(Me.PictureBoxPage3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage4.ResumeLayout(False)
		CType(Me.PictureBoxPage4c, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBoxPage4b, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBoxPage4a, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage5.ResumeLayout(False)
		Me.WizardPage5.PerformLayout()
		CType(Me.PictureBoxPage5, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage6.ResumeLayout(False)
		Me.WizardPage6.PerformLayout()
		CType(Me.PictureBoxPage6, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage7.ResumeLayout(False)
		Me.WizardPage7.PerformLayout()
		CType(Me.PictureBoxPage7, System.ComponentModel.ISupportInitialize).EndInit()
		Me.WizardPage8.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents LabelPage1 As System.Windows.Forms.Label
	Friend WithEvents WizardPage2 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage3 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage4 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage5 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage6 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage7 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents WizardPage8 As Crownwood.DotNetMagic.Controls.WizardPage
	Friend WithEvents PictureBoxPage2 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage2 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage3 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage3 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage4a As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage4 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage5 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage5 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage6 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage6 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage7 As System.Windows.Forms.PictureBox
	Friend WithEvents LabelPage7 As System.Windows.Forms.Label
	Friend WithEvents LabelPage8 As System.Windows.Forms.Label
	Friend WithEvents PictureBoxPage4c As System.Windows.Forms.PictureBox
	Friend WithEvents PictureBoxPage4b As System.Windows.Forms.PictureBox
	Friend WithEvents WizardPage1 As Crownwood.DotNetMagic.Controls.WizardPage
End Class
