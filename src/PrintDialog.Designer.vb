<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintDialog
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

    ' The layout is set here in code; the form has no resource file.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelPrinter = New System.Windows.Forms.Label
        Me.ComboBoxPrinters = New System.Windows.Forms.ComboBox
        Me.GroupBoxRange = New System.Windows.Forms.GroupBox
        Me.RadioButtonAllPages = New System.Windows.Forms.RadioButton
        Me.RadioButtonPages = New System.Windows.Forms.RadioButton
        Me.NumericUpDownFromPage = New System.Windows.Forms.NumericUpDown
        Me.LabelToPage = New System.Windows.Forms.Label
        Me.NumericUpDownToPage = New System.Windows.Forms.NumericUpDown
        Me.RadioButtonBothPages = New System.Windows.Forms.RadioButton
        Me.RadioButtonOddPages = New System.Windows.Forms.RadioButton
        Me.RadioButtonEvenPages = New System.Windows.Forms.RadioButton
        Me.PanelOddEven = New System.Windows.Forms.Panel
        Me.GroupBoxCopies = New System.Windows.Forms.GroupBox
        Me.LabelDocumentCopies = New System.Windows.Forms.Label
        Me.NumericUpDownDocumentCopies = New System.Windows.Forms.NumericUpDown
        Me.LabelKeyCopies = New System.Windows.Forms.Label
        Me.NumericUpDownKeyCopies = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxCollate = New System.Windows.Forms.CheckBox
        Me.CheckBoxRegenerate = New System.Windows.Forms.CheckBox
        Me.CheckBoxSaveCopySettings = New System.Windows.Forms.CheckBox
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxRange.SuspendLayout()
        Me.PanelOddEven.SuspendLayout()
        Me.GroupBoxCopies.SuspendLayout()
        CType(Me.NumericUpDownFromPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownToPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDocumentCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownKeyCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelPrinter
        '
        Me.LabelPrinter.AutoSize = True
        Me.LabelPrinter.Location = New System.Drawing.Point(12, 15)
        Me.LabelPrinter.Name = "LabelPrinter"
        Me.LabelPrinter.Text = "Printer"
        '
        'ComboBoxPrinters
        '
        Me.ComboBoxPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPrinters.Location = New System.Drawing.Point(80, 12)
        Me.ComboBoxPrinters.Name = "ComboBoxPrinters"
        Me.ComboBoxPrinters.Size = New System.Drawing.Size(290, 21)
        '
        'GroupBoxRange
        '
        Me.GroupBoxRange.Controls.Add(Me.RadioButtonAllPages)
        Me.GroupBoxRange.Controls.Add(Me.NumericUpDownFromPage)
        Me.GroupBoxRange.Controls.Add(Me.RadioButtonPages)
        Me.GroupBoxRange.Controls.Add(Me.LabelToPage)
        Me.GroupBoxRange.Controls.Add(Me.NumericUpDownToPage)
        Me.GroupBoxRange.Controls.Add(Me.PanelOddEven)
        Me.GroupBoxRange.Location = New System.Drawing.Point(12, 45)
        Me.GroupBoxRange.Name = "GroupBoxRange"
        Me.GroupBoxRange.Size = New System.Drawing.Size(358, 110)
        Me.GroupBoxRange.Text = "Pages"
        '
        'RadioButtonAllPages
        '
        Me.RadioButtonAllPages.AutoSize = True
        Me.RadioButtonAllPages.Location = New System.Drawing.Point(10, 22)
        Me.RadioButtonAllPages.Name = "RadioButtonAllPages"
        Me.RadioButtonAllPages.Text = "All"
        '
        'RadioButtonPages
        '
        Me.RadioButtonPages.AutoSize = True
        Me.RadioButtonPages.Location = New System.Drawing.Point(10, 48)
        Me.RadioButtonPages.Name = "RadioButtonPages"
        Me.RadioButtonPages.Text = "From page"
        '
        'NumericUpDownFromPage
        '
        Me.NumericUpDownFromPage.Enabled = False
        Me.NumericUpDownFromPage.Location = New System.Drawing.Point(100, 47)
        Me.NumericUpDownFromPage.Minimum = New Decimal(1)
        Me.NumericUpDownFromPage.Name = "NumericUpDownFromPage"
        Me.NumericUpDownFromPage.Size = New System.Drawing.Size(55, 20)
        '
        'LabelToPage
        '
        Me.LabelToPage.AutoSize = True
        Me.LabelToPage.Location = New System.Drawing.Point(165, 50)
        Me.LabelToPage.Name = "LabelToPage"
        Me.LabelToPage.Text = "to"
        '
        'NumericUpDownToPage
        '
        Me.NumericUpDownToPage.Enabled = False
        Me.NumericUpDownToPage.Location = New System.Drawing.Point(190, 47)
        Me.NumericUpDownToPage.Minimum = New Decimal(1)
        Me.NumericUpDownToPage.Name = "NumericUpDownToPage"
        Me.NumericUpDownToPage.Size = New System.Drawing.Size(55, 20)
        '
        'PanelOddEven
        '
        Me.PanelOddEven.Controls.Add(Me.RadioButtonBothPages)
        Me.PanelOddEven.Controls.Add(Me.RadioButtonOddPages)
        Me.PanelOddEven.Controls.Add(Me.RadioButtonEvenPages)
        Me.PanelOddEven.Location = New System.Drawing.Point(6, 76)
        Me.PanelOddEven.Name = "PanelOddEven"
        Me.PanelOddEven.Size = New System.Drawing.Size(346, 26)
        '
        'RadioButtonBothPages
        '
        Me.RadioButtonBothPages.AutoSize = True
        Me.RadioButtonBothPages.Location = New System.Drawing.Point(4, 4)
        Me.RadioButtonBothPages.Name = "RadioButtonBothPages"
        Me.RadioButtonBothPages.Text = "Every page"
        '
        'RadioButtonOddPages
        '
        Me.RadioButtonOddPages.AutoSize = True
        Me.RadioButtonOddPages.Location = New System.Drawing.Point(120, 4)
        Me.RadioButtonOddPages.Name = "RadioButtonOddPages"
        Me.RadioButtonOddPages.Text = "Odd pages"
        '
        'RadioButtonEvenPages
        '
        Me.RadioButtonEvenPages.AutoSize = True
        Me.RadioButtonEvenPages.Location = New System.Drawing.Point(230, 4)
        Me.RadioButtonEvenPages.Name = "RadioButtonEvenPages"
        Me.RadioButtonEvenPages.Text = "Even pages"
        '
        'GroupBoxCopies
        '
        Me.GroupBoxCopies.Controls.Add(Me.LabelDocumentCopies)
        Me.GroupBoxCopies.Controls.Add(Me.NumericUpDownDocumentCopies)
        Me.GroupBoxCopies.Controls.Add(Me.LabelKeyCopies)
        Me.GroupBoxCopies.Controls.Add(Me.NumericUpDownKeyCopies)
        Me.GroupBoxCopies.Controls.Add(Me.CheckBoxCollate)
        Me.GroupBoxCopies.Controls.Add(Me.CheckBoxRegenerate)
        Me.GroupBoxCopies.Controls.Add(Me.CheckBoxSaveCopySettings)
        Me.GroupBoxCopies.Location = New System.Drawing.Point(12, 165)
        Me.GroupBoxCopies.Name = "GroupBoxCopies"
        Me.GroupBoxCopies.Size = New System.Drawing.Size(358, 150)
        Me.GroupBoxCopies.Text = "Copies"
        '
        'LabelDocumentCopies
        '
        Me.LabelDocumentCopies.AutoSize = True
        Me.LabelDocumentCopies.Location = New System.Drawing.Point(10, 25)
        Me.LabelDocumentCopies.Name = "LabelDocumentCopies"
        Me.LabelDocumentCopies.Text = "Worksheets"
        '
        'NumericUpDownDocumentCopies
        '
        Me.NumericUpDownDocumentCopies.Location = New System.Drawing.Point(120, 23)
        Me.NumericUpDownDocumentCopies.Maximum = New Decimal(99)
        Me.NumericUpDownDocumentCopies.Name = "NumericUpDownDocumentCopies"
        Me.NumericUpDownDocumentCopies.Size = New System.Drawing.Size(55, 20)
        '
        'LabelKeyCopies
        '
        Me.LabelKeyCopies.AutoSize = True
        Me.LabelKeyCopies.Location = New System.Drawing.Point(10, 53)
        Me.LabelKeyCopies.Name = "LabelKeyCopies"
        Me.LabelKeyCopies.Text = "Answer keys"
        '
        'NumericUpDownKeyCopies
        '
        Me.NumericUpDownKeyCopies.Location = New System.Drawing.Point(120, 51)
        Me.NumericUpDownKeyCopies.Maximum = New Decimal(99)
        Me.NumericUpDownKeyCopies.Name = "NumericUpDownKeyCopies"
        Me.NumericUpDownKeyCopies.Size = New System.Drawing.Size(55, 20)
        '
        'CheckBoxCollate
        '
        Me.CheckBoxCollate.AutoSize = True
        Me.CheckBoxCollate.Location = New System.Drawing.Point(200, 24)
        Me.CheckBoxCollate.Name = "CheckBoxCollate"
        Me.CheckBoxCollate.Text = "Collate"
        '
        'CheckBoxRegenerate
        '
        Me.CheckBoxRegenerate.AutoSize = True
        Me.CheckBoxRegenerate.Location = New System.Drawing.Point(10, 85)
        Me.CheckBoxRegenerate.Name = "CheckBoxRegenerate"
        Me.CheckBoxRegenerate.Text = "New exercises for each worksheet copy"
        '
        'CheckBoxSaveCopySettings
        '
        Me.CheckBoxSaveCopySettings.AutoSize = True
        Me.CheckBoxSaveCopySettings.Location = New System.Drawing.Point(10, 115)
        Me.CheckBoxSaveCopySettings.Name = "CheckBoxSaveCopySettings"
        Me.CheckBoxSaveCopySettings.Text = "Keep these copy settings"
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(214, 328)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(295, 328)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'PrintDialog
        '
        Me.AcceptButton = Me.ButtonOk
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(382, 363)
        Me.Controls.Add(Me.LabelPrinter)
        Me.Controls.Add(Me.ComboBoxPrinters)
        Me.Controls.Add(Me.GroupBoxRange)
        Me.Controls.Add(Me.GroupBoxCopies)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBoxRange.ResumeLayout(False)
        Me.GroupBoxRange.PerformLayout()
        Me.PanelOddEven.ResumeLayout(False)
        Me.PanelOddEven.PerformLayout()
        Me.GroupBoxCopies.ResumeLayout(False)
        Me.GroupBoxCopies.PerformLayout()
        CType(Me.NumericUpDownFromPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownToPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDocumentCopies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownKeyCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelPrinter As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPrinters As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxRange As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonAllPages As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPages As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDownFromPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelToPage As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownToPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelOddEven As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonBothPages As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOddPages As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEvenPages As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxCopies As System.Windows.Forms.GroupBox
    Friend WithEvents LabelDocumentCopies As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDocumentCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelKeyCopies As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownKeyCopies As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxCollate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRegenerate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSaveCopySettings As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
