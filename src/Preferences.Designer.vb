<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preferences))
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPageDivision = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxMultiplicationOf = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PictureBoxDivisionEuropean = New System.Windows.Forms.PictureBox
        Me.PictureBoxDivisionStandard = New System.Windows.Forms.PictureBox
        Me.RadioButtonSpanish = New System.Windows.Forms.RadioButton
        Me.RadioButtonStandard = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.RadioButtonSlash = New System.Windows.Forms.RadioButton
        Me.PictureBoxColon = New System.Windows.Forms.PictureBox
        Me.PictureBoxObelus = New System.Windows.Forms.PictureBox
        Me.RadioButtonColon = New System.Windows.Forms.RadioButton
        Me.RadioButtonObelus = New System.Windows.Forms.RadioButton
        Me.TabPageDefaults = New System.Windows.Forms.TabPage
        Me.CheckBoxResetExerciseSets = New System.Windows.Forms.CheckBox
        Me.CheckBoxResetDocument = New System.Windows.Forms.CheckBox
        Me.CheckBoxResetApplication = New System.Windows.Forms.CheckBox
        Me.TabPageBackup = New System.Windows.Forms.TabPage
        Me.ComboReminderInterval = New System.Windows.Forms.ComboBox
        Me.lblBackupInterval = New System.Windows.Forms.Label
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.TabControl.SuspendLayout()
        Me.TabPageDivision.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBoxDivisionEuropean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxDivisionStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxColon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxObelus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDefaults.SuspendLayout()
        Me.TabPageBackup.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPageDivision)
        Me.TabControl.Controls.Add(Me.TabPageDefaults)
        Me.TabControl.Controls.Add(Me.TabPageBackup)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPageDivision
        '
        Me.TabPageDivision.BackColor = System.Drawing.Color.Transparent
        Me.TabPageDivision.Controls.Add(Me.GroupBox3)
        Me.TabPageDivision.Controls.Add(Me.GroupBox2)
        Me.TabPageDivision.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.TabPageDivision, "TabPageDivision")
        Me.TabPageDivision.Name = "TabPageDivision"
        Me.TabPageDivision.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.TextBoxMultiplicationOf)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextBoxMultiplicationOf
        '
        resources.ApplyResources(Me.TextBoxMultiplicationOf, "TextBoxMultiplicationOf")
        Me.TextBoxMultiplicationOf.Name = "TextBoxMultiplicationOf"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBoxDivisionEuropean)
        Me.GroupBox2.Controls.Add(Me.PictureBoxDivisionStandard)
        Me.GroupBox2.Controls.Add(Me.RadioButtonSpanish)
        Me.GroupBox2.Controls.Add(Me.RadioButtonStandard)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'PictureBoxDivisionEuropean
        '
        Me.PictureBoxDivisionEuropean.Image = My.Resources.Resources.division_european
        resources.ApplyResources(Me.PictureBoxDivisionEuropean, "PictureBoxDivisionEuropean")
        Me.PictureBoxDivisionEuropean.Name = "PictureBoxDivisionEuropean"
        Me.PictureBoxDivisionEuropean.TabStop = False
        '
        'PictureBoxDivisionStandard
        '
        Me.PictureBoxDivisionStandard.Image = My.Resources.Resources.division_standard
        resources.ApplyResources(Me.PictureBoxDivisionStandard, "PictureBoxDivisionStandard")
        Me.PictureBoxDivisionStandard.Name = "PictureBoxDivisionStandard"
        Me.PictureBoxDivisionStandard.TabStop = False
        '
        'RadioButtonSpanish
        '
        resources.ApplyResources(Me.RadioButtonSpanish, "RadioButtonSpanish")
        Me.RadioButtonSpanish.Name = "RadioButtonSpanish"
        Me.RadioButtonSpanish.UseVisualStyleBackColor = True
        '
        'RadioButtonStandard
        '
        resources.ApplyResources(Me.RadioButtonStandard, "RadioButtonStandard")
        Me.RadioButtonStandard.Checked = True
        Me.RadioButtonStandard.Name = "RadioButtonStandard"
        Me.RadioButtonStandard.TabStop = True
        Me.RadioButtonStandard.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSlash)
        Me.GroupBox1.Controls.Add(Me.PictureBoxColon)
        Me.GroupBox1.Controls.Add(Me.PictureBoxObelus)
        Me.GroupBox1.Controls.Add(Me.RadioButtonColon)
        Me.GroupBox1.Controls.Add(Me.RadioButtonObelus)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.slash_division
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'RadioButtonSlash
        '
        resources.ApplyResources(Me.RadioButtonSlash, "RadioButtonSlash")
        Me.RadioButtonSlash.Name = "RadioButtonSlash"
        Me.RadioButtonSlash.UseVisualStyleBackColor = True
        '
        'PictureBoxColon
        '
        Me.PictureBoxColon.Image = My.Resources.Resources.colon_division
        resources.ApplyResources(Me.PictureBoxColon, "PictureBoxColon")
        Me.PictureBoxColon.Name = "PictureBoxColon"
        Me.PictureBoxColon.TabStop = False
        '
        'PictureBoxObelus
        '
        Me.PictureBoxObelus.Image = My.Resources.Resources.obelus_division
        resources.ApplyResources(Me.PictureBoxObelus, "PictureBoxObelus")
        Me.PictureBoxObelus.Name = "PictureBoxObelus"
        Me.PictureBoxObelus.TabStop = False
        '
        'RadioButtonColon
        '
        resources.ApplyResources(Me.RadioButtonColon, "RadioButtonColon")
        Me.RadioButtonColon.Name = "RadioButtonColon"
        Me.RadioButtonColon.UseVisualStyleBackColor = True
        '
        'RadioButtonObelus
        '
        resources.ApplyResources(Me.RadioButtonObelus, "RadioButtonObelus")
        Me.RadioButtonObelus.Checked = True
        Me.RadioButtonObelus.Name = "RadioButtonObelus"
        Me.RadioButtonObelus.TabStop = True
        Me.RadioButtonObelus.UseVisualStyleBackColor = True
        '
        'TabPageDefaults
        '
        Me.TabPageDefaults.BackColor = System.Drawing.Color.Transparent
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetExerciseSets)
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetDocument)
        Me.TabPageDefaults.Controls.Add(Me.CheckBoxResetApplication)
        resources.ApplyResources(Me.TabPageDefaults, "TabPageDefaults")
        Me.TabPageDefaults.Name = "TabPageDefaults"
        Me.TabPageDefaults.UseVisualStyleBackColor = True
        '
        'CheckBoxResetExerciseSets
        '
        resources.ApplyResources(Me.CheckBoxResetExerciseSets, "CheckBoxResetExerciseSets")
        Me.CheckBoxResetExerciseSets.Name = "CheckBoxResetExerciseSets"
        Me.CheckBoxResetExerciseSets.UseVisualStyleBackColor = True
        '
        'CheckBoxResetDocument
        '
        resources.ApplyResources(Me.CheckBoxResetDocument, "CheckBoxResetDocument")
        Me.CheckBoxResetDocument.Name = "CheckBoxResetDocument"
        Me.CheckBoxResetDocument.UseVisualStyleBackColor = True
        '
        'CheckBoxResetApplication
        '
        resources.ApplyResources(Me.CheckBoxResetApplication, "CheckBoxResetApplication")
        Me.CheckBoxResetApplication.Name = "CheckBoxResetApplication"
        Me.CheckBoxResetApplication.UseVisualStyleBackColor = True
        '
        'TabPageBackup
        '
        Me.TabPageBackup.Controls.Add(Me.ComboReminderInterval)
        Me.TabPageBackup.Controls.Add(Me.lblBackupInterval)
        resources.ApplyResources(Me.TabPageBackup, "TabPageBackup")
        Me.TabPageBackup.Name = "TabPageBackup"
        Me.TabPageBackup.UseVisualStyleBackColor = True
        '
        'ComboReminderInterval
        '
        Me.ComboReminderInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboReminderInterval, "ComboReminderInterval")
        Me.ComboReminderInterval.Name = "ComboReminderInterval"
        '
        'lblBackupInterval
        '
        resources.ApplyResources(Me.lblBackupInterval, "lblBackupInterval")
        Me.lblBackupInterval.Name = "lblBackupInterval"
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'Preferences
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preferences"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TabControl.ResumeLayout(False)
        Me.TabPageDivision.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBoxDivisionEuropean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxDivisionStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxColon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxObelus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDefaults.ResumeLayout(False)
        Me.TabPageBackup.ResumeLayout(False)
        Me.TabPageBackup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDivision As System.Windows.Forms.TabPage
    Friend WithEvents TabPageDefaults As System.Windows.Forms.TabPage
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxResetExerciseSets As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxResetDocument As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxResetApplication As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSpanish As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonStandard As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonColon As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonObelus As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBoxColon As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxObelus As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxDivisionEuropean As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxDivisionStandard As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonSlash As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMultiplicationOf As System.Windows.Forms.TextBox
    Friend WithEvents TabPageBackup As System.Windows.Forms.TabPage
    Friend WithEvents ComboReminderInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblBackupInterval As System.Windows.Forms.Label
End Class
