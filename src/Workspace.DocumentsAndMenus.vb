Imports System.Globalization
Imports System.IO
Imports ZallaLor.MathResourceStudio.Enums

''' <summary>
''' The main window's start and close, the exercise-sets tree, the document tabs with the start
''' page, and the File, Edit, View, Tools and Help commands. The handlers here only reach the
''' Document methods and the button routines of Workspace.ButtonStatesZoomAndNavigation.vb.
''' </summary>
Partial Friend Class Workspace
    Inherits Form

    ''' <summary>
    ''' DocumentChanged, SetZoom and SetDocumentNumbering recognise the start page by this title.
    ''' </summary>
    Private Const StartPageTitle As String = "Start Page"

#Region "Form"

    ''' <summary>
    ''' Restores the saved settings and fills the tree and the zoom list. Until a document is
    ''' open every document command stays disabled.
    ''' </summary>
    Private Sub Workspace_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing settings file leaves every setting at its default.
        ApplicationSettings.LoadAppSettings()
        GlobalSettings.SetupMyDocumentsFolders()

        RestoreMainWindow()
        PanelItems.Width = ApplicationSettings.LeftPaneWidth
        If ApplicationSettings.LargeToolBarButtons Then
            ToolStripMain.ImageScalingSize = New Size(24, 24)
        Else
            ToolStripMain.ImageScalingSize = New Size(16, 16)
        End If

        ToolStripStatusLabelDate.Text = Now.Date.ToString("D", CultureInfo.CurrentCulture)
        ToolStripStatusLabelCulture.Text = CultureInfo.CurrentCulture.DisplayName

        FillTreeViewItems()
        FillZoomLists()

        DisableAllButtons()
        If ApplicationSettings.StartPage Then ShowStartPage()
        SetSaveReminderInterval(ApplicationSettings.BackupInterval)

        ' From here on the resize handlers store the pane width and recalculate the zoom.
        m_blockOnLoad = False
    End Sub

    ''' <summary>
    ''' The introduction opens once, at the first start, when the main window (and no longer the
    ''' splash screen) is on the screen.
    ''' </summary>
    Private Sub Workspace_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If ApplicationSettings.IntroductionShown Then Return
        ' Set first, so the introduction is shown only once even if it is closed early.
        ApplicationSettings.IntroductionShown = True
        Using introductionForm As New Introduction
            introductionForm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Every open document is closed first, which asks about unsaved changes. Cancel on that
    ''' question keeps the program open.
    ''' </summary>
    Private Sub Workspace_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not CloseAllDocuments() Then
            e.Cancel = True
            Return
        End If

        SaveDocumentTimer.Stop()
        TimerZoom.Stop()

        SaveTreeViewFolders()
        SaveMainWindow()
        ' Preferences > reset deletes appsettings.xml and sets the flag, so the defaults come back
        ' at the next start instead of the settings of this session.
        If Not GlobalSettings.BlockSaveAppSettings Then
            ApplicationSettings.SaveAppSettings()
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so the form sees every key first. The page keys act only while the page
    ''' display has the focus, so the zoom box, the tree and the options pane keep their keys.
    ''' </summary>
    Private Sub Workspace_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If ActiveDocument Is Nothing Then Return
        If Not ActiveDocument.DocInterface.PanelDisplay.Focused Then Return
        Select Case e.KeyCode
            Case Keys.PageDown
                GoToNextPage()
            Case Keys.PageUp
                GoToPreviousPage()
            Case Keys.Home
                GoToFirstPage()
            Case Keys.End
                GoToLastPage()
            Case Else
                Return
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A new window size changes the display, so "Page Width" and "Whole Page" are worked out
    ''' again once the resizing has stopped for the TimerZoom interval.
    ''' </summary>
    Private Sub Workspace_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If m_blockOnLoad Then Return
        If WindowState = FormWindowState.Minimized Then Return
        TimerZoom.Stop()
        TimerZoom.Start()
    End Sub

    Private Sub PanelItems_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelItems.Resize
        If m_blockOnLoad Then Return
        ApplicationSettings.LeftPaneWidth = PanelItems.Width
        TimerZoom.Stop()
        TimerZoom.Start()
    End Sub

    Private Sub TimerZoom_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerZoom.Tick
        ' One tick per resize: the timer is started again by the next resize.
        TimerZoom.Stop()
        ProcessZoom()
    End Sub

    Private Sub MenuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The save reminder. Each changed document is offered for saving; the flag keeps a second
    ''' tick from asking again while the question is still open.
    ''' </summary>
    Private Sub SaveDocumentTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveDocumentTimer.Tick
        If m_saveReminderActive Then Return
        m_saveReminderActive = True
        For Each doc As MyDocument.Document In Documents.ToArray()
            If doc.DocumentChanged Then
                If MessageBox.Show(doc.Name & vbCrLf & vbCrLf & My.Resources.MessageSaveChangesToFile, My.Application.Info.ProductName, _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                                   Utilities.GetMessageBoxOptions()) = Windows.Forms.DialogResult.Yes Then
                    doc.Save()
                    UpdateDocumentTab(doc)
                End If
            End If
        Next
        m_saveReminderActive = False
    End Sub

    ''' <summary>
    ''' Takes the index of the Preferences reminder list: 0 = no reminder, 1 = 5 minutes, 2 = 10
    ''' minutes, 3 = 15 minutes.
    ''' </summary>
    Public Sub SetSaveReminderInterval(ByVal reminderIndex As Integer)
        SaveDocumentTimer.Stop()
        If reminderIndex > 0 Then
            SaveDocumentTimer.Interval = reminderIndex * 5 * 60 * 1000
            SaveDocumentTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' A window never saved (width 0) keeps the maximized state of the designer.
    ''' </summary>
    Private Sub RestoreMainWindow()
        Dim dimensions As WindowDimensions = ApplicationSettings.MainWindowDimensions
        If dimensions.Width <= 0 OrElse dimensions.Height <= 0 Then Return
        Me.StartPosition = FormStartPosition.Manual
        Me.Bounds = New Rectangle(dimensions.Left, dimensions.Top, dimensions.Width, dimensions.Height)
        If dimensions.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' A maximized or minimized window keeps the size it had before, RestoreBounds, so it comes
    ''' back at that size when restored. A minimized window starts normal next time.
    ''' </summary>
    Private Sub SaveMainWindow()
        Dim bounds As Rectangle = Me.Bounds
        If Me.WindowState <> FormWindowState.Normal Then bounds = Me.RestoreBounds
        ApplicationSettings.MainWindowDimensions.Left = bounds.Left
        ApplicationSettings.MainWindowDimensions.Top = bounds.Top
        ApplicationSettings.MainWindowDimensions.Width = bounds.Width
        ApplicationSettings.MainWindowDimensions.Height = bounds.Height
        If Me.WindowState = FormWindowState.Maximized Then
            ApplicationSettings.MainWindowDimensions.WindowState = FormWindowState.Maximized
        Else
            ApplicationSettings.MainWindowDimensions.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' ComboZoom shows percentages and the two fitted sizes; m_zoomList holds the same steps as
    ''' scale factors in ascending order, for zoom in and zoom out.
    ''' </summary>
    Private Sub FillZoomLists()
        Dim zoomSteps() As Integer = {25, 50, 66, 75, 100, 125, 150, 200, 300}

        m_zoomList = New ListBox
        m_blockComboZoomEvent = True
        ComboZoom.Items.Clear()
        For Each zoomStep As Integer In zoomSteps
            m_zoomList.Items.Add(CDec(zoomStep) / 100D)
            ComboZoom.Items.Add(zoomStep.ToString(CultureInfo.InvariantCulture) & "%")
        Next
        ComboZoom.Items.Add("Page Width")
        ComboZoom.Items.Add("Whole Page")

        ' The saved zoom, e.g. 0.66 shows as "66%".
        ComboZoom.Text = Convert.ToInt32(ApplicationSettings.Zoom * 100).ToString(CultureInfo.InvariantCulture) & "%"
        m_currentComboZoomText = ComboZoom.Text
        m_blockComboZoomEvent = False
    End Sub

#End Region

#Region "Exercise Sets Tree"

    ''' <summary>
    ''' One folder per category, in the order the categories first appear in the catalogue, each
    ''' holding its sets by ListName. The folders open as they were left.
    ''' </summary>
    Private Sub FillTreeViewItems()
        Dim references As MyCollections.TCollection(Of SetReference)
        If GlobalSettings.Light Then
            references = SetReferencesLight.Items
        Else
            references = SetReferences.Items
        End If

        TreeViewItems.BeginUpdate()
        TreeViewItems.Nodes.Clear()
        For Each reference As SetReference In references
            Dim folderNode As TreeNode = Nothing
            For Each node As TreeNode In TreeViewItems.Nodes
                If node.Text = reference.ListCategory Then
                    folderNode = node
                    Exit For
                End If
            Next
            If folderNode Is Nothing Then folderNode = TreeViewItems.Nodes.Add(reference.ListCategory)
            folderNode.Nodes.Add(reference.ListName)
        Next
        For Each folderNode As TreeNode In TreeViewItems.Nodes
            If IsFolderExpanded(folderNode.Text) Then folderNode.Expand()
        Next
        TreeViewItems.EndUpdate()
    End Sub

    ''' <summary>
    ''' Enter on a set adds a set of that type to the active document.
    ''' </summary>
    Private Sub TreeViewItems_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TreeViewItems.KeyDown
        If e.KeyCode = Keys.Enter Then
            AddSelectedSet()
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub ButtonCollapseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCollapseAll.Click
        TreeViewItems.CollapseAll()
    End Sub

    Private Sub ButtonExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonExpandAll.Click
        TreeViewItems.ExpandAll()
    End Sub

    ''' <summary>
    ''' A folder node does nothing. With no document open, a new one is made for the set.
    ''' </summary>
    Private Sub AddSelectedSet()
        Dim node As TreeNode = TreeViewItems.SelectedNode
        If node Is Nothing OrElse node.Parent Is Nothing Then Return
        Cursor.Current = Cursors.WaitCursor
        AcquireActiveDocument().AddSetElement(node.Text, False)
        UpdateAfterEdit()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SaveTreeViewFolders()
        For Each folderNode As TreeNode In TreeViewItems.Nodes
            SetFolderExpanded(folderNode.Text, folderNode.IsExpanded)
        Next
    End Sub

    ''' <summary>
    ''' The categories of SetReferences and the TreeViewFolders properties pair one to one; only
    ''' "Graphs" and "Ratio and Percent" are spelled differently there.
    ''' </summary>
    Private Shared Function IsFolderExpanded(ByVal category As String) As Boolean
        Dim folders As TreeViewFolders = ApplicationSettings.TreeViewFolders
        Select Case category
            Case "Advanced Number Operations" : Return folders.AdvancedNumberOperations
            Case "Algebra" : Return folders.Algebra
            Case "Basic Number Operations" : Return folders.BasicNumberOperations
            Case "Coordinates" : Return folders.Coordinates
            Case "Fractions" : Return folders.Fractions
            Case "Geometry" : Return folders.Geometry
            Case "Graphs" : Return folders.Graphing
            Case "Measurement" : Return folders.Measurement
            Case "Money" : Return folders.Money
            Case "Number Concepts" : Return folders.NumberConcepts
            Case "Numeration" : Return folders.Numeration
            Case "Puzzles" : Return folders.Puzzles
            Case "Ratio and Percent" : Return folders.RatioPercent
            Case "Tables and Drills" : Return folders.TablesAndDrills
            Case "Time" : Return folders.Time
        End Select
        Return False
    End Function

    Private Shared Sub SetFolderExpanded(ByVal category As String, ByVal expanded As Boolean)
        Dim folders As TreeViewFolders = ApplicationSettings.TreeViewFolders
        Select Case category
            Case "Advanced Number Operations" : folders.AdvancedNumberOperations = expanded
            Case "Algebra" : folders.Algebra = expanded
            Case "Basic Number Operations" : folders.BasicNumberOperations = expanded
            Case "Coordinates" : folders.Coordinates = expanded
            Case "Fractions" : folders.Fractions = expanded
            Case "Geometry" : folders.Geometry = expanded
            Case "Graphs" : folders.Graphing = expanded
            Case "Measurement" : folders.Measurement = expanded
            Case "Money" : folders.Money = expanded
            Case "Number Concepts" : folders.NumberConcepts = expanded
            Case "Numeration" : folders.Numeration = expanded
            Case "Puzzles" : folders.Puzzles = expanded
            Case "Ratio and Percent" : folders.RatioPercent = expanded
            Case "Tables and Drills" : folders.TablesAndDrills = expanded
            Case "Time" : folders.Time = expanded
        End Select
    End Sub

#End Region

#Region "Documents and Tabs"

    ''' <summary>
    ''' A new empty document in its own tab, named Document1, Document2 ... in the order made.
    ''' </summary>
    Friend Function NewDocument() As MyDocument.Document
        Cursor.Current = Cursors.WaitCursor
        m_documentCount += 1
        Dim documentName As String = "Document" & m_documentCount.ToString(CultureInfo.InvariantCulture)
        Dim doc As New MyDocument.Document
        doc.Name = documentName
        Documents.Add(doc, documentName)
        doc.SetupNewDocument()
        AddDocumentTab(doc)
        Cursor.Current = Cursors.Default
        Return doc
    End Function

    ''' <summary>
    ''' Opens a saved document in a new tab. A document that is already open only has its tab
    ''' selected. Returns False when the file could not be read; Document.Open has said why.
    ''' </summary>
    Friend Function OpenDocument(ByVal filePath As String) As Boolean
        For Each openedDocument As MyDocument.Document In Documents
            If String.Equals(openedDocument.FilePath, filePath, StringComparison.OrdinalIgnoreCase) Then
                TabDocuments.SelectedTab = DocumentTab(openedDocument)
                Return True
            End If
        Next

        Cursor.Current = Cursors.WaitCursor
        Dim doc As New MyDocument.Document
        If Not doc.Open(filePath, False) Then
            doc.Close()
            MyDocument.Document.HideProgressBar()
            Cursor.Current = Cursors.Default
            Return False
        End If
        doc.FilePath = filePath
        doc.Name = Path.GetFileName(filePath)
        ' The key is what Save As proposes as the file name.
        Documents.Add(doc, Path.GetFileNameWithoutExtension(filePath))
        doc.SetupAfterOpenFromFile()
        AddDocumentTab(doc)

        Utilities.AddToRecentDocuments(filePath)
        If MyStartPage IsNot Nothing Then MyStartPage.GetRecentDocuments()
        MyDocument.Document.HideProgressBar()
        Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' A quick document opens as a new, unsaved document built from the file, so saving it asks
    ''' for a name and leaves the quick document as it was.
    ''' </summary>
    Private Sub OpenQuickDocument(ByVal filePath As String)
        Cursor.Current = Cursors.WaitCursor
        Dim doc As New MyDocument.Document
        If Not doc.Open(filePath, True) Then
            doc.Close()
            MyDocument.Document.HideProgressBar()
            Cursor.Current = Cursors.Default
            Return
        End If
        m_documentCount += 1
        Dim documentName As String = "Document" & m_documentCount.ToString(CultureInfo.InvariantCulture)
        doc.Name = documentName
        Documents.Add(doc, documentName)
        doc.SetupAfterOpenFromFile()
        AddDocumentTab(doc)
        MyDocument.Document.HideProgressBar()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Puts the document's page view in a new tab and selects it. The document's changes and its
    ''' page menu are passed on to the form from here on.
    ''' </summary>
    Private Sub AddDocumentTab(ByVal doc As MyDocument.Document)
        AddHandler doc.OnDocumentChanged, AddressOf OnDocumentChanged
        AddHandler doc.DocInterface.OnContextMenuItemClick, AddressOf OnContextEditButtonClick

        Dim page As New Crownwood.DotNetMagic.Controls.TabPage(doc.Name, doc.DocInterface)
        ' The tab finds its document through Tag; the start page has none.
        page.Tag = doc
        TabDocuments.TabPages.Add(page)
        TabDocuments.SelectedTab = page
    End Sub

    Private Function DocumentTab(ByVal doc As MyDocument.Document) As Crownwood.DotNetMagic.Controls.TabPage
        For Each page As Crownwood.DotNetMagic.Controls.TabPage In TabDocuments.TabPages
            If page.Tag Is doc Then Return page
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' After Save or Save As the tab shows the file name.
    ''' </summary>
    Private Sub UpdateDocumentTab(ByVal doc As MyDocument.Document)
        If doc.FilePath = String.Empty Then Return
        doc.Name = Path.GetFileName(doc.FilePath)
        Dim page As Crownwood.DotNetMagic.Controls.TabPage = DocumentTab(doc)
        If page IsNot Nothing Then page.Title = doc.Name
    End Sub

    ''' <summary>
    ''' Is the file open in one of the tabs. Document.SaveAs will not write over an open document.
    ''' </summary>
    Public Function IsOpen(ByVal fileName As String) As Boolean
        For Each doc As MyDocument.Document In Documents
            If String.Equals(doc.FilePath, fileName, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The active document, or a new one when none is open (the start page is selected).
    ''' </summary>
    Private Function AcquireActiveDocument() As MyDocument.Document
        If ActiveDocument Is Nothing Then NewDocument()
        Return ActiveDocument
    End Function

    ''' <summary>
    ''' A changed document is offered for saving first; Cancel, or a save that did not happen,
    ''' keeps it open and returns False.
    ''' </summary>
    Private Function CloseDocument(ByVal doc As MyDocument.Document) As Boolean
        If doc.DocumentChanged Then
            Select Case MessageBox.Show(doc.Name & vbCrLf & vbCrLf & My.Resources.MessageSaveChangesToFile, My.Application.Info.ProductName, _
                                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                                        Utilities.GetMessageBoxOptions())
                Case Windows.Forms.DialogResult.Yes
                    If Not doc.Save() Then Return False
                Case Windows.Forms.DialogResult.No
                Case Else
                    Return False
            End Select
        End If

        ' Options marked "save as default" in the options pane are kept for the next sets.
        doc.SaveItemOptions()

        RemoveHandler doc.OnDocumentChanged, AddressOf OnDocumentChanged
        RemoveHandler doc.DocInterface.OnContextMenuItemClick, AddressOf OnContextEditButtonClick
        Documents.Remove(doc)
        ' Removing the selected tab selects a neighbour, which becomes the active document.
        Dim page As Crownwood.DotNetMagic.Controls.TabPage = DocumentTab(doc)
        If page IsNot Nothing Then TabDocuments.TabPages.Remove(page)
        If ActiveDocument Is doc Then ActiveDocument = Nothing
        doc.Close()
        If page IsNot Nothing Then page.Dispose()
        DocumentChanged()
        Return True
    End Function

    Private Function CloseAllDocuments() As Boolean
        For Each doc As MyDocument.Document In Documents.ToArray()
            If Not CloseDocument(doc) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Closes the document of the selected tab; on the start page only its tab goes.
    ''' </summary>
    Private Sub CloseSelectedTab()
        Dim page As Crownwood.DotNetMagic.Controls.TabPage = TabDocuments.SelectedTab
        If page Is Nothing Then Return
        Dim doc As MyDocument.Document = TryCast(page.Tag, MyDocument.Document)
        If doc Is Nothing Then
            ' MyStartPage stays, so Save As can still refresh its list and it can be shown again.
            TabDocuments.TabPages.Remove(page)
        Else
            CloseDocument(doc)
        End If
    End Sub

    ''' <summary>
    ''' The selected tab's document becomes the active one, and the buttons, zoom and numbering
    ''' marks follow it. On the start page there is no active document.
    ''' </summary>
    Private Sub TabDocuments_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabDocuments.SelectionChanged
        If TabDocuments.TabPages.Count = 0 OrElse TabDocuments.SelectedTab Is Nothing Then
            ActiveDocument = Nothing
            DocumentChanged()
            Return
        End If

        ActiveDocument = TryCast(TabDocuments.SelectedTab.Tag, MyDocument.Document)
        If ActiveDocument Is Nothing AndAlso NewQuickDocument AndAlso MyStartPage IsNot Nothing Then
            ' A quick document was saved since the start page last read its lists.
            MyStartPage.GetRecentDocuments()
            MyStartPage.GetQuickDocuments()
            NewQuickDocument = False
        End If

        DocumentChanged()
        SetZoom()
        m_currentComboZoomText = ComboZoom.Text
        SetDocumentNumbering()
        SetNumberingStyleChecks()
    End Sub

    Private Sub TabDocuments_ClosePressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabDocuments.ClosePressed
        CloseSelectedTab()
    End Sub

    ''' <summary>
    ''' The right button selects the tab under the mouse first, so the menu acts on that tab.
    ''' </summary>
    Private Sub TabDocuments_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TabDocuments.MouseClick
        If e.Button = MouseButtons.Right AndAlso TabDocuments.TabPages.Count > 0 Then
            ContextMenuStripTabs.Show(TabDocuments, e.Location)
        End If
    End Sub

    Private Sub ContextMenuStripTabs_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripTabs.Opening
        CloseToolStripMenuItem.Enabled = TabDocuments.SelectedTab IsNot Nothing
        CloseAllToolStripMenuItem.Enabled = Documents.Count > 0
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        CloseSelectedTab()
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        CloseAllDocuments()
    End Sub

    ''' <summary>
    ''' Buttons that follow the document after any change made from this form.
    ''' </summary>
    Private Sub UpdateAfterEdit()
        UpdateEditButtons()
        UpdateUndoButtons()
        UpdateMoveButtons()
    End Sub

#End Region

#Region "Start Page"

    ''' <summary>
    ''' The start page is made once and then only shown again; its lists are read afresh each time.
    ''' </summary>
    Private Sub ShowStartPage()
        If MyStartPage Is Nothing Then
            MyStartPage = New StartPage
            AddHandler MyStartPage.OnRecentDocSelected, AddressOf OnRecentDocSelected
            AddHandler MyStartPage.OnQuickDocSelected, AddressOf OnQuickDocSelected
        End If
        MyStartPage.GetRecentDocuments()
        MyStartPage.GetQuickDocuments()
        NewQuickDocument = False

        Dim page As Crownwood.DotNetMagic.Controls.TabPage = StartPageTab()
        If page Is Nothing Then
            page = New Crownwood.DotNetMagic.Controls.TabPage(StartPageTitle, MyStartPage)
            TabDocuments.TabPages.Insert(0, page)
        End If
        TabDocuments.SelectedTab = page
    End Sub

    Private Function StartPageTab() As Crownwood.DotNetMagic.Controls.TabPage
        If MyStartPage Is Nothing Then Return Nothing
        For Each page As Crownwood.DotNetMagic.Controls.TabPage In TabDocuments.TabPages
            If MyStartPage.Parent Is page Then Return page
        Next
        Return Nothing
    End Function

    Private Sub MenuViewShowStartPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewShowStartPage.Click
        ShowStartPage()
    End Sub

    ''' <summary>
    ''' A recent document that can no longer be opened is taken off the list.
    ''' </summary>
    Private Sub OnRecentDocSelected(ByVal sender As Object, ByVal e As EventArgs.RecentDocSelectedEventArgs)
        If Not OpenDocument(e.FilePath) Then
            Utilities.RemoveFromRecentDocuments(e.FilePath)
            MyStartPage.GetRecentDocuments()
        End If
    End Sub

    Private Sub OnQuickDocSelected(ByVal sender As Object, ByVal e As EventArgs.RecentDocSelectedEventArgs)
        OpenQuickDocument(e.FilePath)
    End Sub

#End Region

#Region "File Menu"

    Private Sub MenuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileNew.Click, ButtonNew.Click
        NewDocument()
    End Sub

    Private Sub MenuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileOpen.Click, ButtonOpen.Click
        Dim fileName As String
        Using ofd As New OpenFileDialog
            ofd.InitialDirectory = GlobalSettings.AcquireDocumentsDirectory
            ofd.Filter = "Math Resource Document (*.mrd)|*.mrd"
            ofd.CheckFileExists = True
            If ofd.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
            fileName = ofd.FileName
        End Using
        OpenDocument(fileName)
    End Sub

    Private Sub MenuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileClose.Click
        If ActiveDocument Is Nothing Then Return
        CloseDocument(ActiveDocument)
    End Sub

    Private Sub MenuFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileSave.Click, ButtonSave.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.Save()
        UpdateDocumentTab(ActiveDocument)
    End Sub

    Private Sub MenuFileSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileSaveAs.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.SaveAs()
        UpdateDocumentTab(ActiveDocument)
    End Sub

    Private Sub MenuFileSaveAsQuickDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFileSaveAsQuickDoc.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.SaveAsQuickDocument()
    End Sub

    Private Sub MenuFilePageSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFilePageSetup.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.PageSetup()
        UpdateAfterEdit()
    End Sub

    Private Sub MenuFilePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFilePrint.Click, ButtonPrint.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.Print()
        ' Printing with "regenerate" gives the sets new exercises.
        UpdateAfterEdit()
    End Sub

#End Region

#Region "Edit Menu"

    Private Sub MenuEditUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditUndo.Click, ButtonUndo.Click
        If ActiveDocument Is Nothing OrElse ActiveDocument.UndoRedo.UndoStack.Count = 0 Then Return
        Cursor.Current = Cursors.WaitCursor
        ActiveDocument.Undo()
        UpdateAfterEdit()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub MenuEditRedo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditRedo.Click, ButtonRedo.Click
        If ActiveDocument Is Nothing OrElse ActiveDocument.UndoRedo.RedoStack.Count = 0 Then Return
        Cursor.Current = Cursors.WaitCursor
        ActiveDocument.Redo()
        UpdateAfterEdit()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The cut section or element is kept in ClipboardItem, which enables the paste commands.
    ''' </summary>
    Private Sub MenuEditCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditCut.Click, ButtonCutItem.Click
        If ActiveDocument Is Nothing OrElse ActiveDocument.DocumentData.SelectedObject Is Nothing Then Return
        Cursor.Current = Cursors.WaitCursor
        ClipboardItem = ActiveDocument.CutSelectedObject()
        UpdateAfterEdit()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub MenuEditCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditCopy.Click, ButtonCopyItem.Click
        If ActiveDocument Is Nothing OrElse ActiveDocument.DocumentData.SelectedObject Is Nothing Then Return
        ClipboardItem = ActiveDocument.CopyActiveObject()
        UpdateEditButtons()
    End Sub

    Private Sub MenuEditPasteAfter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditPasteAfter.Click, ButtonPasteAfter.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.PasteObject(ClipboardItem, PastePositionEnumeration.PasteAfter)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuEditPasteBefore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditPasteBefore.Click, ButtonPasteBefore.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.PasteObject(ClipboardItem, PastePositionEnumeration.PasteBefore)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuEditDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEditDelete.Click, ButtonDeleteItem.Click
        DeleteItem()
        UpdateEditButtons()
    End Sub

#End Region

#Region "View Menu"

    Private Sub MenuViewAnswerKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewAnswerKey.Click, ButtonAnswerKey.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.ShowKey()
    End Sub

    Private Sub MenuViewFirstPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewFirstPage.Click, ButtonFirstPage.Click
        GoToFirstPage()
    End Sub

    Private Sub MenuViewPreviousPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewPreviousPage.Click, ButtonPreviousPage.Click
        GoToPreviousPage()
    End Sub

    Private Sub MenuViewNextPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewNextPage.Click, ButtonNextPage.Click
        GoToNextPage()
    End Sub

    Private Sub MenuViewLastPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewLastPage.Click, ButtonLastPage.Click
        GoToLastPage()
    End Sub

    Private Sub MenuViewZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewZoomIn.Click, ButtonZoomIn.Click
        ProcessZoom("zoomin")
        m_currentComboZoomText = ComboZoom.Text
    End Sub

    Private Sub MenuViewZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewZoomOut.Click, ButtonZoomOut.Click
        ProcessZoom("zoomout")
        m_currentComboZoomText = ComboZoom.Text
    End Sub

    ''' <summary>
    ''' A value picked from the list. Text that matches no entry (typed, or written by the zoom
    ''' routines) leaves SelectedIndex at -1 and is handled by KeyUp instead.
    ''' </summary>
    Private Sub ComboZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboZoom.SelectedIndexChanged
        If m_blockComboZoomEvent Then Return
        If ComboZoom.SelectedIndex < 0 Then Return
        ProcessZoom()
    End Sub

    ''' <summary>
    ''' Only digits and the percent sign can be typed, so a value that is not a number is refused.
    ''' </summary>
    Private Sub ComboZoom_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboZoom.KeyPress
        If Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "%"c OrElse Char.IsControl(e.KeyChar) Then Return
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter applies the typed value; ProcessZoomValue refuses one outside 25 to 300.
    ''' </summary>
    Private Sub ComboZoom_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboZoom.KeyUp
        If e.KeyCode = Keys.Enter Then
            ProcessZoomValue(ComboZoom.Text)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Typed text that was never applied is replaced by the zoom in force.
    ''' </summary>
    Private Sub ComboZoom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboZoom.LostFocus
        If m_currentComboZoomText = String.Empty OrElse ComboZoom.Text = m_currentComboZoomText Then Return
        m_blockComboZoomEvent = True
        ComboZoom.Text = m_currentComboZoomText
        m_blockComboZoomEvent = False
    End Sub

#End Region

#Region "Tools and Help Menus"

    Private Sub MenuToolsGenerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsGenerate.Click, ButtonGenerate.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.GenerateSet()
        UpdateAfterEdit()
    End Sub

    Private Sub MenuToolsGenerateAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsGenerateAll.Click, ButtonGenerateAll.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.GenerateSets()
        UpdateAfterEdit()
    End Sub

    Private Sub MenuToolsShuffle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsShuffle.Click, buttonShuffle.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.ShuffleSet()
        UpdateAfterEdit()
    End Sub

    Private Sub MenuToolsShuffleAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsShuffleAll.Click, buttonShuffleAll.Click
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.ShuffleSets()
        UpdateAfterEdit()
    End Sub

    ''' <summary>
    ''' Preferences sets the save reminder itself through SetSaveReminderInterval.
    ''' </summary>
    Private Sub MenuToolsPreferences_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsPreferences.Click
        Using preferencesForm As New Preferences
            preferencesForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MenuToolsCustomText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuToolsCustomText.Click
        Using customTextForm As New Dialogs.FormEditCustomText
            customTextForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MenuHelpContents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpContents.Click
        Help.ShowHelp(Me, Application.StartupPath & GlobalSettings.HelpFile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub MenuHelpIndex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpIndex.Click
        Help.ShowHelp(Me, Application.StartupPath & GlobalSettings.HelpFile, HelpNavigator.Index)
    End Sub

#End Region

End Class
