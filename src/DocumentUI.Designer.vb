<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocumentUI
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocumentUI))
        Me.PanelGrids = New System.Windows.Forms.Panel
        Me.PanelPropGridItem = New System.Windows.Forms.Panel
        Me.PanelPropGridElement = New System.Windows.Forms.Panel
        Me.PanelItemProperties = New System.Windows.Forms.Panel
        Me.PanelToolStripSetOptions = New System.Windows.Forms.Panel
        Me.ToolStripSetOptions = New System.Windows.Forms.ToolStrip
        Me.ButtonSetOptionsCollapseAll = New System.Windows.Forms.ToolStripButton
        Me.ButtonSetOptionsExpandAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.OptionsTitleLine = New System.Windows.Forms.Panel
        Me.PanelLabelOptions = New System.Windows.Forms.Panel
        Me.LabelOptions = New System.Windows.Forms.Label
        Me.ButtonHideOptions = New System.Windows.Forms.Button
        Me.SplitterRight = New System.Windows.Forms.Splitter
        Me.PanelDisplayBase = New System.Windows.Forms.Panel
        Me.PanelDisplay = New System.Windows.Forms.Panel
        Me.ButtonBottomMargin = New System.Windows.Forms.Button
        Me.PicBoxDisplay = New System.Windows.Forms.PictureBox
        Me.ContextMenuStripDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cntxtGenerate = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtGenerateAll = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtAnswerKey = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.cntxtCutObject = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtCopyObject = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtPasteAfter = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtPasteBefore = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtDeleteObject = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.cntxtSave = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtSaveAsQuickDoc = New System.Windows.Forms.ToolStripMenuItem
        Me.cntxtPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.cntxtClose = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelOptionsHidden = New System.Windows.Forms.Panel
        Me.ButtonShowOptions = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PanelSaveOptions = New System.Windows.Forms.Panel
        Me.CheckBoxSaveOptions = New System.Windows.Forms.CheckBox
        Me.PanelGrids.SuspendLayout()
        Me.PanelPropGridItem.SuspendLayout()
        Me.PanelItemProperties.SuspendLayout()
        Me.PanelToolStripSetOptions.SuspendLayout()
        Me.ToolStripSetOptions.SuspendLayout()
        Me.PanelLabelOptions.SuspendLayout()
        Me.PanelDisplayBase.SuspendLayout()
        Me.PanelDisplay.SuspendLayout()
        CType(Me.PicBoxDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripDisplay.SuspendLayout()
        Me.PanelOptionsHidden.SuspendLayout()
        Me.PanelSaveOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelGrids
        '
        Me.PanelGrids.BackColor = System.Drawing.SystemColors.Control
        Me.PanelGrids.Controls.Add(Me.PanelPropGridItem)
        resources.ApplyResources(Me.PanelGrids, "PanelGrids")
        Me.PanelGrids.Name = "PanelGrids"
        '
        'PanelPropGridItem
        '
        Me.PanelPropGridItem.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPropGridItem.Controls.Add(Me.PanelPropGridElement)
        Me.PanelPropGridItem.Controls.Add(Me.PanelItemProperties)
        resources.ApplyResources(Me.PanelPropGridItem, "PanelPropGridItem")
        Me.PanelPropGridItem.Name = "PanelPropGridItem"
        '
        'PanelPropGridElement
        '
        Me.PanelPropGridElement.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PanelPropGridElement, "PanelPropGridElement")
        Me.PanelPropGridElement.Name = "PanelPropGridElement"
        '
        'PanelItemProperties
        '
        Me.PanelItemProperties.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelItemProperties.Controls.Add(Me.PanelSaveOptions)
        Me.PanelItemProperties.Controls.Add(Me.PanelToolStripSetOptions)
        Me.PanelItemProperties.Controls.Add(Me.OptionsTitleLine)
        Me.PanelItemProperties.Controls.Add(Me.PanelLabelOptions)
        resources.ApplyResources(Me.PanelItemProperties, "PanelItemProperties")
        Me.PanelItemProperties.Name = "PanelItemProperties"
        '
        'PanelToolStripSetOptions
        '
        Me.PanelToolStripSetOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelToolStripSetOptions.Controls.Add(Me.ToolStripSetOptions)
        resources.ApplyResources(Me.PanelToolStripSetOptions, "PanelToolStripSetOptions")
        Me.PanelToolStripSetOptions.Name = "PanelToolStripSetOptions"
        '
        'ToolStripSetOptions
        '
        resources.ApplyResources(Me.ToolStripSetOptions, "ToolStripSetOptions")
        Me.ToolStripSetOptions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSetOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonSetOptionsCollapseAll, Me.ButtonSetOptionsExpandAll, Me.ToolStripSeparator1})
        Me.ToolStripSetOptions.Name = "ToolStripSetOptions"
        Me.ToolStripSetOptions.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ButtonSetOptionsCollapseAll
        '
        Me.ButtonSetOptionsCollapseAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonSetOptionsCollapseAll, "ButtonSetOptionsCollapseAll")
        Me.ButtonSetOptionsCollapseAll.Image = My.Resources.CollapseAll16
        Me.ButtonSetOptionsCollapseAll.Name = "ButtonSetOptionsCollapseAll"
        '
        'ButtonSetOptionsExpandAll
        '
        Me.ButtonSetOptionsExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonSetOptionsExpandAll, "ButtonSetOptionsExpandAll")
        Me.ButtonSetOptionsExpandAll.Image = My.Resources.ExpandAll16
        Me.ButtonSetOptionsExpandAll.Name = "ButtonSetOptionsExpandAll"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'OptionsTitleLine
        '
        Me.OptionsTitleLine.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.OptionsTitleLine, "OptionsTitleLine")
        Me.OptionsTitleLine.Name = "OptionsTitleLine"
        '
        'PanelLabelOptions
        '
        Me.PanelLabelOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelLabelOptions.Controls.Add(Me.LabelOptions)
        Me.PanelLabelOptions.Controls.Add(Me.ButtonHideOptions)
        resources.ApplyResources(Me.PanelLabelOptions, "PanelLabelOptions")
        Me.PanelLabelOptions.Name = "PanelLabelOptions"
        '
        'LabelOptions
        '
        Me.LabelOptions.AutoEllipsis = True
        Me.LabelOptions.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.LabelOptions, "LabelOptions")
        Me.LabelOptions.Name = "LabelOptions"
        '
        'ButtonHideOptions
        '
        Me.ButtonHideOptions.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ButtonHideOptions, "ButtonHideOptions")
        Me.ButtonHideOptions.FlatAppearance.BorderSize = 0
        Me.ButtonHideOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ButtonHideOptions.Image = My.Resources.ArrowRight
        Me.ButtonHideOptions.Name = "ButtonHideOptions"
        Me.ToolTip.SetToolTip(Me.ButtonHideOptions, resources.GetString("ButtonHideOptions.ToolTip"))
        Me.ButtonHideOptions.UseVisualStyleBackColor = False
        '
        'SplitterRight
        '
        Me.SplitterRight.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.SplitterRight, "SplitterRight")
        Me.SplitterRight.Name = "SplitterRight"
        Me.SplitterRight.TabStop = False
        '
        'PanelDisplayBase
        '
        Me.PanelDisplayBase.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelDisplayBase.Controls.Add(Me.PanelDisplay)
        resources.ApplyResources(Me.PanelDisplayBase, "PanelDisplayBase")
        Me.PanelDisplayBase.Name = "PanelDisplayBase"
        '
        'PanelDisplay
        '
        resources.ApplyResources(Me.PanelDisplay, "PanelDisplay")
        Me.PanelDisplay.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanelDisplay.Controls.Add(Me.ButtonBottomMargin)
        Me.PanelDisplay.Controls.Add(Me.PicBoxDisplay)
        Me.PanelDisplay.Name = "PanelDisplay"
        '
        'ButtonBottomMargin
        '
        resources.ApplyResources(Me.ButtonBottomMargin, "ButtonBottomMargin")
        Me.ButtonBottomMargin.Name = "ButtonBottomMargin"
        Me.ButtonBottomMargin.TabStop = False
        Me.ButtonBottomMargin.UseVisualStyleBackColor = True
        '
        'PicBoxDisplay
        '
        Me.PicBoxDisplay.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PicBoxDisplay, "PicBoxDisplay")
        Me.PicBoxDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicBoxDisplay.ContextMenuStrip = Me.ContextMenuStripDisplay
        Me.PicBoxDisplay.Name = "PicBoxDisplay"
        Me.PicBoxDisplay.TabStop = False
        '
        'ContextMenuStripDisplay
        '
        Me.ContextMenuStripDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cntxtGenerate, Me.cntxtGenerateAll, Me.cntxtAnswerKey, Me.ToolStripSeparator4, Me.cntxtCutObject, Me.cntxtCopyObject, Me.cntxtPasteAfter, Me.cntxtPasteBefore, Me.cntxtDeleteObject, Me.ToolStripSeparator2, Me.cntxtSave, Me.cntxtSaveAs, Me.cntxtSaveAsQuickDoc, Me.cntxtPrint, Me.ToolStripSeparator3, Me.cntxtClose})
        Me.ContextMenuStripDisplay.Name = "ContextMenuStripDisplay"
        resources.ApplyResources(Me.ContextMenuStripDisplay, "ContextMenuStripDisplay")
        '
        'cntxtGenerate
        '
        Me.cntxtGenerate.Image = My.Resources.Generate16
        resources.ApplyResources(Me.cntxtGenerate, "cntxtGenerate")
        Me.cntxtGenerate.Name = "cntxtGenerate"
        '
        'cntxtGenerateAll
        '
        Me.cntxtGenerateAll.Image = My.Resources.GenerateAll16
        resources.ApplyResources(Me.cntxtGenerateAll, "cntxtGenerateAll")
        Me.cntxtGenerateAll.Name = "cntxtGenerateAll"
        '
        'cntxtAnswerKey
        '
        Me.cntxtAnswerKey.Image = My.Resources.ShowAnswers16
        resources.ApplyResources(Me.cntxtAnswerKey, "cntxtAnswerKey")
        Me.cntxtAnswerKey.Name = "cntxtAnswerKey"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'cntxtCutObject
        '
        resources.ApplyResources(Me.cntxtCutObject, "cntxtCutObject")
        Me.cntxtCutObject.Image = My.Resources.Cut16
        Me.cntxtCutObject.Name = "cntxtCutObject"
        '
        'cntxtCopyObject
        '
        resources.ApplyResources(Me.cntxtCopyObject, "cntxtCopyObject")
        Me.cntxtCopyObject.Image = My.Resources.Copy16
        Me.cntxtCopyObject.Name = "cntxtCopyObject"
        '
        'cntxtPasteAfter
        '
        resources.ApplyResources(Me.cntxtPasteAfter, "cntxtPasteAfter")
        Me.cntxtPasteAfter.Name = "cntxtPasteAfter"
        '
        'cntxtPasteBefore
        '
        resources.ApplyResources(Me.cntxtPasteBefore, "cntxtPasteBefore")
        Me.cntxtPasteBefore.Name = "cntxtPasteBefore"
        '
        'cntxtDeleteObject
        '
        resources.ApplyResources(Me.cntxtDeleteObject, "cntxtDeleteObject")
        Me.cntxtDeleteObject.Image = My.Resources.Delete16
        Me.cntxtDeleteObject.Name = "cntxtDeleteObject"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'cntxtSave
        '
        Me.cntxtSave.Image = My.Resources.Save16
        resources.ApplyResources(Me.cntxtSave, "cntxtSave")
        Me.cntxtSave.Name = "cntxtSave"
        '
        'cntxtSaveAs
        '
        Me.cntxtSaveAs.Name = "cntxtSaveAs"
        resources.ApplyResources(Me.cntxtSaveAs, "cntxtSaveAs")
        '
        'cntxtSaveAsQuickDoc
        '
        Me.cntxtSaveAsQuickDoc.Name = "cntxtSaveAsQuickDoc"
        resources.ApplyResources(Me.cntxtSaveAsQuickDoc, "cntxtSaveAsQuickDoc")
        '
        'cntxtPrint
        '
        Me.cntxtPrint.Image = My.Resources.Print16
        resources.ApplyResources(Me.cntxtPrint, "cntxtPrint")
        Me.cntxtPrint.Name = "cntxtPrint"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'cntxtClose
        '
        Me.cntxtClose.Name = "cntxtClose"
        resources.ApplyResources(Me.cntxtClose, "cntxtClose")
        '
        'PanelOptionsHidden
        '
        Me.PanelOptionsHidden.BackColor = System.Drawing.SystemColors.Control
        Me.PanelOptionsHidden.Controls.Add(Me.ButtonShowOptions)
        resources.ApplyResources(Me.PanelOptionsHidden, "PanelOptionsHidden")
        Me.PanelOptionsHidden.Name = "PanelOptionsHidden"
        '
        'ButtonShowOptions
        '
        Me.ButtonShowOptions.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ButtonShowOptions, "ButtonShowOptions")
        Me.ButtonShowOptions.FlatAppearance.BorderSize = 0
        Me.ButtonShowOptions.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ButtonShowOptions.Image = My.Resources.ArrowLeft
        Me.ButtonShowOptions.Name = "ButtonShowOptions"
        Me.ToolTip.SetToolTip(Me.ButtonShowOptions, resources.GetString("ButtonShowOptions.ToolTip"))
        Me.ButtonShowOptions.UseVisualStyleBackColor = False
        '
        'PanelSaveOptions
        '
        Me.PanelSaveOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSaveOptions.Controls.Add(Me.CheckBoxSaveOptions)
        resources.ApplyResources(Me.PanelSaveOptions, "PanelSaveOptions")
        Me.PanelSaveOptions.Name = "PanelSaveOptions"
        '
        'CheckBoxSaveOptions
        '
        resources.ApplyResources(Me.CheckBoxSaveOptions, "CheckBoxSaveOptions")
        Me.CheckBoxSaveOptions.Checked = True
        Me.CheckBoxSaveOptions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSaveOptions.Name = "CheckBoxSaveOptions"
        Me.CheckBoxSaveOptions.UseVisualStyleBackColor = True
        '
        'DocumentUI
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelDisplayBase)
        Me.Controls.Add(Me.SplitterRight)
        Me.Controls.Add(Me.PanelGrids)
        Me.Controls.Add(Me.PanelOptionsHidden)
        Me.Name = "DocumentUI"
        Me.PanelGrids.ResumeLayout(False)
        Me.PanelPropGridItem.ResumeLayout(False)
        Me.PanelItemProperties.ResumeLayout(False)
        Me.PanelToolStripSetOptions.ResumeLayout(False)
        Me.ToolStripSetOptions.ResumeLayout(False)
        Me.ToolStripSetOptions.PerformLayout()
        Me.PanelLabelOptions.ResumeLayout(False)
        Me.PanelDisplayBase.ResumeLayout(False)
        Me.PanelDisplay.ResumeLayout(False)
        CType(Me.PicBoxDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripDisplay.ResumeLayout(False)
        Me.PanelOptionsHidden.ResumeLayout(False)
        Me.PanelSaveOptions.ResumeLayout(False)
        Me.PanelSaveOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitItem As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelGrids As System.Windows.Forms.Panel
    Friend WithEvents SplitterRight As System.Windows.Forms.Splitter
    Friend WithEvents PanelPropGridItem As System.Windows.Forms.Panel
    Friend WithEvents PanelItemProperties As System.Windows.Forms.Panel
    Friend WithEvents PanelDisplayBase As System.Windows.Forms.Panel
    Friend WithEvents PanelDisplay As System.Windows.Forms.Panel
    Friend WithEvents PicBoxDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStripDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cntxtCutObject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtCopyObject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtDeleteObject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelToolStripSetOptions As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSetOptions As System.Windows.Forms.ToolStrip
    Friend WithEvents ButtonSetOptionsCollapseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelOptionsHidden As System.Windows.Forms.Panel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonSetOptionsExpandAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonShowOptions As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonBottomMargin As System.Windows.Forms.Button
    Friend WithEvents PanelPropGridElement As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cntxtClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cntxtGenerate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtGenerateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cntxtSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cntxtAnswerKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtSaveAsQuickDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtPasteAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cntxtPasteBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelLabelOptions As System.Windows.Forms.Panel
    Friend WithEvents LabelOptions As System.Windows.Forms.Label
    Friend WithEvents ButtonHideOptions As System.Windows.Forms.Button
    Friend WithEvents OptionsTitleLine As System.Windows.Forms.Panel
    Friend WithEvents PanelSaveOptions As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxSaveOptions As System.Windows.Forms.CheckBox

End Class
