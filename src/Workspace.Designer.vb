Partial Class Workspace
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Workspace))
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFileClose = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuFileSave = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFileSaveAsQuickDoc = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuFilePageSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFilePrint = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuEditCut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditPasteAfter = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditPasteBefore = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuEditDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuView = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewAnswerKey = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuViewFirstPage = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewPreviousPage = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewNextPage = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewLastPage = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuViewZoomOut = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewZoomIn = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuViewShowStartPage = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertTitle = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertLine = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertText = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertPicture = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertCustomText = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertLineSpace = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertNumberLine = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertFractionLine = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertSection = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertSectionOneColumn = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertSectionTwoColumns = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertSectionTwoColumnsAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuInsertDesignGallery = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInsertAddSelection = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormat = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatFont = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatFontColor = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatAnswerLines = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatAnswerColor = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatNumberingSystem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatNumSysNone = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatNumSysDocument = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatNumSysExerciseSet = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatNumSysExerciseSetLetter = New System.Windows.Forms.ToolStripMenuItem
        Me.NumberingStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PeriodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParenthesisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CircleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuFormatHeader = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormatFooter = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuToolsGenerate = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuToolsGenerateAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuToolsShuffle = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuToolsShuffleAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuToolsCustomText = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuToolsPreferences = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelpIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuHelpWebsite = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelpForums = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelpIntroduction = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip
        Me.ButtonNew = New System.Windows.Forms.ToolStripButton
        Me.ButtonOpen = New System.Windows.Forms.ToolStripButton
        Me.ButtonSave = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonGenerate = New System.Windows.Forms.ToolStripButton
        Me.ButtonGenerateAll = New System.Windows.Forms.ToolStripButton
        Me.buttonShuffle = New System.Windows.Forms.ToolStripButton
        Me.buttonShuffleAll = New System.Windows.Forms.ToolStripButton
        Me.ButtonAnswerKey = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonFirstPage = New System.Windows.Forms.ToolStripButton
        Me.ButtonPreviousPage = New System.Windows.Forms.ToolStripButton
        Me.LabelCurrentPage = New System.Windows.Forms.ToolStripLabel
        Me.ButtonNextPage = New System.Windows.Forms.ToolStripButton
        Me.ButtonLastPage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonCutItem = New System.Windows.Forms.ToolStripButton
        Me.ButtonCopyItem = New System.Windows.Forms.ToolStripButton
        Me.ButtonPaste = New System.Windows.Forms.ToolStripDropDownButton
        Me.ButtonPasteAfter = New System.Windows.Forms.ToolStripMenuItem
        Me.ButtonPasteBefore = New System.Windows.Forms.ToolStripMenuItem
        Me.ButtonDeleteItem = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonUndo = New System.Windows.Forms.ToolStripButton
        Me.ButtonRedo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonZoomOut = New System.Windows.Forms.ToolStripButton
        Me.ComboZoom = New System.Windows.Forms.ToolStripComboBox
        Me.ButtonZoomIn = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonFormatHeader = New System.Windows.Forms.ToolStripButton
        Me.ButtonFormatFooter = New System.Windows.Forms.ToolStripButton
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelItems = New System.Windows.Forms.Panel
        Me.PanelSets = New System.Windows.Forms.Panel
        Me.TreeViewItems = New System.Windows.Forms.TreeView
        Me.PanelSetsHeader = New System.Windows.Forms.Panel
        Me.PanelSetsToolStrip = New System.Windows.Forms.Panel
        Me.ToolStripSets = New System.Windows.Forms.ToolStrip
        Me.ButtonCollapseAll = New System.Windows.Forms.ToolStripButton
        Me.ButtonExpandAll = New System.Windows.Forms.ToolStripButton
        Me.PanelLabelExerciseSets = New System.Windows.Forms.Panel
        Me.LabelTitleSets = New System.Windows.Forms.Label
        Me.ButtonHideExerciseSets = New System.Windows.Forms.Button
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabelDate = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabelSpacer = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabelCulture = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabelSpacerLeft = New System.Windows.Forms.ToolStripStatusLabel
        Me.prgBar = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonShowExerciseSets = New System.Windows.Forms.Button
        Me.PanelDocumentItemsHiddenBase = New System.Windows.Forms.Panel
        Me.PanelDocumentItemsHidden = New System.Windows.Forms.Panel
        Me.ToolStripDesign = New System.Windows.Forms.ToolStrip
        Me.ToolStripDesignButtonTitle = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonLine = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonText = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonPicture = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonCustomText = New System.Windows.Forms.ToolStripButton
        Me.tsbtnLineSpace = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonNumberLine = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonFractionLine = New System.Windows.Forms.ToolStripButton
        Me.ToolStripDesignButtonSection = New System.Windows.Forms.ToolStripDropDownButton
        Me.OneColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TwoColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TwoColumnsAutoFlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDesignButtonGallery = New System.Windows.Forms.ToolStripButton
        Me.TimerZoom = New System.Windows.Forms.Timer(Me.components)
        Me.PanelTabBase = New System.Windows.Forms.Panel
        Me.TabDocuments = New Crownwood.DotNetMagic.Controls.TabControl
        Me.ContextMenuStripTabs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListPictureEditor = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelToolStripDividerLine = New System.Windows.Forms.Panel
        Me.MenuStripMain.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.PanelItems.SuspendLayout()
        Me.PanelSets.SuspendLayout()
        Me.PanelSetsHeader.SuspendLayout()
        Me.PanelSetsToolStrip.SuspendLayout()
        Me.ToolStripSets.SuspendLayout()
        Me.PanelLabelExerciseSets.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.PanelDocumentItemsHiddenBase.SuspendLayout()
        Me.PanelDocumentItemsHidden.SuspendLayout()
        Me.ToolStripDesign.SuspendLayout()
        Me.PanelTabBase.SuspendLayout()
        Me.ContextMenuStripTabs.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        resources.ApplyResources(Me.MenuStripMain, "MenuStripMain")
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuEdit, Me.MenuView, Me.MenuInsert, Me.MenuFormat, Me.MenuTools, Me.MenuHelp})
        Me.MenuStripMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'MenuFile
        '
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFileNew, Me.MenuFileOpen, Me.MenuFileClose, Me.ToolStripSeparator2, Me.MenuFileSave, Me.MenuFileSaveAs, Me.MenuFileSaveAsQuickDoc, Me.ToolStripSeparator13, Me.MenuFilePageSetup, Me.MenuFilePrint, Me.ToolStripSeparator1, Me.MenuFileExit})
        Me.MenuFile.Name = "MenuFile"
        resources.ApplyResources(Me.MenuFile, "MenuFile")
        '
        'MenuFileNew
        '
        Me.MenuFileNew.Image = My.Resources.Resources.New16
        resources.ApplyResources(Me.MenuFileNew, "MenuFileNew")
        Me.MenuFileNew.Name = "MenuFileNew"
        '
        'MenuFileOpen
        '
        Me.MenuFileOpen.Image = My.Resources.Resources.Open16
        resources.ApplyResources(Me.MenuFileOpen, "MenuFileOpen")
        Me.MenuFileOpen.Name = "MenuFileOpen"
        '
        'MenuFileClose
        '
        resources.ApplyResources(Me.MenuFileClose, "MenuFileClose")
        Me.MenuFileClose.Name = "MenuFileClose"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'MenuFileSave
        '
        resources.ApplyResources(Me.MenuFileSave, "MenuFileSave")
        Me.MenuFileSave.Image = My.Resources.Resources.Save16
        Me.MenuFileSave.Name = "MenuFileSave"
        '
        'MenuFileSaveAs
        '
        Me.MenuFileSaveAs.Name = "MenuFileSaveAs"
        resources.ApplyResources(Me.MenuFileSaveAs, "MenuFileSaveAs")
        '
        'MenuFileSaveAsQuickDoc
        '
        resources.ApplyResources(Me.MenuFileSaveAsQuickDoc, "MenuFileSaveAsQuickDoc")
        Me.MenuFileSaveAsQuickDoc.Name = "MenuFileSaveAsQuickDoc"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
        '
        'MenuFilePageSetup
        '
        resources.ApplyResources(Me.MenuFilePageSetup, "MenuFilePageSetup")
        Me.MenuFilePageSetup.Image = My.Resources.Resources.PageSetup16
        Me.MenuFilePageSetup.Name = "MenuFilePageSetup"
        '
        'MenuFilePrint
        '
        resources.ApplyResources(Me.MenuFilePrint, "MenuFilePrint")
        Me.MenuFilePrint.Image = My.Resources.Resources.Print16
        Me.MenuFilePrint.Name = "MenuFilePrint"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'MenuFileExit
        '
        Me.MenuFileExit.Name = "MenuFileExit"
        resources.ApplyResources(Me.MenuFileExit, "MenuFileExit")
        '
        'MenuEdit
        '
        Me.MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEditUndo, Me.MenuEditRedo, Me.ToolStripSeparator15, Me.MenuEditCut, Me.MenuEditCopy, Me.MenuEditPaste, Me.MenuEditDelete})
        Me.MenuEdit.Name = "MenuEdit"
        resources.ApplyResources(Me.MenuEdit, "MenuEdit")
        '
        'MenuEditUndo
        '
        Me.MenuEditUndo.Image = My.Resources.Resources.Undo16
        resources.ApplyResources(Me.MenuEditUndo, "MenuEditUndo")
        Me.MenuEditUndo.Name = "MenuEditUndo"
        '
        'MenuEditRedo
        '
        Me.MenuEditRedo.Image = My.Resources.Resources.Redo16
        resources.ApplyResources(Me.MenuEditRedo, "MenuEditRedo")
        Me.MenuEditRedo.Name = "MenuEditRedo"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        resources.ApplyResources(Me.ToolStripSeparator15, "ToolStripSeparator15")
        '
        'MenuEditCut
        '
        resources.ApplyResources(Me.MenuEditCut, "MenuEditCut")
        Me.MenuEditCut.Image = My.Resources.Resources.Cut16
        Me.MenuEditCut.Name = "MenuEditCut"
        '
        'MenuEditCopy
        '
        resources.ApplyResources(Me.MenuEditCopy, "MenuEditCopy")
        Me.MenuEditCopy.Image = My.Resources.Resources.Copy16
        Me.MenuEditCopy.Name = "MenuEditCopy"
        '
        'MenuEditPaste
        '
        Me.MenuEditPaste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEditPasteAfter, Me.MenuEditPasteBefore})
        resources.ApplyResources(Me.MenuEditPaste, "MenuEditPaste")
        Me.MenuEditPaste.Image = My.Resources.Resources.Paste16
        Me.MenuEditPaste.Name = "MenuEditPaste"
        '
        'MenuEditPasteAfter
        '
        Me.MenuEditPasteAfter.Name = "MenuEditPasteAfter"
        resources.ApplyResources(Me.MenuEditPasteAfter, "MenuEditPasteAfter")
        '
        'MenuEditPasteBefore
        '
        Me.MenuEditPasteBefore.Name = "MenuEditPasteBefore"
        resources.ApplyResources(Me.MenuEditPasteBefore, "MenuEditPasteBefore")
        '
        'MenuEditDelete
        '
        resources.ApplyResources(Me.MenuEditDelete, "MenuEditDelete")
        Me.MenuEditDelete.Image = My.Resources.Resources.Delete16
        Me.MenuEditDelete.Name = "MenuEditDelete"
        '
        'MenuView
        '
        Me.MenuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewAnswerKey, Me.ToolStripSeparator11, Me.MenuViewFirstPage, Me.MenuViewPreviousPage, Me.MenuViewNextPage, Me.MenuViewLastPage, Me.ToolStripSeparator9, Me.MenuViewZoomOut, Me.MenuViewZoomIn, Me.ToolStripSeparator7, Me.MenuViewShowStartPage})
        Me.MenuView.Name = "MenuView"
        resources.ApplyResources(Me.MenuView, "MenuView")
        '
        'MenuViewAnswerKey
        '
        resources.ApplyResources(Me.MenuViewAnswerKey, "MenuViewAnswerKey")
        Me.MenuViewAnswerKey.Image = My.Resources.Resources.ShowAnswers16
        Me.MenuViewAnswerKey.Name = "MenuViewAnswerKey"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'MenuViewFirstPage
        '
        resources.ApplyResources(Me.MenuViewFirstPage, "MenuViewFirstPage")
        Me.MenuViewFirstPage.Image = My.Resources.Resources.FirstPage16
        Me.MenuViewFirstPage.Name = "MenuViewFirstPage"
        '
        'MenuViewPreviousPage
        '
        resources.ApplyResources(Me.MenuViewPreviousPage, "MenuViewPreviousPage")
        Me.MenuViewPreviousPage.Image = My.Resources.Resources.PreviousPage16
        Me.MenuViewPreviousPage.Name = "MenuViewPreviousPage"
        '
        'MenuViewNextPage
        '
        resources.ApplyResources(Me.MenuViewNextPage, "MenuViewNextPage")
        Me.MenuViewNextPage.Image = My.Resources.Resources.NextPage16
        Me.MenuViewNextPage.Name = "MenuViewNextPage"
        '
        'MenuViewLastPage
        '
        resources.ApplyResources(Me.MenuViewLastPage, "MenuViewLastPage")
        Me.MenuViewLastPage.Image = My.Resources.Resources.LastPage16
        Me.MenuViewLastPage.Name = "MenuViewLastPage"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'MenuViewZoomOut
        '
        resources.ApplyResources(Me.MenuViewZoomOut, "MenuViewZoomOut")
        Me.MenuViewZoomOut.Image = My.Resources.Resources.ZoomOut16
        Me.MenuViewZoomOut.Name = "MenuViewZoomOut"
        '
        'MenuViewZoomIn
        '
        resources.ApplyResources(Me.MenuViewZoomIn, "MenuViewZoomIn")
        Me.MenuViewZoomIn.Image = My.Resources.Resources.ZoomIn16
        Me.MenuViewZoomIn.Name = "MenuViewZoomIn"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'MenuViewShowStartPage
        '
        Me.MenuViewShowStartPage.Image = My.Resources.Resources.StartPage16
        resources.ApplyResources(Me.MenuViewShowStartPage, "MenuViewShowStartPage")
        Me.MenuViewShowStartPage.Name = "MenuViewShowStartPage"
        '
        'MenuInsert
        '
        Me.MenuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuInsertTitle, Me.MenuInsertLine, Me.MenuInsertText, Me.MenuInsertPicture, Me.MenuInsertCustomText, Me.MenuInsertLineSpace, Me.MenuInsertNumberLine, Me.MenuInsertFractionLine, Me.MenuInsertSection, Me.ToolStripSeparator12, Me.MenuInsertDesignGallery, Me.MenuInsertAddSelection})
        Me.MenuInsert.Name = "MenuInsert"
        resources.ApplyResources(Me.MenuInsert, "MenuInsert")
        '
        'MenuInsertTitle
        '
        Me.MenuInsertTitle.Image = My.Resources.Resources.TitleElement16
        resources.ApplyResources(Me.MenuInsertTitle, "MenuInsertTitle")
        Me.MenuInsertTitle.Name = "MenuInsertTitle"
        '
        'MenuInsertLine
        '
        Me.MenuInsertLine.Image = My.Resources.Resources.LineElement16
        resources.ApplyResources(Me.MenuInsertLine, "MenuInsertLine")
        Me.MenuInsertLine.Name = "MenuInsertLine"
        '
        'MenuInsertText
        '
        Me.MenuInsertText.Image = My.Resources.Resources.TextElement16
        resources.ApplyResources(Me.MenuInsertText, "MenuInsertText")
        Me.MenuInsertText.Name = "MenuInsertText"
        '
        'MenuInsertPicture
        '
        Me.MenuInsertPicture.Image = My.Resources.Resources.ImageElement16
        resources.ApplyResources(Me.MenuInsertPicture, "MenuInsertPicture")
        Me.MenuInsertPicture.Name = "MenuInsertPicture"
        '
        'MenuInsertCustomText
        '
        Me.MenuInsertCustomText.Image = My.Resources.Resources.QuoteElement16
        resources.ApplyResources(Me.MenuInsertCustomText, "MenuInsertCustomText")
        Me.MenuInsertCustomText.Name = "MenuInsertCustomText"
        '
        'MenuInsertLineSpace
        '
        Me.MenuInsertLineSpace.Image = My.Resources.Resources.LineSpace16
        resources.ApplyResources(Me.MenuInsertLineSpace, "MenuInsertLineSpace")
        Me.MenuInsertLineSpace.Name = "MenuInsertLineSpace"
        '
        'MenuInsertNumberLine
        '
        Me.MenuInsertNumberLine.Image = My.Resources.Resources.NumberLine16
        resources.ApplyResources(Me.MenuInsertNumberLine, "MenuInsertNumberLine")
        Me.MenuInsertNumberLine.Name = "MenuInsertNumberLine"
        '
        'MenuInsertFractionLine
        '
        Me.MenuInsertFractionLine.Image = My.Resources.Resources.FractionLine16
        resources.ApplyResources(Me.MenuInsertFractionLine, "MenuInsertFractionLine")
        Me.MenuInsertFractionLine.Name = "MenuInsertFractionLine"
        '
        'MenuInsertSection
        '
        Me.MenuInsertSection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuInsertSectionOneColumn, Me.MenuInsertSectionTwoColumns, Me.MenuInsertSectionTwoColumnsAuto})
        Me.MenuInsertSection.Image = My.Resources.Resources.SectionElement16
        resources.ApplyResources(Me.MenuInsertSection, "MenuInsertSection")
        Me.MenuInsertSection.Name = "MenuInsertSection"
        '
        'MenuInsertSectionOneColumn
        '
        Me.MenuInsertSectionOneColumn.Name = "MenuInsertSectionOneColumn"
        resources.ApplyResources(Me.MenuInsertSectionOneColumn, "MenuInsertSectionOneColumn")
        '
        'MenuInsertSectionTwoColumns
        '
        Me.MenuInsertSectionTwoColumns.Name = "MenuInsertSectionTwoColumns"
        resources.ApplyResources(Me.MenuInsertSectionTwoColumns, "MenuInsertSectionTwoColumns")
        '
        'MenuInsertSectionTwoColumnsAuto
        '
        Me.MenuInsertSectionTwoColumnsAuto.Name = "MenuInsertSectionTwoColumnsAuto"
        resources.ApplyResources(Me.MenuInsertSectionTwoColumnsAuto, "MenuInsertSectionTwoColumnsAuto")
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'MenuInsertDesignGallery
        '
        Me.MenuInsertDesignGallery.Image = My.Resources.Resources.DesignGallery16
        resources.ApplyResources(Me.MenuInsertDesignGallery, "MenuInsertDesignGallery")
        Me.MenuInsertDesignGallery.Name = "MenuInsertDesignGallery"
        '
        'MenuInsertAddSelection
        '
        resources.ApplyResources(Me.MenuInsertAddSelection, "MenuInsertAddSelection")
        Me.MenuInsertAddSelection.Name = "MenuInsertAddSelection"
        '
        'MenuFormat
        '
        Me.MenuFormat.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFormatFont, Me.MenuFormatFontColor, Me.MenuFormatAnswerLines, Me.MenuFormatAnswerColor, Me.MenuFormatNumberingSystem, Me.NumberingStyleToolStripMenuItem, Me.ToolStripSeparator16, Me.MenuFormatHeader, Me.MenuFormatFooter})
        Me.MenuFormat.Name = "MenuFormat"
        resources.ApplyResources(Me.MenuFormat, "MenuFormat")
        '
        'MenuFormatFont
        '
        resources.ApplyResources(Me.MenuFormatFont, "MenuFormatFont")
        Me.MenuFormatFont.Image = My.Resources.Resources.Font16
        Me.MenuFormatFont.Name = "MenuFormatFont"
        '
        'MenuFormatFontColor
        '
        resources.ApplyResources(Me.MenuFormatFontColor, "MenuFormatFontColor")
        Me.MenuFormatFontColor.Name = "MenuFormatFontColor"
        '
        'MenuFormatAnswerLines
        '
        resources.ApplyResources(Me.MenuFormatAnswerLines, "MenuFormatAnswerLines")
        Me.MenuFormatAnswerLines.Name = "MenuFormatAnswerLines"
        '
        'MenuFormatAnswerColor
        '
        resources.ApplyResources(Me.MenuFormatAnswerColor, "MenuFormatAnswerColor")
        Me.MenuFormatAnswerColor.Name = "MenuFormatAnswerColor"
        '
        'MenuFormatNumberingSystem
        '
        Me.MenuFormatNumberingSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFormatNumSysNone, Me.MenuFormatNumSysDocument, Me.MenuFormatNumSysExerciseSet, Me.MenuFormatNumSysExerciseSetLetter})
        resources.ApplyResources(Me.MenuFormatNumberingSystem, "MenuFormatNumberingSystem")
        Me.MenuFormatNumberingSystem.Name = "MenuFormatNumberingSystem"
        '
        'MenuFormatNumSysNone
        '
        Me.MenuFormatNumSysNone.CheckOnClick = True
        Me.MenuFormatNumSysNone.Name = "MenuFormatNumSysNone"
        resources.ApplyResources(Me.MenuFormatNumSysNone, "MenuFormatNumSysNone")
        '
        'MenuFormatNumSysDocument
        '
        Me.MenuFormatNumSysDocument.Checked = True
        Me.MenuFormatNumSysDocument.CheckOnClick = True
        Me.MenuFormatNumSysDocument.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuFormatNumSysDocument.Name = "MenuFormatNumSysDocument"
        resources.ApplyResources(Me.MenuFormatNumSysDocument, "MenuFormatNumSysDocument")
        '
        'MenuFormatNumSysExerciseSet
        '
        Me.MenuFormatNumSysExerciseSet.CheckOnClick = True
        Me.MenuFormatNumSysExerciseSet.Name = "MenuFormatNumSysExerciseSet"
        resources.ApplyResources(Me.MenuFormatNumSysExerciseSet, "MenuFormatNumSysExerciseSet")
        '
        'MenuFormatNumSysExerciseSetLetter
        '
        Me.MenuFormatNumSysExerciseSetLetter.CheckOnClick = True
        Me.MenuFormatNumSysExerciseSetLetter.Name = "MenuFormatNumSysExerciseSetLetter"
        resources.ApplyResources(Me.MenuFormatNumSysExerciseSetLetter, "MenuFormatNumSysExerciseSetLetter")
        '
        'NumberingStyleToolStripMenuItem
        '
        Me.NumberingStyleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PeriodToolStripMenuItem, Me.ParenthesisToolStripMenuItem, Me.CircleToolStripMenuItem})
        resources.ApplyResources(Me.NumberingStyleToolStripMenuItem, "NumberingStyleToolStripMenuItem")
        Me.NumberingStyleToolStripMenuItem.Name = "NumberingStyleToolStripMenuItem"
        '
        'PeriodToolStripMenuItem
        '
        Me.PeriodToolStripMenuItem.Checked = True
        Me.PeriodToolStripMenuItem.CheckOnClick = True
        Me.PeriodToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PeriodToolStripMenuItem.Name = "PeriodToolStripMenuItem"
        resources.ApplyResources(Me.PeriodToolStripMenuItem, "PeriodToolStripMenuItem")
        '
        'ParenthesisToolStripMenuItem
        '
        Me.ParenthesisToolStripMenuItem.CheckOnClick = True
        Me.ParenthesisToolStripMenuItem.Name = "ParenthesisToolStripMenuItem"
        resources.ApplyResources(Me.ParenthesisToolStripMenuItem, "ParenthesisToolStripMenuItem")
        '
        'CircleToolStripMenuItem
        '
        Me.CircleToolStripMenuItem.CheckOnClick = True
        Me.CircleToolStripMenuItem.Name = "CircleToolStripMenuItem"
        resources.ApplyResources(Me.CircleToolStripMenuItem, "CircleToolStripMenuItem")
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        resources.ApplyResources(Me.ToolStripSeparator16, "ToolStripSeparator16")
        '
        'MenuFormatHeader
        '
        resources.ApplyResources(Me.MenuFormatHeader, "MenuFormatHeader")
        Me.MenuFormatHeader.Image = My.Resources.Resources.Header16
        Me.MenuFormatHeader.Name = "MenuFormatHeader"
        '
        'MenuFormatFooter
        '
        resources.ApplyResources(Me.MenuFormatFooter, "MenuFormatFooter")
        Me.MenuFormatFooter.Image = My.Resources.Resources.Footer16
        Me.MenuFormatFooter.Name = "MenuFormatFooter"
        '
        'MenuTools
        '
        Me.MenuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolsGenerate, Me.MenuToolsGenerateAll, Me.ToolStripSeparator8, Me.MenuToolsShuffle, Me.MenuToolsShuffleAll, Me.ToolStripSeparator17, Me.MenuToolsCustomText, Me.ToolStripSeparator10, Me.MenuToolsPreferences})
        Me.MenuTools.Name = "MenuTools"
        resources.ApplyResources(Me.MenuTools, "MenuTools")
        '
        'MenuToolsGenerate
        '
        resources.ApplyResources(Me.MenuToolsGenerate, "MenuToolsGenerate")
        Me.MenuToolsGenerate.Image = My.Resources.Resources.Generate16
        Me.MenuToolsGenerate.Name = "MenuToolsGenerate"
        '
        'MenuToolsGenerateAll
        '
        resources.ApplyResources(Me.MenuToolsGenerateAll, "MenuToolsGenerateAll")
        Me.MenuToolsGenerateAll.Image = My.Resources.Resources.GenerateAll16
        Me.MenuToolsGenerateAll.Name = "MenuToolsGenerateAll"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'MenuToolsShuffle
        '
        Me.MenuToolsShuffle.Image = My.Resources.Resources.Shuffle16
        resources.ApplyResources(Me.MenuToolsShuffle, "MenuToolsShuffle")
        Me.MenuToolsShuffle.Name = "MenuToolsShuffle"
        '
        'MenuToolsShuffleAll
        '
        Me.MenuToolsShuffleAll.Image = My.Resources.Resources.ShuffleAll16
        resources.ApplyResources(Me.MenuToolsShuffleAll, "MenuToolsShuffleAll")
        Me.MenuToolsShuffleAll.Name = "MenuToolsShuffleAll"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        resources.ApplyResources(Me.ToolStripSeparator17, "ToolStripSeparator17")
        '
        'MenuToolsCustomText
        '
        Me.MenuToolsCustomText.Image = My.Resources.Resources.TextCollectionsEditor16
        resources.ApplyResources(Me.MenuToolsCustomText, "MenuToolsCustomText")
        Me.MenuToolsCustomText.Name = "MenuToolsCustomText"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'MenuToolsPreferences
        '
        Me.MenuToolsPreferences.Name = "MenuToolsPreferences"
        resources.ApplyResources(Me.MenuToolsPreferences, "MenuToolsPreferences")
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuHelpContents, Me.MenuHelpIndex, Me.MenuHelpSearch, Me.ToolStripSeparator5, Me.MenuHelpWebsite, Me.MenuHelpForums, Me.ToolStripSeparator6, Me.MenuHelpAbout, Me.MenuHelpIntroduction})
        Me.MenuHelp.Name = "MenuHelp"
        resources.ApplyResources(Me.MenuHelp, "MenuHelp")
        '
        'MenuHelpContents
        '
        Me.MenuHelpContents.Name = "MenuHelpContents"
        resources.ApplyResources(Me.MenuHelpContents, "MenuHelpContents")
        '
        'MenuHelpIndex
        '
        Me.MenuHelpIndex.Name = "MenuHelpIndex"
        resources.ApplyResources(Me.MenuHelpIndex, "MenuHelpIndex")
        '
        'MenuHelpSearch
        '
        Me.MenuHelpSearch.Name = "MenuHelpSearch"
        resources.ApplyResources(Me.MenuHelpSearch, "MenuHelpSearch")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'MenuHelpWebsite
        '
        Me.MenuHelpWebsite.Name = "MenuHelpWebsite"
        resources.ApplyResources(Me.MenuHelpWebsite, "MenuHelpWebsite")
        '
        'MenuHelpForums
        '
        Me.MenuHelpForums.Name = "MenuHelpForums"
        resources.ApplyResources(Me.MenuHelpForums, "MenuHelpForums")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'MenuHelpAbout
        '
        resources.ApplyResources(Me.MenuHelpAbout, "MenuHelpAbout")
        Me.MenuHelpAbout.Name = "MenuHelpAbout"
        '
        'MenuHelpIntroduction
        '
        Me.MenuHelpIntroduction.Name = "MenuHelpIntroduction"
        resources.ApplyResources(Me.MenuHelpIntroduction, "MenuHelpIntroduction")
        '
        'ToolStripMain
        '
        resources.ApplyResources(Me.ToolStripMain, "ToolStripMain")
        Me.ToolStripMain.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonNew, Me.ButtonOpen, Me.ButtonSave, Me.toolStripSeparator, Me.ButtonPrint, Me.ToolStripSeparator19, Me.ButtonGenerate, Me.ButtonGenerateAll, Me.buttonShuffle, Me.buttonShuffleAll, Me.ButtonAnswerKey, Me.ToolStripSeparator20, Me.ButtonFirstPage, Me.ButtonPreviousPage, Me.LabelCurrentPage, Me.ButtonNextPage, Me.ButtonLastPage, Me.ToolStripSeparator21, Me.ButtonCutItem, Me.ButtonCopyItem, Me.ButtonPaste, Me.ButtonDeleteItem, Me.ToolStripSeparator14, Me.ButtonUndo, Me.ButtonRedo, Me.ToolStripSeparator4, Me.ButtonZoomOut, Me.ComboZoom, Me.ButtonZoomIn, Me.ToolStripSeparator18, Me.ButtonFormatHeader, Me.ButtonFormatFooter})
        Me.ToolStripMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'ButtonNew
        '
        Me.ButtonNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonNew.Image = My.Resources.Resources.New24
        resources.ApplyResources(Me.ButtonNew, "ButtonNew")
        Me.ButtonNew.Name = "ButtonNew"
        '
        'ButtonOpen
        '
        Me.ButtonOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonOpen.Image = My.Resources.Resources.Open24
        resources.ApplyResources(Me.ButtonOpen, "ButtonOpen")
        Me.ButtonOpen.Name = "ButtonOpen"
        '
        'ButtonSave
        '
        Me.ButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Image = My.Resources.Resources.Save24
        Me.ButtonSave.Name = "ButtonSave"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'ButtonPrint
        '
        Me.ButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonPrint, "ButtonPrint")
        Me.ButtonPrint.Image = My.Resources.Resources.Print24
        Me.ButtonPrint.Name = "ButtonPrint"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
        '
        'ButtonGenerate
        '
        Me.ButtonGenerate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonGenerate, "ButtonGenerate")
        Me.ButtonGenerate.Image = My.Resources.Resources.Generate24
        Me.ButtonGenerate.Name = "ButtonGenerate"
        '
        'ButtonGenerateAll
        '
        Me.ButtonGenerateAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonGenerateAll, "ButtonGenerateAll")
        Me.ButtonGenerateAll.Image = My.Resources.Resources.GenerateAll24
        Me.ButtonGenerateAll.Name = "ButtonGenerateAll"
        '
        'buttonShuffle
        '
        Me.buttonShuffle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buttonShuffle.Image = My.Resources.Resources.Randomize24
        resources.ApplyResources(Me.buttonShuffle, "buttonShuffle")
        Me.buttonShuffle.Name = "buttonShuffle"
        '
        'buttonShuffleAll
        '
        Me.buttonShuffleAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buttonShuffleAll.Image = My.Resources.Resources.RandomizeAll24
        resources.ApplyResources(Me.buttonShuffleAll, "buttonShuffleAll")
        Me.buttonShuffleAll.Name = "buttonShuffleAll"
        '
        'ButtonAnswerKey
        '
        Me.ButtonAnswerKey.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonAnswerKey, "ButtonAnswerKey")
        Me.ButtonAnswerKey.Image = My.Resources.Resources.ShowAnswers24
        Me.ButtonAnswerKey.Name = "ButtonAnswerKey"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        resources.ApplyResources(Me.ToolStripSeparator20, "ToolStripSeparator20")
        '
        'ButtonFirstPage
        '
        Me.ButtonFirstPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonFirstPage, "ButtonFirstPage")
        Me.ButtonFirstPage.Image = My.Resources.Resources.FirstPage24
        Me.ButtonFirstPage.Name = "ButtonFirstPage"
        '
        'ButtonPreviousPage
        '
        Me.ButtonPreviousPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonPreviousPage, "ButtonPreviousPage")
        Me.ButtonPreviousPage.Image = My.Resources.Resources.PreviousPage24
        Me.ButtonPreviousPage.Name = "ButtonPreviousPage"
        '
        'LabelCurrentPage
        '
        resources.ApplyResources(Me.LabelCurrentPage, "LabelCurrentPage")
        Me.LabelCurrentPage.Margin = New System.Windows.Forms.Padding(2)
        Me.LabelCurrentPage.Name = "LabelCurrentPage"
        '
        'ButtonNextPage
        '
        Me.ButtonNextPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonNextPage, "ButtonNextPage")
        Me.ButtonNextPage.Image = My.Resources.Resources.NextPage24
        Me.ButtonNextPage.Name = "ButtonNextPage"
        '
        'ButtonLastPage
        '
        Me.ButtonLastPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonLastPage, "ButtonLastPage")
        Me.ButtonLastPage.Image = My.Resources.Resources.LastPage24
        Me.ButtonLastPage.Name = "ButtonLastPage"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        resources.ApplyResources(Me.ToolStripSeparator21, "ToolStripSeparator21")
        '
        'ButtonCutItem
        '
        Me.ButtonCutItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonCutItem, "ButtonCutItem")
        Me.ButtonCutItem.Image = My.Resources.Resources.Cut24
        Me.ButtonCutItem.Name = "ButtonCutItem"
        '
        'ButtonCopyItem
        '
        Me.ButtonCopyItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonCopyItem, "ButtonCopyItem")
        Me.ButtonCopyItem.Image = My.Resources.Resources.Copy24
        Me.ButtonCopyItem.Name = "ButtonCopyItem"
        '
        'ButtonPaste
        '
        Me.ButtonPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonPaste.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonPasteAfter, Me.ButtonPasteBefore})
        Me.ButtonPaste.Image = My.Resources.Resources.Paste24
        resources.ApplyResources(Me.ButtonPaste, "ButtonPaste")
        Me.ButtonPaste.Name = "ButtonPaste"
        '
        'ButtonPasteAfter
        '
        Me.ButtonPasteAfter.Name = "ButtonPasteAfter"
        resources.ApplyResources(Me.ButtonPasteAfter, "ButtonPasteAfter")
        '
        'ButtonPasteBefore
        '
        Me.ButtonPasteBefore.Name = "ButtonPasteBefore"
        resources.ApplyResources(Me.ButtonPasteBefore, "ButtonPasteBefore")
        '
        'ButtonDeleteItem
        '
        Me.ButtonDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonDeleteItem.Image = My.Resources.Resources.Delete24
        resources.ApplyResources(Me.ButtonDeleteItem, "ButtonDeleteItem")
        Me.ButtonDeleteItem.Name = "ButtonDeleteItem"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        resources.ApplyResources(Me.ToolStripSeparator14, "ToolStripSeparator14")
        '
        'ButtonUndo
        '
        Me.ButtonUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonUndo, "ButtonUndo")
        Me.ButtonUndo.Image = My.Resources.Resources.Undo24
        Me.ButtonUndo.Name = "ButtonUndo"
        '
        'ButtonRedo
        '
        Me.ButtonRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonRedo, "ButtonRedo")
        Me.ButtonRedo.Image = My.Resources.Resources.Redo24
        Me.ButtonRedo.Name = "ButtonRedo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'ButtonZoomOut
        '
        Me.ButtonZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonZoomOut, "ButtonZoomOut")
        Me.ButtonZoomOut.Image = My.Resources.Resources.ZoomOut24
        Me.ButtonZoomOut.Name = "ButtonZoomOut"
        Me.ButtonZoomOut.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        '
        'ComboZoom
        '
        Me.ComboZoom.CausesValidation = False
        resources.ApplyResources(Me.ComboZoom, "ComboZoom")
        Me.ComboZoom.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.ComboZoom.Name = "ComboZoom"
        '
        'ButtonZoomIn
        '
        Me.ButtonZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButtonZoomIn, "ButtonZoomIn")
        Me.ButtonZoomIn.Image = My.Resources.Resources.ZoomIn24
        Me.ButtonZoomIn.Name = "ButtonZoomIn"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        resources.ApplyResources(Me.ToolStripSeparator18, "ToolStripSeparator18")
        '
        'ButtonFormatHeader
        '
        Me.ButtonFormatHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonFormatHeader.Image = My.Resources.Resources.Header24
        resources.ApplyResources(Me.ButtonFormatHeader, "ButtonFormatHeader")
        Me.ButtonFormatHeader.Name = "ButtonFormatHeader"
        '
        'ButtonFormatFooter
        '
        Me.ButtonFormatFooter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonFormatFooter.Image = My.Resources.Resources.Footer24
        resources.ApplyResources(Me.ButtonFormatFooter, "ButtonFormatFooter")
        Me.ButtonFormatFooter.Name = "ButtonFormatFooter"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'PanelItems
        '
        Me.PanelItems.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelItems.Controls.Add(Me.PanelSets)
        resources.ApplyResources(Me.PanelItems, "PanelItems")
        Me.PanelItems.Name = "PanelItems"
        '
        'PanelSets
        '
        Me.PanelSets.Controls.Add(Me.TreeViewItems)
        Me.PanelSets.Controls.Add(Me.PanelSetsHeader)
        resources.ApplyResources(Me.PanelSets, "PanelSets")
        Me.PanelSets.Name = "PanelSets"
        '
        'TreeViewItems
        '
        Me.TreeViewItems.BackColor = System.Drawing.Color.White
        Me.TreeViewItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TreeViewItems, "TreeViewItems")
        Me.TreeViewItems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TreeViewItems.Name = "TreeViewItems"
        '
        'PanelSetsHeader
        '
        Me.PanelSetsHeader.Controls.Add(Me.PanelSetsToolStrip)
        Me.PanelSetsHeader.Controls.Add(Me.PanelLabelExerciseSets)
        resources.ApplyResources(Me.PanelSetsHeader, "PanelSetsHeader")
        Me.PanelSetsHeader.Name = "PanelSetsHeader"
        '
        'PanelSetsToolStrip
        '
        Me.PanelSetsToolStrip.Controls.Add(Me.ToolStripSets)
        resources.ApplyResources(Me.PanelSetsToolStrip, "PanelSetsToolStrip")
        Me.PanelSetsToolStrip.Name = "PanelSetsToolStrip"
        '
        'ToolStripSets
        '
        resources.ApplyResources(Me.ToolStripSets, "ToolStripSets")
        Me.ToolStripSets.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSets.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonCollapseAll, Me.ButtonExpandAll})
        Me.ToolStripSets.Name = "ToolStripSets"
        Me.ToolStripSets.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ButtonCollapseAll
        '
        Me.ButtonCollapseAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonCollapseAll.Image = My.Resources.Resources.CollapseAll16
        resources.ApplyResources(Me.ButtonCollapseAll, "ButtonCollapseAll")
        Me.ButtonCollapseAll.Name = "ButtonCollapseAll"
        '
        'ButtonExpandAll
        '
        Me.ButtonExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonExpandAll.Image = My.Resources.Resources.ExpandAll16
        resources.ApplyResources(Me.ButtonExpandAll, "ButtonExpandAll")
        Me.ButtonExpandAll.Name = "ButtonExpandAll"
        '
        'PanelLabelExerciseSets
        '
        Me.PanelLabelExerciseSets.Controls.Add(Me.LabelTitleSets)
        Me.PanelLabelExerciseSets.Controls.Add(Me.ButtonHideExerciseSets)
        resources.ApplyResources(Me.PanelLabelExerciseSets, "PanelLabelExerciseSets")
        Me.PanelLabelExerciseSets.Name = "PanelLabelExerciseSets"
        '
        'LabelTitleSets
        '
        Me.LabelTitleSets.AutoEllipsis = True
        Me.LabelTitleSets.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.LabelTitleSets, "LabelTitleSets")
        Me.LabelTitleSets.Name = "LabelTitleSets"
        '
        'ButtonHideExerciseSets
        '
        Me.ButtonHideExerciseSets.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ButtonHideExerciseSets, "ButtonHideExerciseSets")
        Me.ButtonHideExerciseSets.FlatAppearance.BorderSize = 0
        Me.ButtonHideExerciseSets.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ButtonHideExerciseSets.Image = My.Resources.Resources.ArrowLeft
        Me.ButtonHideExerciseSets.Name = "ButtonHideExerciseSets"
        Me.ToolTip.SetToolTip(Me.ButtonHideExerciseSets, resources.GetString("ButtonHideExerciseSets.ToolTip"))
        Me.ButtonHideExerciseSets.UseVisualStyleBackColor = False
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelDate, Me.ToolStripStatusLabelSpacer, Me.ToolStripStatusLabelCulture, Me.ToolStripStatusLabelSpacerLeft, Me.prgBar})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'ToolStripStatusLabelDate
        '
        Me.ToolStripStatusLabelDate.Name = "ToolStripStatusLabelDate"
        resources.ApplyResources(Me.ToolStripStatusLabelDate, "ToolStripStatusLabelDate")
        '
        'ToolStripStatusLabelSpacer
        '
        resources.ApplyResources(Me.ToolStripStatusLabelSpacer, "ToolStripStatusLabelSpacer")
        Me.ToolStripStatusLabelSpacer.BorderSides = CType(((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right)), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabelSpacer.Name = "ToolStripStatusLabelSpacer"
        '
        'ToolStripStatusLabelCulture
        '
        Me.ToolStripStatusLabelCulture.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ToolStripStatusLabelCulture.Name = "ToolStripStatusLabelCulture"
        resources.ApplyResources(Me.ToolStripStatusLabelCulture, "ToolStripStatusLabelCulture")
        '
        'ToolStripStatusLabelSpacerLeft
        '
        Me.ToolStripStatusLabelSpacerLeft.Name = "ToolStripStatusLabelSpacerLeft"
        resources.ApplyResources(Me.ToolStripStatusLabelSpacerLeft, "ToolStripStatusLabelSpacerLeft")
        Me.ToolStripStatusLabelSpacerLeft.Spring = True
        '
        'prgBar
        '
        Me.prgBar.Maximum = 10
        Me.prgBar.Name = "prgBar"
        resources.ApplyResources(Me.prgBar, "prgBar")
        '
        'ButtonShowExerciseSets
        '
        Me.ButtonShowExerciseSets.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ButtonShowExerciseSets, "ButtonShowExerciseSets")
        Me.ButtonShowExerciseSets.FlatAppearance.BorderSize = 0
        Me.ButtonShowExerciseSets.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ButtonShowExerciseSets.Image = My.Resources.Resources.ArrowRight
        Me.ButtonShowExerciseSets.Name = "ButtonShowExerciseSets"
        Me.ToolTip.SetToolTip(Me.ButtonShowExerciseSets, resources.GetString("ButtonShowExerciseSets.ToolTip"))
        Me.ButtonShowExerciseSets.UseVisualStyleBackColor = False
        '
        'PanelDocumentItemsHiddenBase
        '
        Me.PanelDocumentItemsHiddenBase.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelDocumentItemsHiddenBase.Controls.Add(Me.PanelDocumentItemsHidden)
        resources.ApplyResources(Me.PanelDocumentItemsHiddenBase, "PanelDocumentItemsHiddenBase")
        Me.PanelDocumentItemsHiddenBase.Name = "PanelDocumentItemsHiddenBase"
        '
        'PanelDocumentItemsHidden
        '
        Me.PanelDocumentItemsHidden.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDocumentItemsHidden.Controls.Add(Me.ButtonShowExerciseSets)
        resources.ApplyResources(Me.PanelDocumentItemsHidden, "PanelDocumentItemsHidden")
        Me.PanelDocumentItemsHidden.Name = "PanelDocumentItemsHidden"
        '
        'ToolStripDesign
        '
        resources.ApplyResources(Me.ToolStripDesign, "ToolStripDesign")
        Me.ToolStripDesign.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripDesign.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripDesign.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDesignButtonTitle, Me.ToolStripDesignButtonLine, Me.ToolStripDesignButtonText, Me.ToolStripDesignButtonPicture, Me.ToolStripDesignButtonCustomText, Me.tsbtnLineSpace, Me.ToolStripDesignButtonNumberLine, Me.ToolStripDesignButtonFractionLine, Me.ToolStripDesignButtonSection, Me.ToolStripDesignButtonGallery})
        Me.ToolStripDesign.Name = "ToolStripDesign"
        Me.ToolStripDesign.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripDesignButtonTitle
        '
        Me.ToolStripDesignButtonTitle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonTitle.Image = My.Resources.Resources.Title24
        resources.ApplyResources(Me.ToolStripDesignButtonTitle, "ToolStripDesignButtonTitle")
        Me.ToolStripDesignButtonTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonTitle.Name = "ToolStripDesignButtonTitle"
        '
        'ToolStripDesignButtonLine
        '
        Me.ToolStripDesignButtonLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonLine.Image = My.Resources.Resources.LineElement24
        resources.ApplyResources(Me.ToolStripDesignButtonLine, "ToolStripDesignButtonLine")
        Me.ToolStripDesignButtonLine.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonLine.Name = "ToolStripDesignButtonLine"
        '
        'ToolStripDesignButtonText
        '
        Me.ToolStripDesignButtonText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonText.Image = My.Resources.Resources.TextElement24
        resources.ApplyResources(Me.ToolStripDesignButtonText, "ToolStripDesignButtonText")
        Me.ToolStripDesignButtonText.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonText.Name = "ToolStripDesignButtonText"
        '
        'ToolStripDesignButtonPicture
        '
        Me.ToolStripDesignButtonPicture.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonPicture.Image = My.Resources.Resources.ImageElement24
        resources.ApplyResources(Me.ToolStripDesignButtonPicture, "ToolStripDesignButtonPicture")
        Me.ToolStripDesignButtonPicture.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonPicture.Name = "ToolStripDesignButtonPicture"
        '
        'ToolStripDesignButtonCustomText
        '
        Me.ToolStripDesignButtonCustomText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonCustomText.Image = My.Resources.Resources.QuoteElement24
        resources.ApplyResources(Me.ToolStripDesignButtonCustomText, "ToolStripDesignButtonCustomText")
        Me.ToolStripDesignButtonCustomText.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonCustomText.Name = "ToolStripDesignButtonCustomText"
        '
        'tsbtnLineSpace
        '
        Me.tsbtnLineSpace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnLineSpace.Image = My.Resources.Resources.LineSpacing24
        resources.ApplyResources(Me.tsbtnLineSpace, "tsbtnLineSpace")
        Me.tsbtnLineSpace.Margin = New System.Windows.Forms.Padding(0)
        Me.tsbtnLineSpace.Name = "tsbtnLineSpace"
        '
        'ToolStripDesignButtonNumberLine
        '
        Me.ToolStripDesignButtonNumberLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonNumberLine.Image = My.Resources.Resources.NumberLine24
        resources.ApplyResources(Me.ToolStripDesignButtonNumberLine, "ToolStripDesignButtonNumberLine")
        Me.ToolStripDesignButtonNumberLine.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonNumberLine.Name = "ToolStripDesignButtonNumberLine"
        '
        'ToolStripDesignButtonFractionLine
        '
        Me.ToolStripDesignButtonFractionLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonFractionLine.Image = My.Resources.Resources.FractionLine24
        resources.ApplyResources(Me.ToolStripDesignButtonFractionLine, "ToolStripDesignButtonFractionLine")
        Me.ToolStripDesignButtonFractionLine.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonFractionLine.Name = "ToolStripDesignButtonFractionLine"
        '
        'ToolStripDesignButtonSection
        '
        Me.ToolStripDesignButtonSection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonSection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OneColumnToolStripMenuItem, Me.TwoColumnsToolStripMenuItem, Me.TwoColumnsAutoFlowToolStripMenuItem})
        Me.ToolStripDesignButtonSection.Image = My.Resources.Resources.Section24
        resources.ApplyResources(Me.ToolStripDesignButtonSection, "ToolStripDesignButtonSection")
        Me.ToolStripDesignButtonSection.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonSection.Name = "ToolStripDesignButtonSection"
        Me.ToolStripDesignButtonSection.ShowDropDownArrow = False
        '
        'OneColumnToolStripMenuItem
        '
        Me.OneColumnToolStripMenuItem.Name = "OneColumnToolStripMenuItem"
        resources.ApplyResources(Me.OneColumnToolStripMenuItem, "OneColumnToolStripMenuItem")
        '
        'TwoColumnsToolStripMenuItem
        '
        Me.TwoColumnsToolStripMenuItem.Name = "TwoColumnsToolStripMenuItem"
        resources.ApplyResources(Me.TwoColumnsToolStripMenuItem, "TwoColumnsToolStripMenuItem")
        '
        'TwoColumnsAutoFlowToolStripMenuItem
        '
        Me.TwoColumnsAutoFlowToolStripMenuItem.Name = "TwoColumnsAutoFlowToolStripMenuItem"
        resources.ApplyResources(Me.TwoColumnsAutoFlowToolStripMenuItem, "TwoColumnsAutoFlowToolStripMenuItem")
        '
        'ToolStripDesignButtonGallery
        '
        Me.ToolStripDesignButtonGallery.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDesignButtonGallery.Image = My.Resources.Resources.DesignGallery24
        resources.ApplyResources(Me.ToolStripDesignButtonGallery, "ToolStripDesignButtonGallery")
        Me.ToolStripDesignButtonGallery.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripDesignButtonGallery.Name = "ToolStripDesignButtonGallery"
        '
        'TimerZoom
        '
        Me.TimerZoom.Interval = 1000
        '
        'PanelTabBase
        '
        Me.PanelTabBase.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PanelTabBase.Controls.Add(Me.TabDocuments)
        resources.ApplyResources(Me.PanelTabBase, "PanelTabBase")
        Me.PanelTabBase.Name = "PanelTabBase"
        '
        'TabDocuments
        '
        resources.ApplyResources(Me.TabDocuments, "TabDocuments")
        Me.TabDocuments.IDE2005TabJoined = False
        Me.TabDocuments.IDEPixelArea = False
        Me.TabDocuments.Multiline = True
        Me.TabDocuments.Name = "TabDocuments"
        Me.TabDocuments.OfficeDockSides = False
        Me.TabDocuments.PositionTop = True
        Me.TabDocuments.ShowClose = True
        Me.TabDocuments.ShowDropSelect = False
        Me.TabDocuments.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005
        Me.TabDocuments.TextTips = True
        '
        'ContextMenuStripTabs
        '
        Me.ContextMenuStripTabs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem, Me.CloseAllToolStripMenuItem})
        Me.ContextMenuStripTabs.Name = "ContextMenuStrip"
        resources.ApplyResources(Me.ContextMenuStripTabs, "ContextMenuStripTabs")
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        resources.ApplyResources(Me.CloseToolStripMenuItem, "CloseToolStripMenuItem")
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        resources.ApplyResources(Me.CloseAllToolStripMenuItem, "CloseAllToolStripMenuItem")
        '
        'ImageListPictureEditor
        '
        Me.ImageListPictureEditor.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageListPictureEditor, "ImageListPictureEditor")
        Me.ImageListPictureEditor.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelToolStripDividerLine
        '
        Me.PanelToolStripDividerLine.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.PanelToolStripDividerLine, "PanelToolStripDividerLine")
        Me.PanelToolStripDividerLine.Name = "PanelToolStripDividerLine"
        '
        'Workspace
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelTabBase)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanelItems)
        Me.Controls.Add(Me.PanelDocumentItemsHiddenBase)
        Me.Controls.Add(Me.ToolStripDesign)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.PanelToolStripDividerLine)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "Workspace"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.PanelItems.ResumeLayout(False)
        Me.PanelSets.ResumeLayout(False)
        Me.PanelSetsHeader.ResumeLayout(False)
        Me.PanelSetsToolStrip.ResumeLayout(False)
        Me.ToolStripSets.ResumeLayout(False)
        Me.ToolStripSets.PerformLayout()
        Me.PanelLabelExerciseSets.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelDocumentItemsHiddenBase.ResumeLayout(False)
        Me.PanelDocumentItemsHidden.ResumeLayout(False)
        Me.ToolStripDesign.ResumeLayout(False)
        Me.ToolStripDesign.PerformLayout()
        Me.PanelTabBase.ResumeLayout(False)
        Me.ContextMenuStripTabs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
