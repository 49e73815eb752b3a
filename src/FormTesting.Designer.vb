<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTesting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTesting))
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.CheckBoxExerciseSets = New System.Windows.Forms.CheckBox
        Me.CheckBoxDesignElements = New System.Windows.Forms.CheckBox
        Me.CheckBoxGenerateAll = New System.Windows.Forms.CheckBox
        Me.TextBoxGenerateAll = New System.Windows.Forms.TextBox
        Me.CheckBoxDocuments = New System.Windows.Forms.CheckBox
        Me.TextBoxDocuments = New System.Windows.Forms.TextBox
        Me.CheckBoxSections = New System.Windows.Forms.CheckBox
        Me.TextBoxSections = New System.Windows.Forms.TextBox
        Me.TextBoxDesignElements = New System.Windows.Forms.TextBox
        Me.TextBoxExerciseSets = New System.Windows.Forms.TextBox
        Me.ComboBoxSetDelay = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxShuffleAll = New System.Windows.Forms.TextBox
        Me.CheckBoxShuffleAll = New System.Windows.Forms.CheckBox
        Me.CheckBoxAnswerBanks = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'CheckBoxExerciseSets
        '
        resources.ApplyResources(Me.CheckBoxExerciseSets, "CheckBoxExerciseSets")
        Me.CheckBoxExerciseSets.Name = "CheckBoxExerciseSets"
        Me.CheckBoxExerciseSets.UseVisualStyleBackColor = True
        '
        'CheckBoxDesignElements
        '
        resources.ApplyResources(Me.CheckBoxDesignElements, "CheckBoxDesignElements")
        Me.CheckBoxDesignElements.Name = "CheckBoxDesignElements"
        Me.CheckBoxDesignElements.UseVisualStyleBackColor = True
        '
        'CheckBoxGenerateAll
        '
        resources.ApplyResources(Me.CheckBoxGenerateAll, "CheckBoxGenerateAll")
        Me.CheckBoxGenerateAll.Name = "CheckBoxGenerateAll"
        Me.CheckBoxGenerateAll.UseVisualStyleBackColor = True
        '
        'TextBoxGenerateAll
        '
        resources.ApplyResources(Me.TextBoxGenerateAll, "TextBoxGenerateAll")
        Me.TextBoxGenerateAll.Name = "TextBoxGenerateAll"
        '
        'CheckBoxDocuments
        '
        resources.ApplyResources(Me.CheckBoxDocuments, "CheckBoxDocuments")
        Me.CheckBoxDocuments.Name = "CheckBoxDocuments"
        Me.CheckBoxDocuments.UseVisualStyleBackColor = True
        '
        'TextBoxDocuments
        '
        resources.ApplyResources(Me.TextBoxDocuments, "TextBoxDocuments")
        Me.TextBoxDocuments.Name = "TextBoxDocuments"
        '
        'CheckBoxSections
        '
        resources.ApplyResources(Me.CheckBoxSections, "CheckBoxSections")
        Me.CheckBoxSections.Name = "CheckBoxSections"
        Me.CheckBoxSections.UseVisualStyleBackColor = True
        '
        'TextBoxSections
        '
        resources.ApplyResources(Me.TextBoxSections, "TextBoxSections")
        Me.TextBoxSections.Name = "TextBoxSections"
        '
        'TextBoxDesignElements
        '
        resources.ApplyResources(Me.TextBoxDesignElements, "TextBoxDesignElements")
        Me.TextBoxDesignElements.Name = "TextBoxDesignElements"
        '
        'TextBoxExerciseSets
        '
        resources.ApplyResources(Me.TextBoxExerciseSets, "TextBoxExerciseSets")
        Me.TextBoxExerciseSets.Name = "TextBoxExerciseSets"
        '
        'ComboBoxSetDelay
        '
        Me.ComboBoxSetDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSetDelay.FormattingEnabled = True
        Me.ComboBoxSetDelay.Items.AddRange(New Object() {resources.GetString("ComboBoxSetDelay.Items"), resources.GetString("ComboBoxSetDelay.Items1"), resources.GetString("ComboBoxSetDelay.Items2"), resources.GetString("ComboBoxSetDelay.Items3"), resources.GetString("ComboBoxSetDelay.Items4"), resources.GetString("ComboBoxSetDelay.Items5"), resources.GetString("ComboBoxSetDelay.Items6"), resources.GetString("ComboBoxSetDelay.Items7"), resources.GetString("ComboBoxSetDelay.Items8"), resources.GetString("ComboBoxSetDelay.Items9")})
        resources.ApplyResources(Me.ComboBoxSetDelay, "ComboBoxSetDelay")
        Me.ComboBoxSetDelay.Name = "ComboBoxSetDelay"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxShuffleAll
        '
        resources.ApplyResources(Me.TextBoxShuffleAll, "TextBoxShuffleAll")
        Me.TextBoxShuffleAll.Name = "TextBoxShuffleAll"
        '
        'CheckBoxShuffleAll
        '
        resources.ApplyResources(Me.CheckBoxShuffleAll, "CheckBoxShuffleAll")
        Me.CheckBoxShuffleAll.Name = "CheckBoxShuffleAll"
        Me.CheckBoxShuffleAll.UseVisualStyleBackColor = True
        '
        'CheckBoxAnswerBanks
        '
        resources.ApplyResources(Me.CheckBoxAnswerBanks, "CheckBoxAnswerBanks")
        Me.CheckBoxAnswerBanks.Name = "CheckBoxAnswerBanks"
        Me.CheckBoxAnswerBanks.UseVisualStyleBackColor = True
        '
        'FormTesting
        '
        Me.AcceptButton = Me.ButtonOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.CheckBoxAnswerBanks)
        Me.Controls.Add(Me.TextBoxShuffleAll)
        Me.Controls.Add(Me.CheckBoxShuffleAll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxSetDelay)
        Me.Controls.Add(Me.TextBoxExerciseSets)
        Me.Controls.Add(Me.TextBoxDesignElements)
        Me.Controls.Add(Me.TextBoxSections)
        Me.Controls.Add(Me.CheckBoxSections)
        Me.Controls.Add(Me.TextBoxDocuments)
        Me.Controls.Add(Me.CheckBoxDocuments)
        Me.Controls.Add(Me.TextBoxGenerateAll)
        Me.Controls.Add(Me.CheckBoxGenerateAll)
        Me.Controls.Add(Me.CheckBoxDesignElements)
        Me.Controls.Add(Me.CheckBoxExerciseSets)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTesting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents CheckBoxExerciseSets As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDesignElements As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGenerateAll As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxGenerateAll As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxDocuments As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxSections As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxSections As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDesignElements As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxExerciseSets As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxSetDelay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxShuffleAll As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxShuffleAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAnswerBanks As System.Windows.Forms.CheckBox
End Class
