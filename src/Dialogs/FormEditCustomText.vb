' Edits a list of text items, one per row in the first grid column, and keeps them in XML
' collection files with the .vqr extension. Menu items and toolbar buttons route to New, Open,
' Import, Save, Save As, row deletion and spell checking. These share three fields: the
' unsaved-changes flag, the current file path and a flag that mutes grid edit events during bulk
' loads. Before the grid contents are replaced, and when the form closes, OkToClose runs and
' offers to save when there are unsaved changes. An empty path sends Save through the Save As
' dialog.
Imports System.Xml
Imports System.IO
Imports System.Xml.XPath
Imports System.Text

Namespace Dialogs
Public Class FormEditCustomText
#Region " Constructor "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Setup the spellchecker
        formSpellCheck.SetupSpellchecker()
        formSpellCheck.Owner = Me

        ' A default collection is opened on start only if the file already exists. It is opened in
        ' replace mode, so it becomes the current path and starts with no unsaved changes.
        Dim textFile As String = GlobalSettings.AcquireCustomTextFilePath()

        ' Display the list in the grid
        If File.Exists(textFile) Then
            m_collectionFilePath = textFile
            OpenCollection(m_collectionFilePath, False)
        End If

        'Put main form on top for keydown msgs
        Me.KeyPreview = True

    End Sub

#End Region

#Region " Declarations "

    ''' <summary>
    ''' CheckSpelling hands the grid to this form, and this form's return value then replaces the
    ''' grid.
    ''' </summary>
    Private WithEvents formSpellCheck As New FSpellCheck
    ''' <summary>
    ''' Set by cell edits, row removals, imports and merged opens. Cleared only by a successful
    ''' SaveData or a replace-mode OpenCollection. While it is True, OkToClose prompts to save.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Empty means the grid has no file behind it, so SaveCollection falls through to
    ''' SaveCollectionAs.
    ''' </summary>
    Private m_collectionFilePath As String = String.Empty
    ''' <summary>
    ''' While True, CellValueChanged is ignored, so rows added by OpenCollection and ImportList do
    ''' not mark the document as changed. The RowsRemoved handler does not read this flag.
    ''' </summary>
    Private m_blockGridEvents As Boolean

#End Region

#Region " MenuStrip Subs "

#Region " File Menu "

    Private Sub MenuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileNew.Click, ButtonNew.Click
        NewCollection()
    End Sub

    Private Sub MenuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileOpen.Click, ButtonOpen.Click
        OpenDialog()
    End Sub

    Private Sub MenuFileImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileImport.Click, ButtonImport.Click
        ImportList()
    End Sub

    Private Sub MenuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSave.Click, ButtonSave.Click
        SaveCollection()
    End Sub

    Private Sub MenuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSaveAs.Click
        SaveCollectionAs()
    End Sub

    Private Sub MenuFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileClose.Click
        ' On a modal form, setting DialogResult closes it, which raises FormClosing and so still
        ' runs the unsaved-changes prompt.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#End Region

#Region " Edit Menu "

    Private Sub MenuEditRemoveSelectedRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditRemoveSelectedRows.Click, ButtonRemoveSelectedRows.Click
        DeleteSelectedRows()
    End Sub

    Private Sub MenuEditCheckSpelling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditCheckSpelling.Click, ButtonCheckSpelling.Click
        CheckSpelling()
    End Sub

#End Region

#Region " Help Menu "

    Private Sub MenuHelpTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpTopics.Click
        ' The help file path is the application folder joined directly to GlobalSettings.HelpFile,
        ' and the viewer opens at the custom text topic.
        Help.ShowHelp(Me, Application.StartupPath & GlobalSettings.HelpFile, HelpNavigator.Topic, "/Custom_Text.htm")
    End Sub

#End Region

#End Region

#Region " Form Subs "

    Private Sub FormEditCustomText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'reset for Grid control
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Makes the first row whose first cell text exactly matches the argument (case-sensitive) the
    ''' current cell. If no row matches, nothing changes.
    ''' </summary>
    Public Sub SelectText(ByVal text As String)
        'Check all the rows for a match with the specified question type
        For Each dr As DataGridViewRow In DataGridView.Rows
            If dr.Cells.Item(0).Value IsNot Nothing AndAlso dr.Cells.Item(0).Value.ToString = text Then
                'if found, make it the selected row
                DataGridView.CurrentCell = DataGridView.Rows.Item(dr.Index).Cells(0)
                Exit For
            End If
        Next
    End Sub

    Private Sub FormEditCustomText_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels the close when the user picks Cancel at the save prompt or when the chosen save
        ' fails.
        If OkToClose() Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

#End Region

#Region " Private Subs "

    ''' <summary>
    ''' Exit Function and falling off the end both return False. The result is True only when a save
    ''' actually wrote the file, and OkToClose depends on that result.
    ''' </summary>
    Private Function SaveCollection() As Boolean
        If Not CheckForData() Then Exit Function
        If m_collectionFilePath = String.Empty Then
            'Save As...
            If SaveCollectionAs() Then Return True
        Else
            'Save
            If SaveData(m_collectionFilePath) Then Return True
        End If
    End Function


    ''' <summary>
    ''' The stored path and the file name box are updated before SaveData runs, so they stay pointed
    ''' at the chosen file even if writing then fails.
    ''' </summary>
    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then Exit Function

        'create file dialog
        Dim sfd As New SaveFileDialog
        With sfd
            .AddExtension = True
            .ValidateNames = True
            .DefaultExt = ".vqr"
            .Filter = "Custom Text Collection (*.vqr)|*.vqr"
            .InitialDirectory = GlobalSettings.AcquireCustomTextDirectory()
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                If .FileName Is Nothing Then
                    Return False
                Else
                    m_collectionFilePath = .FileName
                    txtFileName.Text = System.IO.Path.GetFileName(.FileName)
                End If
            Else
                Return False
            End If
            sfd.Dispose()
            Utilities.PauseForEvents(100)
            If SaveData(m_collectionFilePath) Then Return True
        End With
    End Function

    ''' <summary>
    ''' Writes the XML as UTF-16 with four-space indents: three resource strings as comments, then
    ''' one Item element per non-empty first cell, inside a namespaced root. On success it clears
    ''' the changed flag and disables the Save controls. It returns False only on access or I/O
    ''' errors.
    ''' </summary>
    Private Function SaveData(ByVal filePath As String) As Boolean
        If filePath = String.Empty Then Return False
        Me.Cursor = Cursors.WaitCursor
        'Create writer
        Dim reportWriter As XmlTextWriter = Nothing
        Try
            reportWriter = New XmlTextWriter(filePath, Encoding.Unicode)
        With reportWriter
            .Formatting = Formatting.Indented
            .Indentation = 4
            .WriteStartDocument()
            .WriteComment(My.Resources.TextCompanyWebsite)
            .WriteComment(My.Resources.TextCompanyEmail)
            .WriteComment(My.Resources.MessageXMLWarning)
            .WriteStartElement("QuotationsAndRiddles", "Schoolhouse Technologies")

            For Each dataGridRow As DataGridViewRow In DataGridView.Rows
                Try
                    ' The grid's new-row placeholder is skipped. A cell whose value is Nothing
                    ' throws NullReferenceException on ToString, and the empty catch below
                    ' silently skips that row.
                    If dataGridRow.IsNewRow Then Continue For
                    If dataGridRow.Cells(0).Value.ToString <> String.Empty Then
                        .WriteElementString("Item", dataGridRow.Cells(0).Value.ToString)
                    End If
                Catch ex As NullReferenceException
                End Try
            Next

            .WriteEndElement()
            .WriteEndDocument()
            .Flush()
            .Close()
        End With
        Catch exceptionObject As System.UnauthorizedAccessException
            Me.Cursor = Cursors.Default
            Utilities.ShowWarningMessage(exceptionObject.Message)
            Return False
        Catch exceptionObject As IO.IOException
            Me.Cursor = Cursors.Default
            Utilities.ShowWarningMessage(exceptionObject.Message)
            Return False
        Finally
            If reportWriter IsNot Nothing Then
                Try
                    ' The writer is normally closed already inside the With block. This second
                    ' Close covers the path where an exception left it open.
                    reportWriter.Close()
                Catch closeException As IO.IOException
                End Try
            End If
        End Try
        'reset the flags
        m_documentChanged = False
        ButtonSave.Enabled = False
        MenuFileSave.Enabled = False
        Me.Cursor = Cursors.Default
        Return True
    End Function



    ''' <summary>
    ''' When the grid has more than one row, the user chooses: Yes replaces the current collection,
    ''' No merges the file into it, Cancel aborts. In merge mode the save prompt is skipped because
    ''' the current rows remain in the grid.
    ''' </summary>
    Private Sub OpenDialog()
        Dim combineCollections As Boolean
        'close the current collection?
        If DataGridView.Rows.Count > 1 Then
            Select Case MessageBox.Show(My.Resources.MessageCloseTheCurrentCollection1 & ControlChars.NewLine & _
                            ControlChars.NewLine & My.Resources.MessageCloseTheCurrentCollection2, _
                            My.Application.Info.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
                Case Windows.Forms.DialogResult.Yes
                    'continue
                Case Windows.Forms.DialogResult.No
                    combineCollections = True
                Case Windows.Forms.DialogResult.Cancel
                    Exit Sub
            End Select
        End If
        If Not combineCollections Then
            If Not OkToClose() Then Exit Sub
        End If
        Dim collectionFilePath As String = String.Empty
        'create file dialog
        Dim ofd As New OpenFileDialog
        With ofd
            .ValidateNames = True
            .InitialDirectory = GlobalSettings.AcquireCustomTextDirectory()
            .Filter = "Custom Text Collection (*.vqr)|*.vqr"
            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If .FileName Is Nothing Then
                    Exit Sub
                Else
                    collectionFilePath = .FileName
                    ofd.Dispose()
                    Utilities.PauseForEvents(100)
                    OpenCollection(collectionFilePath, combineCollections)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads every text node found below the node taken from the query and adds each one as a row.
    ''' Replace mode clears the grid first and adopts the file as the current path. Merge mode
    ''' appends the rows and clears the path, so the next Save goes through Save As and neither
    ''' source file is overwritten.
    ''' </summary>
    Private Sub OpenCollection(ByVal filePath As String, ByVal combineCollections As Boolean)
        If filePath = String.Empty Then Exit Sub
        If Not File.Exists(filePath) Then Exit Sub

        Dim listCount As Integer
        Dim stream As FileStream
        Dim xmlDoc As New XmlDocument
        ' With no resolver, the document does not fetch external resources such as DTDs while
        ' loading.
        xmlDoc.XmlResolver = Nothing
        'Open the file read-only.
        Try
            ' The file is locked against other access while it is read. The more specific
            ' exception types are caught before their base types (ArgumentException, IOException)
            ' so that each is matched first. Every failure shows the same warning and leaves the
            ' grid untouched.
            stream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch exceptionObject As ArgumentNullException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As ArgumentOutOfRangeException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As ArgumentException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As System.UnauthorizedAccessException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As NotSupportedException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As DirectoryNotFoundException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As PathTooLongException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As FileNotFoundException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        Catch exceptionObject As IO.IOException
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        End Try

        ' dump it into the XML doc
        Try
            ' A malformed file is reported and the stream is closed before anything in the grid
            ' changes.
            xmlDoc.Load(stream)
        Catch exceptionObject As System.Xml.XmlException
            stream.Close()
            Utilities.ShowWarningMessage(My.Resources.MessageCustomTextFileNotOpened & " " & exceptionObject.Message)
            Exit Sub
        End Try

        ' Set before the grid is cleared or filled, so bulk adds do not raise the changed flag. It
        ' is reset at the end of the method.
        m_blockGridEvents = True
        Me.Cursor = Cursors.WaitCursor

        'Read the XmlDocument 
        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator()
        Dim iterator As XPathNodeIterator = navigator.Select("/RiddlesAndQuotations")
        Dim node As XPathNavigator = iterator.Current
        ' Only text nodes are returned. The XML comments written by SaveData and the element names
        ' themselves do not become rows.
        Dim iterator2 As XPathNodeIterator = node.SelectDescendants(XPathNodeType.Text, False)

        'empty the grid
        If Not combineCollections Then
            DataGridView.Rows.Clear()
        End If

        'Show it to the user
        Me.DataGridView.SuspendLayout()
        'add items to the datagrid
        Do While iterator2.MoveNext
            listCount = listCount + 1
            DataGridView.Rows.Add(iterator2.Current.Value.ToString())
        Loop


        Me.DataGridView.ResumeLayout()

        'thats all
        stream.Close()
        'reset the controls
        If Not combineCollections Then
            m_documentChanged = False
            ButtonSave.Enabled = False
            MenuFileSave.Enabled = False
            m_collectionFilePath = filePath
            txtFileName.Text = System.IO.Path.GetFileName(filePath)
        Else
            ' Merged content belongs to no single file, so it is marked unsaved and left without a
            ' path.
            m_documentChanged = True
            ButtonSave.Enabled = True
            MenuFileSave.Enabled = True
            m_collectionFilePath = String.Empty
            txtFileName.Text = String.Empty
        End If

        Me.Cursor = Cursors.Default
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' Same replace, merge or cancel choice as OpenDialog, but it reads a plain text file and turns
    ''' each non-empty line into one row. The result is always marked unsaved with no path, so
    ''' saving it needs Save As.
    ''' </summary>
    Private Sub ImportList()
        'close the current collection?
        Dim combineCollections As Boolean
        If DataGridView.Rows.Count > 1 Then
            Select Case MessageBox.Show(My.Resources.MessageCloseTheCurrentCollection1 & ControlChars.NewLine & _
                            ControlChars.NewLine & My.Resources.MessageCloseTheCurrentCollection2, _
                            My.Application.Info.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
                Case Windows.Forms.DialogResult.Yes
                    'continue
                Case Windows.Forms.DialogResult.No
                    combineCollections = True
                Case Windows.Forms.DialogResult.Cancel
                    Exit Sub
            End Select
        End If
        If Not combineCollections Then
            If Not OkToClose() Then Exit Sub
        End If

        Dim filePath As String = String.Empty
        'create file dialog
        Dim ofd As New OpenFileDialog
        With ofd
            .ValidateNames = True
            .InitialDirectory = GlobalSettings.AcquireCustomTextDirectory()
            .Filter = "Text (*.txt)|*.txt"
            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                filePath = .FileName
                If filePath Is Nothing Then
                    Exit Sub
                Else
                    ofd.Dispose()
                    Utilities.PauseForEvents(100)
                End If

                If Not combineCollections Then
                    'empty the grid
                    DataGridView.Rows.Clear()
                End If

                Dim reader As StreamReader
                Try
                    ' Encoding.Default is used unless the file starts with a byte order mark,
                    ' which then decides the encoding.
                    reader = New StreamReader(filePath, System.Text.Encoding.Default, True)
                Catch exceptionObject As ArgumentNullException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As ArgumentException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As NotSupportedException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As DirectoryNotFoundException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As FileNotFoundException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As IO.IOException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                Catch exceptionObject As System.UnauthorizedAccessException
                    Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                    Exit Sub
                End Try

                Cursor = Cursors.WaitCursor
                m_blockGridEvents = True

                Dim line As String = String.Empty
                Dim listCount As Integer
                Dim getItems() As String = Nothing 'redim Preserve later

                Do
                    Try
                        line = reader.ReadLine
                        ' In VB, Nothing compares equal to an empty string, so the final ReadLine
                        ' result of Nothing is never stored and only ends the loop.
                        If line <> String.Empty Then
                            ' The array grows by one slot per kept line and always has one spare
                            ' slot. For the lines "a", "", "b": after "a" it has 2 slots with
                            ' getItems(0)="a" and count 1; the blank line is skipped; after "b" it
                            ' has 3 slots with getItems(1)="b" and count 2. Only indices 0 to
                            ' count-1 are added to the grid.
                            ReDim Preserve getItems(listCount + 1)
                            getItems(listCount) = line
                            listCount += 1
                        End If
                    Catch exceptionObject As System.IO.IOException
                        'complainer!
                        Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                        Exit Do
                    Catch exceptionObject As OutOfMemoryException
                        'complainer!
                        Utilities.ShowWarningMessage(My.Resources.MessageFileCannotBeOpened)
                        Exit Do
                    End Try
                Loop Until line Is Nothing

                'thats all
                reader.Close()

                'process words to be added to the dictionary
                For counter As Integer = 0 To (listCount - 1)
                    'don't import empties
                    If getItems(counter) = String.Empty Then Continue For
                    DataGridView.Rows.Add(getItems(counter))
                Next

                'reset the controls
                m_collectionFilePath = String.Empty
                txtFileName.Text = String.Empty
                m_documentChanged = True
                ButtonSave.Enabled = True
                MenuFileSave.Enabled = True

                Me.Cursor = Cursors.Default
                m_blockGridEvents = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clears the grid after the save prompt allows it and drops the path, so the next Save asks
    ''' for a file name. The Save controls are left enabled.
    ''' </summary>
    Private Sub NewCollection()
        m_blockGridEvents = True
        Me.Cursor = Cursors.WaitCursor

        If Not OkToClose() Then
            Me.Cursor = Cursors.Default
            m_blockGridEvents = False
            Exit Sub
        End If

        'close the current collection
        DataGridView.Rows.Clear()

        ButtonSave.Enabled = True
        MenuFileSave.Enabled = True
        m_collectionFilePath = String.Empty
        txtFileName.Text = String.Empty
        Me.Cursor = Cursors.Default
        m_blockGridEvents = False
    End Sub


    Private Function OkToClose() As Boolean
        ' With no unsaved changes, the caller may proceed without any prompt.
        If Not m_documentChanged Then Return True

        'Prompt to save ?
        Select Case MessageBox.Show( _
            My.Resources.MessageSaveChangesToCollection, _
            My.Application.Info.ProductName, _
            MessageBoxButtons.YesNoCancel, _
            MessageBoxIcon.Warning, _
            MessageBoxDefaultButton.Button1, _
            Utilities.GetMessageBoxOptions)
            Case Windows.Forms.DialogResult.Yes
                ' Yes only lets the caller proceed if the save succeeds. A failed or cancelled
                ' save keeps the current data.
                If SaveCollection() Then Return True
                Return False
            Case Windows.Forms.DialogResult.No
                Return True
            Case Windows.Forms.DialogResult.Cancel
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Allows a save only when at least one first cell has text. CStr of Nothing yields Nothing,
    ''' which compares equal to an empty string, so blank cells and the new-row placeholder do not
    ''' count.
    ''' </summary>
    Private Function CheckForData() As Boolean
        If DataGridView.Rows.Count < 1 Then
            MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Warning, _
            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
            Return False
        End If
        'Check that there are items
        Dim good As Boolean
        For Each dataGridRow As DataGridViewRow In DataGridView.Rows
            If CStr(dataGridRow.Cells(0).Value) <> String.Empty Then
                good = True
                Exit For
            End If
        Next
        If good Then Return True
        MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Warning, _
            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        Return False
    End Function

    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellValueChanged
        ' Ignored during bulk loads, so only user edits mark the collection as changed.
        If m_blockGridEvents Then Exit Sub
        m_documentChanged = True
        ButtonSave.Enabled = True
        MenuFileSave.Enabled = True
    End Sub

    Private Sub DeleteSelectedRows()
        ' Walks the selection from the end so that removals do not shift entries that have not
        ' been visited yet. The new-row placeholder cannot be removed and is skipped.
        For counter As Integer = DataGridView.SelectedRows.Count - 1 To 0 Step -1
            Dim deleteRow As DataGridViewRow = DataGridView.SelectedRows(counter)
            If Not deleteRow.IsNewRow Then
                Try
                    ' Each removal raises RowsRemoved, which marks the document as changed.
                    DataGridView.Rows.Remove(deleteRow)
                Catch ex As InvalidOperationException
                End Try
            End If
        Next
    End Sub

    Private Sub CheckSpelling()
        ' Runs only when there are more rows than one. The Save controls are enabled afterwards
        ' without setting the changed flag here.
        If Me.DataGridView.Rows.Count > 1 Then
            Me.DataGridView = formSpellCheck.SpellCheckGrid(Me.DataGridView)
            ButtonSave.Enabled = True
            MenuFileSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike CellValueChanged, this handler does not check m_blockGridEvents, so it marks the
    ''' document as changed for any removal it is raised for.
    ''' </summary>
    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridView.RowsRemoved
        m_documentChanged = True
        ButtonSave.Enabled = True
        MenuFileSave.Enabled = True
    End Sub

#End Region

End Class
End Namespace
