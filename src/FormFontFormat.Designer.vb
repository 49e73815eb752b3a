<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFontFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFontFormat))
        Me.GroupBoxApply = New System.Windows.Forms.GroupBox
        Me.CheckBoxQuotes = New System.Windows.Forms.CheckBox
        Me.CheckBoxNumbering = New System.Windows.Forms.CheckBox
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox
        Me.CheckBoxTextBlocks = New System.Windows.Forms.CheckBox
        Me.CheckBoxTitles = New System.Windows.Forms.CheckBox
        Me.CheckBoxAnswerBanks = New System.Windows.Forms.CheckBox
        Me.CheckBoxInstructions = New System.Windows.Forms.CheckBox
        Me.CheckBoxExercises = New System.Windows.Forms.CheckBox
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxFont = New System.Windows.Forms.GroupBox
        Me.CheckBoxUnderline = New System.Windows.Forms.CheckBox
        Me.PanelSample = New System.Windows.Forms.Panel
        Me.LabelSampleText = New System.Windows.Forms.Label
        Me.LabelSample = New System.Windows.Forms.Label
        Me.LabelFontSize = New System.Windows.Forms.Label
        Me.LabelFontStyle = New System.Windows.Forms.Label
        Me.LabelFont = New System.Windows.Forms.Label
        Me.ComboBoxSizes = New System.Windows.Forms.ComboBox
        Me.ComboBoxStyle = New System.Windows.Forms.ComboBox
        Me.ComboBoxFonts = New System.Windows.Forms.ComboBox
        Me.LabelInfo = New System.Windows.Forms.Label
        Me.GroupBoxApply.SuspendLayout()
        Me.GroupBoxFont.SuspendLayout()
        Me.PanelSample.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxApply
        '
        resources.ApplyResources(Me.GroupBoxApply, "GroupBoxApply")
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxQuotes)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxNumbering)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxAll)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxTextBlocks)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxTitles)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxAnswerBanks)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxInstructions)
        Me.GroupBoxApply.Controls.Add(Me.CheckBoxExercises)
        Me.GroupBoxApply.Name = "GroupBoxApply"
        Me.GroupBoxApply.TabStop = False
        '
        'CheckBoxQuotes
        '
        resources.ApplyResources(Me.CheckBoxQuotes, "CheckBoxQuotes")
        Me.CheckBoxQuotes.Name = "CheckBoxQuotes"
        Me.CheckBoxQuotes.UseVisualStyleBackColor = True
        '
        'CheckBoxNumbering
        '
        resources.ApplyResources(Me.CheckBoxNumbering, "CheckBoxNumbering")
        Me.CheckBoxNumbering.Name = "CheckBoxNumbering"
        Me.CheckBoxNumbering.UseVisualStyleBackColor = True
        '
        'CheckBoxAll
        '
        resources.ApplyResources(Me.CheckBoxAll, "CheckBoxAll")
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.UseVisualStyleBackColor = True
        '
        'CheckBoxTextBlocks
        '
        resources.ApplyResources(Me.CheckBoxTextBlocks, "CheckBoxTextBlocks")
        Me.CheckBoxTextBlocks.Name = "CheckBoxTextBlocks"
        Me.CheckBoxTextBlocks.UseVisualStyleBackColor = True
        '
        'CheckBoxTitles
        '
        resources.ApplyResources(Me.CheckBoxTitles, "CheckBoxTitles")
        Me.CheckBoxTitles.Name = "CheckBoxTitles"
        Me.CheckBoxTitles.UseVisualStyleBackColor = True
        '
        'CheckBoxAnswerBanks
        '
        resources.ApplyResources(Me.CheckBoxAnswerBanks, "CheckBoxAnswerBanks")
        Me.CheckBoxAnswerBanks.Name = "CheckBoxAnswerBanks"
        Me.CheckBoxAnswerBanks.UseVisualStyleBackColor = True
        '
        'CheckBoxInstructions
        '
        resources.ApplyResources(Me.CheckBoxInstructions, "CheckBoxInstructions")
        Me.CheckBoxInstructions.Name = "CheckBoxInstructions"
        Me.CheckBoxInstructions.UseVisualStyleBackColor = True
        '
        'CheckBoxExercises
        '
        resources.ApplyResources(Me.CheckBoxExercises, "CheckBoxExercises")
        Me.CheckBoxExercises.Name = "CheckBoxExercises"
        Me.CheckBoxExercises.UseVisualStyleBackColor = True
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
        'GroupBoxFont
        '
        Me.GroupBoxFont.Controls.Add(Me.CheckBoxUnderline)
        Me.GroupBoxFont.Controls.Add(Me.PanelSample)
        Me.GroupBoxFont.Controls.Add(Me.LabelSample)
        Me.GroupBoxFont.Controls.Add(Me.LabelFontSize)
        Me.GroupBoxFont.Controls.Add(Me.LabelFontStyle)
        Me.GroupBoxFont.Controls.Add(Me.LabelFont)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxSizes)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxStyle)
        Me.GroupBoxFont.Controls.Add(Me.ComboBoxFonts)
        resources.ApplyResources(Me.GroupBoxFont, "GroupBoxFont")
        Me.GroupBoxFont.Name = "GroupBoxFont"
        Me.GroupBoxFont.TabStop = False
        '
        'CheckBoxUnderline
        '
        resources.ApplyResources(Me.CheckBoxUnderline, "CheckBoxUnderline")
        Me.CheckBoxUnderline.Name = "CheckBoxUnderline"
        Me.CheckBoxUnderline.UseVisualStyleBackColor = True
        '
        'PanelSample
        '
        Me.PanelSample.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelSample.Controls.Add(Me.LabelSampleText)
        resources.ApplyResources(Me.PanelSample, "PanelSample")
        Me.PanelSample.Name = "PanelSample"
        '
        'LabelSampleText
        '
        Me.LabelSampleText.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.LabelSampleText, "LabelSampleText")
        Me.LabelSampleText.Name = "LabelSampleText"
        '
        'LabelSample
        '
        resources.ApplyResources(Me.LabelSample, "LabelSample")
        Me.LabelSample.Name = "LabelSample"
        '
        'LabelFontSize
        '
        resources.ApplyResources(Me.LabelFontSize, "LabelFontSize")
        Me.LabelFontSize.Name = "LabelFontSize"
        '
        'LabelFontStyle
        '
        resources.ApplyResources(Me.LabelFontStyle, "LabelFontStyle")
        Me.LabelFontStyle.Name = "LabelFontStyle"
        '
        'LabelFont
        '
        resources.ApplyResources(Me.LabelFont, "LabelFont")
        Me.LabelFont.Name = "LabelFont"
        '
        'ComboBoxSizes
        '
        Me.ComboBoxSizes.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxSizes, "ComboBoxSizes")
        Me.ComboBoxSizes.Name = "ComboBoxSizes"
        '
        'ComboBoxStyle
        '
        Me.ComboBoxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStyle.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxStyle, "ComboBoxStyle")
        Me.ComboBoxStyle.Name = "ComboBoxStyle"
        '
        'ComboBoxFonts
        '
        Me.ComboBoxFonts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFonts.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxFonts, "ComboBoxFonts")
        Me.ComboBoxFonts.Name = "ComboBoxFonts"
        '
        'LabelInfo
        '
        resources.ApplyResources(Me.LabelInfo, "LabelInfo")
        Me.LabelInfo.Name = "LabelInfo"
        '
        'FormFontFormat
        '
        Me.AcceptButton = Me.ButtonOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.GroupBoxFont)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GroupBoxApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFontFormat"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBoxApply.ResumeLayout(False)
        Me.GroupBoxApply.PerformLayout()
        Me.GroupBoxFont.ResumeLayout(False)
        Me.GroupBoxFont.PerformLayout()
        Me.PanelSample.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxApply As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTextBlocks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTitles As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAnswerBanks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInstructions As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxExercises As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxFont As System.Windows.Forms.GroupBox
    Friend WithEvents LabelFontSize As System.Windows.Forms.Label
    Friend WithEvents LabelFontStyle As System.Windows.Forms.Label
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSizes As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxFonts As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSample As System.Windows.Forms.Label
    Friend WithEvents PanelSample As System.Windows.Forms.Panel
    Friend WithEvents LabelSampleText As System.Windows.Forms.Label
    Friend WithEvents CheckBoxNumbering As System.Windows.Forms.CheckBox
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents CheckBoxQuotes As System.Windows.Forms.CheckBox

    Friend WithEvents CheckBoxUnderline As System.Windows.Forms.CheckBox
End Class
