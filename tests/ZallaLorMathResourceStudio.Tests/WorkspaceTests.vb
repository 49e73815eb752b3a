Imports System.IO
Imports System.Reflection
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ExerciseItem = ZallaLor.MathResourceStudio.Items.Exercise

''' <summary>
''' The main window through its own handlers: the form is the default instance the program starts
''' with, shown so that its Load runs, and commands are given by clicking its menu items.
''' </summary>
Public Class WorkspaceTests

    ''' <summary>
    ''' Returns the program's default main window and shows it only if it is not yet visible, so its
    ''' Load handler runs once and a window already shown is reused as it is.
    ''' </summary>
    Private Shared Function ShownWorkspace() As Workspace
        ' Keeps the one-time introduction wizard from opening during the test.
        ApplicationSettings.IntroductionShown = True
        ' The My.Forms default instance is created on first access and created anew after
        ' CloseWorkspace disposes it, which is how each test starts with a fresh window.
        Dim form As Workspace = ZallaLor.MathResourceStudio.My.MyProject.Forms.Workspace
        If Not form.Visible Then form.Show()
        Return form
    End Function

    ''' <summary>
    ''' File > New, then the set chosen in the tree and Enter, as a user adds one.
    ''' </summary>
    Private Shared Function NewDocumentWithSets(ByVal form As Workspace, ByVal ParamArray listNames() As String) As Document
        ' Each call opens a new document, which becomes the active one; with no list names it
        ' stays empty, as the zoom and insert tests need.
        form.MenuFileNew.PerformClick()
        For Each listName As String In listNames
            ' Top-level nodes are the category folders, so only their children are searched for
            ' the set; First throws when no node has that text.
            form.TreeViewItems.SelectedNode = form.TreeViewItems.Nodes.Cast(Of TreeNode)() _
                .SelectMany(Function(folder) folder.Nodes.Cast(Of TreeNode)()).First(Function(node) node.Text = listName)
            ' Enter goes through Control.OnKeyDown so the tree's KeyDown handler adds the selected
            ' set; naming the same set twice adds it twice.
            Raise(form.TreeViewItems, GetType(Control), "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Next
        Return form.ActiveDocument
    End Function

    ''' <summary>
    ''' Raises a control's event the way a key press or focus change does.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal declaringType As Type, ByVal methodName As String, ByVal e As System.EventArgs)
        ' GetMethod matches the non-public instance method by name and by the argument's runtime
        ' type, so each On method must be given its exact EventArgs class; Invoke dispatches
        ' virtually, and the method raises the event to the form's handlers.
        declaringType.GetMethod(methodName, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Closes the program's window as File > Exit does, after marking the test's documents saved
    ''' so that no question is asked. The next test gets a new window.
    ''' </summary>
    Private Shared Sub CloseWorkspace(ByVal form As Workspace)
        ' Cleared on every open document so Exit closes without a save prompt; the form is then
        ' disposed so the next ShownWorkspace gets a new instance.
        For Each doc As Document In form.Documents
            doc.DocumentChanged = False
        Next
        form.MenuFileExit.PerformClick()
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Every element of every section, in section order and then element order.
    ''' </summary>
    Private Shared Function Elements(ByVal doc As Document) As List(Of Element)
        Return doc.DocumentData.Sections.Cast(Of Section)().SelectMany(Function(s) s.DataElements.Cast(Of Element)()).ToList()
    End Function

    ''' <summary>
    ''' Formatted solutions of all exercises in document order, compared as a list to tell whether
    ''' two documents hold the same exercises.
    ''' </summary>
    Private Shared Function Solutions(ByVal doc As Document) As List(Of String)
        Return Elements(doc).SelectMany(Function(element) element.Items.OfType(Of ExerciseItem)()) _
            .Select(Function(exercise) exercise.AcquireFormattedSolution()).ToList()
    End Function

    <Fact>
    Public Sub TreeHoldsTheCatalogueByCategoryAndEnterAddsTheChosenSet()
        Dim form As Workspace = ShownWorkspace()
        Try
            ' Each catalogue entry as "category / name", sorted on both sides so tree order does
            ' not matter; a missing, extra or duplicated set makes the lists differ.
            Dim expected = New SetReferences().Items.Select(Function(r) r.ListCategory & " / " & r.ListName).OrderBy(Function(s) s).ToList()
            Dim inTree = form.TreeViewItems.Nodes.Cast(Of TreeNode)().SelectMany(
                Function(folder) folder.Nodes.Cast(Of TreeNode)().Select(Function(node) folder.Text & " / " & node.Text)).OrderBy(Function(s) s).ToList()
            Assert.Equal(expected, inTree)

            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition")
            ' Assert.Single fails unless the new document holds exactly the one added set, and it
            ' returns that set.
            Dim added As Element = Assert.Single(Elements(doc))
            Assert.IsType(Of BasicAddition)(added)
            Assert.NotEmpty(added.Items)
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub DocumentTabsSwitchTheActiveDocumentAndCloseFromTheTabMenu()
        Dim form As Workspace = ShownWorkspace()
        Try
            Dim first As Document = NewDocumentWithSets(form, "Basic Addition")
            Dim second As Document = NewDocumentWithSets(form, "Quick Facts")
            ' Each document tab carries its Document in Tag; Single fails unless exactly one tab
            ' belongs to the first document.
            Dim firstTab = form.TabDocuments.TabPages.Cast(Of Crownwood.DotNetMagic.Controls.TabPage)().Single(Function(page) page.Tag Is first)
            form.TabDocuments.SelectedTab = firstTab
            Assert.Same(first, form.ActiveDocument)

            ' Marked unchanged so the Close command removes it without a save prompt.
            first.DocumentChanged = False
            form.CloseToolStripMenuItem.PerformClick()
            Assert.DoesNotContain(firstTab, form.TabDocuments.TabPages.Cast(Of Crownwood.DotNetMagic.Controls.TabPage)())
            ' Only the second document remains, so closing the active one left the other tab
            ' alone.
            Assert.Equal({second}, form.Documents.ToArray())
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub SavedClosedAndOpenedDocumentHasTheSameExercises()
        Dim form As Workspace = ShownWorkspace()
        ' A unique file in the temp folder, so runs cannot collide; Finally deletes it even when
        ' an assertion fails.
        Dim filePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        Try
            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition")
            Dim exercises As List(Of String) = Solutions(doc)
            ' A path already chosen, so Save writes without asking for one.
            doc.FilePath = filePath
            form.MenuFileSave.PerformClick()
            ' A successful save clears DocumentChanged, which also lets Close run without a
            ' prompt.
            Assert.False(doc.DocumentChanged)
            form.MenuFileClose.PerformClick()
            Assert.DoesNotContain(doc, form.Documents)

            ' OpenDocument returns True on success and makes the opened document the active one.
            Assert.True(form.OpenDocument(filePath))
            Assert.Equal(filePath, form.ActiveDocument.FilePath)
            ' Without this check, two empty lists would compare equal and the test would pass with
            ' no exercise at all.
            Assert.NotEmpty(exercises)
            Assert.Equal(exercises, Solutions(form.ActiveDocument))
        Finally
            CloseWorkspace(form)
            File.Delete(filePath)
        End Try
    End Sub

    <Fact>
    Public Sub CutThenPasteRestoresASetAndUndoBringsBackADeletedOne()
        Dim form As Workspace = ShownWorkspace()
        Try
            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition")

            ' Cut, Paste After and Delete act on the active element, which is the set just added.
            form.MenuEditCut.PerformClick()
            Assert.Empty(Elements(doc))
            form.MenuEditPasteAfter.PerformClick()
            ' Pasting into the now empty document puts back one element of the cut set's type.
            Assert.IsType(Of BasicAddition)(Assert.Single(Elements(doc)))

            form.MenuEditDelete.PerformClick()
            Assert.Empty(Elements(doc))
            form.MenuEditUndo.PerformClick()
            ' Undo restores the deleted set as the document's only element.
            Assert.IsType(Of BasicAddition)(Assert.Single(Elements(doc)))
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub ZoomGoesToATypedValueAndANonNumberLeavesIt()
        Dim form As Workspace = ShownWorkspace()
        Try
            Dim doc As Document = NewDocumentWithSets(form)

            form.ComboZoom.Text = "150"
            ' Enter on the host's KeyUp applies the typed value: 150 becomes a zoom of 1.5 and the
            ' box is rewritten as "150%".
            Raise(form.ComboZoom, GetType(ToolStripControlHost), "OnKeyUp", New KeyEventArgs(Keys.Enter))
            Assert.Equal(1.5D, doc.DocumentZoom)
            Assert.Equal("150%", form.ComboZoom.Text)

            ' A letter is not taken, and text left without Enter goes back to the zoom in force.
            Dim letter As New KeyPressEventArgs("x"c)
            Raise(form.ComboZoom, GetType(ToolStripControlHost), "OnKeyPress", letter)
            ' Handled set by the key handler means the letter is kept out of the box.
            Assert.True(letter.Handled)
            form.ComboZoom.Text = "abc"
            Raise(form.ComboZoom, GetType(ToolStripControlHost), "OnLostFocus", System.EventArgs.Empty)
            ' Both the text and DocumentZoom stay at the value set by Enter, so the typed text
            ' never reached the zoom.
            Assert.Equal("150%", form.ComboZoom.Text)
            Assert.Equal(1.5D, doc.DocumentZoom)
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub EachInsertCommandAddsItsElementOrSection()
        Dim form As Workspace = ShownWorkspace()
        Try
            Dim doc As Document = NewDocumentWithSets(form)
            ' The custom text file shipped beside the program.
            ApplicationSettings.CustomTextFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Custom Text", "riddles.vqr")

            Dim elementCommands = New List(Of Tuple(Of ToolStripMenuItem, Type)) From {
                Tuple.Create(form.MenuInsertTitle, GetType(TitleElement)),
                Tuple.Create(form.MenuInsertLine, GetType(LineElement)),
                Tuple.Create(form.MenuInsertText, GetType(TextElement)),
                Tuple.Create(form.MenuInsertCustomText, GetType(CustomTextElement)),
                Tuple.Create(form.MenuInsertLineSpace, GetType(LineSpaceElement)),
                Tuple.Create(form.MenuInsertNumberLine, GetType(NumberLineElement)),
                Tuple.Create(form.MenuInsertFractionLine, GetType(FractionLineElement))}
            For Each insertCommand As Tuple(Of ToolStripMenuItem, Type) In elementCommands
                insertCommand.Item1.PerformClick()
                ' Each insert makes its new element the active one, so the active element's type
                ' identifies what was added.
                Assert.IsType(insertCommand.Item2, doc.AcquireActiveDataSection().AcquireActiveDataElement())
            Next
            ' The document started empty, so an equal count means each command added exactly one
            ' element.
            Assert.Equal(elementCommands.Count, Elements(doc).Count)

            Dim sectionCommands = New List(Of Tuple(Of ToolStripMenuItem, Type)) From {
                Tuple.Create(form.MenuInsertSectionOneColumn, GetType(OneColumnSection)),
                Tuple.Create(form.MenuInsertSectionTwoColumns, GetType(TwoColumnSection)),
                Tuple.Create(form.MenuInsertSectionTwoColumnsAuto, GetType(AutoColumnSection))}
            For Each insertCommand As Tuple(Of ToolStripMenuItem, Type) In sectionCommands
                ' Counted before each click, so each section command is checked for adding exactly
                ' one section, which then becomes the active one.
                Dim sectionCount As Integer = doc.DocumentData.Sections.Count
                insertCommand.Item1.PerformClick()
                Assert.Equal(sectionCount + 1, doc.DocumentData.Sections.Count)
                Assert.IsType(insertCommand.Item2, doc.AcquireActiveDataSection())
            Next
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub ExerciseSetLetterNumberingLettersEachSet()
        Dim form As Workspace = ShownWorkspace()
        Try
            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition", "Basic Addition")

            form.MenuFormatNumSysExerciseSetLetter.PerformClick()

            Dim letters = Elements(doc).OfType(Of ExerciseSet)().Select(Function(s) s.Instructions.NumberingLetter).ToList()
            ' Two sets of the same kind get "A. " and "B. ", trailing space included, in document
            ' order, and the menu check moves from document-wide numbering to this item.
            Assert.Equal(New List(Of String) From {"A. ", "B. "}, letters)
            Assert.True(form.MenuFormatNumSysExerciseSetLetter.Checked)
            Assert.False(form.MenuFormatNumSysDocument.Checked)
        Finally
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub HeaderEditedInTheDialogIsDrawnOnThePage()
        Dim form As Workspace = ShownWorkspace()
        ' Answers the dialog once it is open: a new left field, then OK.
        Dim answer As New Timer With {.Interval = 50}
        ' The header dialog is modal, so PerformClick does not return until it closes; its message
        ' loop keeps this timer ticking, and the handler waits until the dialog is visible.
        AddHandler answer.Tick,
            Sub()
                Dim dialog As FormHeaderFooter = Application.OpenForms.OfType(Of FormHeaderFooter)().FirstOrDefault()
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                ' Stopped first so no later tick acts again while OK closes the dialog.
                answer.Stop()
                dialog.TextBoxField1.Text = "Class 4B"
                dialog.ButtonOk.PerformClick()
            End Sub
        Try
            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition")
            ' Started just before the command, whose modal dialog the timer answers.
            answer.Start()
            form.MenuFormatHeader.PerformClick()

            Assert.Equal("Class 4B", doc.DocumentData.Properties.Header.Fields.Field1)
            ' The first laid-out page carries the new field, and a positive height shows the
            ' header takes up room on the page.
            Dim header As Header = doc.DocumentPages.Pages(0).Header
            Assert.Equal("Class 4B", header.Field1)
            Assert.True(header.Height > 0)
        Finally
            answer.Dispose()
            CloseWorkspace(form)
        End Try
    End Sub

    <Fact>
    Public Sub SectionInsertedFromTheDesignGalleryIsLoadedInTheOptionsPane()
        Dim form As Workspace = ShownWorkspace()
        ' A unique name so the design object file written by Add Selection cannot clash; Finally
        ' deletes that file from the Design Objects folder.
        Dim objectName As String = Guid.NewGuid().ToString("N")
        ' Names the section in Insert > Add Selection, then picks it in Insert > Design Gallery.
        Dim naming As New Timer With {.Interval = 50}
        ' Answers the modal naming dialog of Add Selection; the picking timer below handles the
        ' gallery, a second modal dialog that opens only after the first one closes.
        AddHandler naming.Tick,
            Sub()
                Dim dialog As FormAddDesignObject = Application.OpenForms.OfType(Of FormAddDesignObject)().FirstOrDefault()
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                naming.Stop()
                dialog.TextBoxName.Text = objectName
                dialog.ButtonOk.PerformClick()
            End Sub
        Dim picking As New Timer With {.Interval = 50}
        AddHandler picking.Tick,
            Sub()
                Dim gallery As FormDesignGallery = Application.OpenForms.OfType(Of FormDesignGallery)().FirstOrDefault()
                If gallery Is Nothing OrElse Not gallery.Visible Then Return
                picking.Stop()
                ' The object is looked up on the second tab; Single fails unless exactly one list
                ' item has the test's name.
                gallery.TabControl1.SelectedTab = gallery.TabPage2
                gallery.ListView2.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = objectName).Selected = True
                gallery.ButtonInsert2.PerformClick()
            End Sub
        Try
            Dim doc As Document = NewDocumentWithSets(form, "Basic Addition")
            naming.Start()
            form.MenuInsertAddSelection.PerformClick()
            ' Started once Add Selection has returned, just before the gallery opens.
            picking.Start()
            form.MenuInsertDesignGallery.PerformClick()

            Assert.Equal(2, doc.DocumentData.Sections.Count)
            ' The inserted section is active, and it is the object the options pane is showing.
            Assert.Same(doc.AcquireActiveDataSection(), doc.DocInterface.ElementPropertyGrid.CurrentObject)
        Finally
            naming.Dispose()
            picking.Dispose()
            CloseWorkspace(form)
            File.Delete(GlobalSettings.AcquireValriTecDocumentsPath() & "\Design Objects\" & objectName & ".dsg")
        End Try
    End Sub

    <Fact>
    Public Sub EnterADifferentNameKeepsTheNamingDialogOpenAndSavesNothing()
        Dim form As Workspace = ShownWorkspace()
        Dim objectName As String = Guid.NewGuid().ToString("N")
        ' The same folder and file name that Add Selection writes to, so the name typed in the
        ' dialog already exists.
        Dim folderPath As String = GlobalSettings.AcquireValriTecDocumentsPath() & "\Design Objects"
        Dim existingPath As String = folderPath & "\" & objectName & ".dsg"
        ' Set only by the naming tick when it finds the dialog still open after the name was
        ' refused.
        Dim stillOpen As Boolean = False
        ' Gives a name that exists, then cancels the naming dialog if it is still open. A timer does
        ' not tick inside its own tick, so a second one answers the question with its default,
        ' "Enter a different name".
        Dim naming As New Timer With {.Interval = 50}
        AddHandler naming.Tick,
            Sub()
                Dim dialog As FormAddDesignObject = Application.OpenForms.OfType(Of FormAddDesignObject)().FirstOrDefault()
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                ' The name is already in the box only on a tick after OK was pressed with it, so
                ' the dialog stayed open.
                If dialog.TextBoxName.Text = objectName Then
                    naming.Stop()
                    stillOpen = True
                    dialog.ButtonCancel.PerformClick()
                Else
                    dialog.TextBoxName.Text = objectName
                    dialog.ButtonOk.PerformClick()
                End If
            End Sub
        Dim answer As New Timer With {.Interval = 50}
        AddHandler answer.Tick,
            Sub()
                Dim exists As FormObjectExists = Application.OpenForms.OfType(Of FormObjectExists)().FirstOrDefault()
                If exists Is Nothing OrElse Not exists.Visible Then Return
                answer.Stop()
                ' OK takes that answer, which closes the question and leaves the naming dialog up
                ' for the next naming tick.
                exists.ButtonOk.PerformClick()
            End Sub
        Try
            NewDocumentWithSets(form, "Basic Addition")
            Directory.CreateDirectory(folderPath)
            ' A file with known text at the path that name leads to, so any overwrite would show.
            File.WriteAllText(existingPath, "kept")
            naming.Start()
            answer.Start()
            form.MenuInsertAddSelection.PerformClick()

            Assert.True(stillOpen)
            ' The existing file still has its text, so nothing was saved over it.
            Assert.Equal("kept", File.ReadAllText(existingPath))
        Finally
            naming.Dispose()
            answer.Dispose()
            CloseWorkspace(form)
            File.Delete(existingPath)
        End Try
    End Sub

End Class
