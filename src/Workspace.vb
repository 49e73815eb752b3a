' Declares the Windows Forms designer half of the Workspace window, a Form whose controls, menus,
' tool strips, status bar, tree view and document tabs are held as WithEvents fields, so event
' handlers in the same class can attach through Handles clauses. Dispose releases the shared
' components container and then the base Form, in that order. The private fields at the end keep
' window-wide state such as zoom handling, a document count, a save-reminder flag, the clipboard
' item and the active document. That state is read and written by code in the class's other
' members, not here.
Imports System.ComponentModel
Imports Timer = System.Windows.Forms.Timer
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Workspace
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning an explicit Dispose
        ' call; on the finalizer path other managed objects may already be finalized and must not
        ' be touched.
        If disposing Then
            ' The Nothing check lets Dispose run even if the container was never assigned, which
            ' would otherwise throw a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call sits outside both If blocks, so the Form frees its window handle and child
        ' controls on both the explicit and the finalizer path; moving it inside would skip base
        ' cleanup when disposing is False.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields rebind any Handles clauses when reassigned: assigning a new control moves
    ''' the handlers to it, and assigning Nothing detaches them. Friend scope lets other code in the
    ''' same assembly reach these controls directly.
    ''' </summary>
    Friend WithEvents ButtonGenerateAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuToolsGenerateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents PanelDocumentItemsHiddenBase As System.Windows.Forms.Panel
    Friend WithEvents ToolStripStatusLabelDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelSpacerLeft As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelCulture As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertDesignGallery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertAddSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDesign As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDesignButtonTitle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDesignButtonLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDesignButtonText As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDesignButtonPicture As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelSets As System.Windows.Forms.Panel
    Friend WithEvents TreeViewItems As System.Windows.Forms.TreeView
    Friend WithEvents PanelSetsHeader As System.Windows.Forms.Panel
    Friend WithEvents PanelSetsToolStrip As System.Windows.Forms.Panel
    Friend WithEvents ToolStripDesignButtonGallery As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Being a Forms timer, TimerZoom raises Tick on the UI thread, so its handler can touch
    ''' controls without marshalling, but a long handler blocks the window.
    ''' </summary>
    Friend WithEvents TimerZoom As System.Windows.Forms.Timer
    Friend WithEvents ToolStripDesignButtonSection As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OneColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoColumnsAutoFlowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertSection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertSectionOneColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertSectionTwoColumns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertSectionTwoColumnsAuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDesignButtonCustomText As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuInsertCustomText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatFontColor As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' prgBar is a progress bar hosted inside the status strip, so it shares the status strip's
    ''' layout rather than having its own place on the form.
    ''' </summary>
    Friend WithEvents prgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents MenuFormatAnswerLines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnLineSpace As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuInsertLineSpace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileSaveAsQuickDoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewShowStartPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatHeader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatAnswerColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatNumberingSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatNumSysNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatNumSysDocument As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFormatNumSysExerciseSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuFormatFooter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolsShuffle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuToolsShuffleAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents buttonShuffle As System.Windows.Forms.ToolStripButton
    Friend WithEvents buttonShuffleAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelTabBase As System.Windows.Forms.Panel
    ''' <summary>
    ''' TabDocuments is a TabControl from the Crownwood.DotNetMagic library, not the Windows Forms
    ''' TabControl, so its members and events follow that library's API.
    ''' </summary>
    Friend WithEvents TabDocuments As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents MenuEditPasteAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEditPasteBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonPaste As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ButtonPasteAfter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonPasteBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDesignButtonNumberLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDesignButtonFractionLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuInsertNumberLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertFractionLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabelSpacer As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' ContextMenuStripTabs is a standalone context menu; it shows only where some control or code
    ''' assigns or opens it.
    ''' </summary>
    Friend WithEvents ContextMenuStripTabs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberingStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PeriodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParenthesisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CircleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' PanelDocumentItemsHidden is a separate field from PanelDocumentItemsHiddenBase; they are
    ''' distinct controls and changing one does not change the other.
    ''' </summary>
    Friend WithEvents PanelDocumentItemsHidden As System.Windows.Forms.Panel
    Friend WithEvents ButtonShowExerciseSets As System.Windows.Forms.Button
    Friend WithEvents PanelLabelExerciseSets As System.Windows.Forms.Panel
    Friend WithEvents LabelTitleSets As System.Windows.Forms.Label
    Friend WithEvents ButtonHideExerciseSets As System.Windows.Forms.Button
    Friend WithEvents MenuHelpIntroduction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSets As System.Windows.Forms.ToolStrip
    Friend WithEvents ButtonCollapseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonExpandAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListPictureEditor As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonFormatHeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonFormatFooter As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuFormatNumSysExerciseSetLetter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelToolStripDividerLine As System.Windows.Forms.Panel

    ''' <summary>
    ''' Boolean fields start as False in Visual Basic, so this blocking flag is off until code sets
    ''' it; it has to be reset afterwards or later zoom-combo events stay blocked.
    ''' </summary>
    Private m_blockComboZoomEvent As Boolean
    ''' <summary>
    ''' m_zoomList is a plain field, not WithEvents, so it cannot use Handles clauses; any handlers
    ''' on it must be attached with AddHandler.
    ''' </summary>
    Private m_zoomList As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Starts at 0 as an Integer field; incrementing past Integer.MaxValue would raise an
    ''' OverflowException under default checked arithmetic.
    ''' </summary>
    Private m_documentCount As Integer
    Private m_saveReminderActive As Boolean
    Private m_test2 As Boolean
    ''' <summary>
    ''' Friend, so other code in the assembly can read or flip this flag directly; it starts as
    ''' False.
    ''' </summary>
    Friend GlobalPrintSettingsActive As Boolean
    ''' <summary>
    ''' Holds a single DocData.DocObject and is Nothing until assigned, so readers must check for
    ''' Nothing before using it.
    ''' </summary>
    Friend ClipboardItem As DocData.DocObject
    ''' <summary>
    ''' Friend flag, False by default, that other code in the assembly can set directly.
    ''' </summary>
    Friend NewQuickDocument As Boolean
    ''' <summary>
    ''' Nothing until a document is assigned, so any code that reads it before then gets Nothing.
    ''' </summary>
    Private _activeDocument As MyDocument.Document
    ''' <summary>
    ''' Holds a StartPage reference that is Nothing until assigned; keeping it in a field lets later
    ''' code reuse the same instance instead of creating another.
    ''' </summary>
    Private _myStartPage As StartPage
End Class
