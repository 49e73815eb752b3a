Partial Class Workspace
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ButtonNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolsPreferences As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelpWebsite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelpForums As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuToolsGenerate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuToolsCustomText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFilePageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelItems As System.Windows.Forms.Panel
    Friend WithEvents ButtonPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonGenerate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonAnswerKey As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonFirstPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonPreviousPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelCurrentPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ButtonNextPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonLastPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ComboZoom As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ButtonZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonCutItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonCopyItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuViewFirstPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewPreviousPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewNextPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewLastPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuViewZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewAnswerKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
#End Region

End Class
