' Lets the user edit a list of shoppers in a grid, with each row holding an active flag, a name
' and a lowercase gender, and load or save that list as an XML file. The grid is the working copy:
' CollectionToGrid fills it from the collection, and GridToCollection copies it back only when a
' save runs. Grid change events mark the document dirty unless m_blockGridEvents is set, and
' OkToClose uses that flag to offer a save before Open, New or closing with OK. Loading reads the
' Shoppers element under a ShoppersCollection root, and saving writes that same layout, so saved
' files can be reopened.
Imports System.Globalization
Imports System.Windows.Forms.DataGridView
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Money
Public Class ShoppersEditor
    ''' <summary>
    ''' Dirty flag. Grid events set it; a successful load, New or save clears it.
    ''' </summary>
    Private m_documentChanged As Boolean
    ''' <summary>
    ''' Starts True so rows added while the form is built and first filled are not counted as user
    ''' edits; the constructor clears it once the grid is loaded.
    ''' </summary>
    Private m_blockGridEvents As Boolean = True
    ''' <summary>
    ''' An empty path means the list has no file yet, so SaveCollection hands over to
    ''' SaveCollectionAs.
    ''' </summary>
    Private m_filePath As String = String.Empty
    Private _shoppers As New TCollection(Of Shopper)

    Public ReadOnly Property Shoppers() As TCollection(Of MathResourceStudio.Money.Shopper)
        Get
            Return _shoppers
        End Get
    End Property

    Public Sub New(ByVal shoppers As TCollection(Of Shopper))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        ' GridToCollection later puts a new collection in _shoppers, so after a save the edited
        ' list is only reachable through the Shoppers property, not through the collection passed
        ' in here.
        _shoppers = shoppers
        m_filePath = ApplicationSettings.ShoppersFilePath
        TextBoxFile.Text = m_filePath
        CollectionToGrid()
        m_blockGridEvents = False
    End Sub

    ''' <summary>
    ''' On OK the grid itself is checked, so unsaved edits count toward the active rule. If the user
    ''' then answers No to saving, Shoppers still holds the last loaded or saved list rather than
    ''' the grid.
    ''' </summary>
    Private Sub ShoppersEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = DialogResult.OK Then
            If Not AtLeastOneShopperActive() Then
                Utilities.ShowWarningMessage("At least one shopper must be active.")
                e.Cancel = True
                Return
            End If
            If Not OkToClose() Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyPreview, set in the constructor, lets the form see these Ctrl shortcuts before the
    ''' focused control does.
    ''' </summary>
    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Is = Keys.R
                    DeleteSelectedRows()
                Case Is = Keys.O
                    OpenCollectionDialog()
                Case Is = Keys.N
                    NewCollection()
            End Select
        End If

    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        NewCollection()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenCollectionDialog()
    End Sub

    Private Sub btnRemoveRows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveRows.Click
        DeleteSelectedRows()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveCollection()
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        SaveCollectionAs()
    End Sub

    Private Sub OpenCollectionDialog()
        ' Offers to save unsaved changes first; Cancel or a failed save leaves the current list
        ' untouched.
        If Not OkToClose() Then Return
        Dim filePath As String = String.Empty

        Dim fileDlg As New OpenFileDialog()
        fileDlg.ValidateNames = True
        fileDlg.InitialDirectory = GlobalSettings.AcquireDataDirectory()
        fileDlg.Filter = "Shoppers (*.xml)|*.xml"
        Dim result As DialogResult = fileDlg.ShowDialog
        If result = DialogResult.OK Then
            filePath = fileDlg.FileName
            If filePath Is Nothing Then Return
            fileDlg.Dispose()
            Utilities.PauseForEvents(100)
            Me.Cursor = Cursors.WaitCursor
            ' Blocks the change events while the grid is rebuilt, so a load does not mark the
            ' document dirty.
            m_blockGridEvents = True
            ' The dirty flag, Save button and file path change only on success. On failure the
            ' user may have accepted default shoppers in FileCannotBeOpened while the old path is
            ' kept.
            If OpenCollection(filePath) Then
                m_documentChanged = False
                btnSave.Enabled = False
                m_filePath = filePath
                TextBoxFile.Text = filePath
            End If
            m_blockGridEvents = False
            Me.Cursor = Cursors.Default
        Else
            fileDlg.Dispose()
        End If
    End Sub

    Private Function OpenCollection(ByVal filePath As String) As Boolean
        Dim iterator As XPathNodeIterator
        Dim nav As XPathNavigator
        Dim ok As Boolean
        Dim doc As New XmlDocument()

        doc = GetXmlDocument(filePath)
        If doc Is Nothing Then
            FileCannotBeOpened()
            Return False
        End If

        nav = doc.CreateNavigator

        ' Rejects XML that is not a shoppers collection before Shoppers is cleared, so a wrong
        ' file leaves the current list in place.
        If Not FileIsMatch(nav, "ShoppersCollection") Then
            FileCannotBeOpened()
            Return False
        End If

        Shoppers.Clear()

        nav = doc.CreateNavigator
        ' Finds the first Shoppers element in the namespace that SaveCollection writes, then walks
        ' each element child of it as one shopper.
        iterator = nav.SelectDescendants("Shoppers", "http://www.zallalor.com", True)
        iterator.MoveNext()

        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        If iterator.Count > 0 Then
            Dim shopper As Shopper
            While (iterator.MoveNext())
                shopper = New Shopper
                shopper.ReadXml(iterator)
                Shoppers.Add(shopper)
                ' Moves the iterator's current navigator up one level after ReadXml has used it,
                ' before the next MoveNext.
                iterator.Current.MoveToParent()
            End While
        End If
        CollectionToGrid()
        ok = True
        Return ok
    End Function

    ''' <summary>
    ''' Row i is filled from Shoppers(i), so the two stay index-aligned. Gender is lowercased with
    ''' the invariant culture to match what AddDataToGrid enters.
    ''' </summary>
    Private Sub CollectionToGrid()
        Me.DataGridView.Rows.Clear()
        m_blockGridEvents = True
        For i As Integer = 0 To Shoppers.Count - 1
            Me.DataGridView.Rows.Add()
            Me.DataGridView.Rows(i).Cells(0).Value = Shoppers(i).Active
            Me.DataGridView.Rows(i).Cells(1).Value = Shoppers(i).Name
            Me.DataGridView.Rows(i).Cells(2).Value = Shoppers(i).Gender.ToLower(CultureInfo.InvariantCulture)
        Next
        m_blockGridEvents = False
    End Sub

    Private Sub GridToCollection()
        Dim item As Shopper
        ' Builds into a new collection and only replaces _shoppers at the end. Null cells leave
        ' the Shopper's own defaults in place.
        Dim shoppers As New TCollection(Of Shopper)
        Me.DataGridView.Update()
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            Try
                ' Skips the grid's placeholder row for new entries so it is not saved as an empty
                ' shopper.
                If row.IsNewRow Then Continue For
                item = New Shopper
                If row.Cells(0).Value IsNot Nothing Then
                    item.Active = CBool(row.Cells(0).Value)
                End If
                If row.Cells(1).Value IsNot Nothing Then
                    item.Name = CStr(row.Cells(1).Value)
                End If
                If row.Cells(2).Value IsNot Nothing Then
                    item.Gender = CStr(row.Cells(2).Value)
                End If
                shoppers.Add(item)
            Catch ex As NullReferenceException 'ignore empty row
            End Try
        Next
        _shoppers = shoppers
    End Sub

    ''' <summary>
    ''' Reads the grid instead of Shoppers because the grid may hold unsaved edits. If no row's
    ''' first cell is True, it falls through and returns the default False.
    ''' </summary>
    Private Function AtLeastOneShopperActive() As Boolean
        Me.DataGridView.Update()
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            Try
                If row.IsNewRow Then Continue For
                If row.Cells(0).Value IsNot Nothing Then
                    If CType(row.Cells(0).Value, Boolean) Then Return True
                End If
            Catch ex As NullReferenceException 'ignore empty row
            End Try
        Next
    End Function

    ''' <summary>
    ''' The defaults are loaded with events blocked and no file path change, so they count as
    ''' neither a change nor a file.
    ''' </summary>
    Private Sub FileCannotBeOpened()
        Dim result As DialogResult = MessageBox.Show("The shoppers data file cannot be opened. It may be corrupt or is not a shoppers collection. " & ControlChars.CrLf & "Do you want to load a default set of shoppers?",
                                                    My.Application.Info.ProductName, MessageBoxButtons.YesNo,
                                                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1,
                                                    GetMessageBoxOptions)
        If result = Windows.Forms.DialogResult.Yes Then
            _shoppers = GetDefaultShoppers()
            CollectionToGrid()
        End If
    End Sub

    ''' <summary>
    ''' Yes returns whatever SaveCollection returns, so a cancelled Save As or a failed write keeps
    ''' the caller from going on. No discards the edits and Cancel aborts.
    ''' </summary>
    Private Function OkToClose() As Boolean
        If Not m_documentChanged Then
            Return True
        End If
        Dim result As DialogResult = MessageBox.Show(
                My.Resources.MessageSaveChangesToFile,
                My.Application.Info.ProductName,
                MessageBoxButtons.YesNoCancel,
                MessageBoxIcon.Exclamation,
                MessageBoxDefaultButton.Button1,
                GetMessageBoxOptions)

        Select Case result
            Case DialogResult.Yes
                If SaveCollection() Then
                    Return True
                Else
                    Return False
                End If
            Case DialogResult.No
                Return True
            Case DialogResult.Cancel
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Only the grid is cleared; _shoppers keeps its old items until the next save replaces them
    ''' from the empty grid. The empty path makes the next save ask for a file name.
    ''' </summary>
    Private Sub NewCollection()
        If Not OkToClose() Then Return
        Me.Cursor = Cursors.WaitCursor
        m_blockGridEvents = True
        Me.DataGridView.Rows.Clear()
        m_documentChanged = False
        btnSave.Enabled = False
        m_filePath = String.Empty
        m_blockGridEvents = False
        Me.Cursor = Cursors.Default

    End Sub

    Private Function SaveCollection() As Boolean
        ' When CheckForData fails, no branch returns, so the function gives the default False.
        ' That is how OkToClose sees a refused save.
        If Not CheckForData() Then
        ElseIf m_filePath = String.Empty Then
            If SaveCollectionAs() Then
                m_documentChanged = False
                Return True
            End If
        ElseIf SaveCollection(m_filePath) Then
            m_documentChanged = False
            Return True
        End If
    End Function

    Private Function SaveCollectionAs() As Boolean
        If Not CheckForData() Then
        Else
            ' OverwritePrompt makes the dialog confirm replacing an existing file, and
            ' AddExtension with DefaultExt turns an entered name such as shoppers into
            ' shoppers.xml.
            Dim fileDlg As New SaveFileDialog()
            fileDlg.AddExtension = True
            fileDlg.ValidateNames = True
            fileDlg.OverwritePrompt = True
            fileDlg.DefaultExt = ".xml"
            fileDlg.FileName = "shoppers"
            fileDlg.Filter = "Shoppers Collection (*.xml)|*.xml"
            fileDlg.InitialDirectory = GlobalSettings.AcquireDataDirectory()
            Dim result As DialogResult = fileDlg.ShowDialog
            If result = DialogResult.OK Then
                If fileDlg.FileName Is Nothing Then Return False
                ' m_filePath is changed before the write, so if the write fails, later Save
                ' presses go to this new path.
                m_filePath = fileDlg.FileName
            Else
                fileDlg.Dispose()
                Return False
            End If
            fileDlg.Dispose()
            Utilities.PauseForEvents(100)
            If SaveCollection(m_filePath) Then
                TextBoxFile.Text = m_filePath
                ' Only Save As stores the path in ApplicationSettings; the constructor reads it
                ' back the next time the editor opens.
                ApplicationSettings.ShoppersFilePath = m_filePath
                m_documentChanged = False
                Return True
            End If
        End If
    End Function

    Private Function SaveCollection(ByVal filePath As String) As Boolean
        ' Copies the grid into the collection first, so the file reflects the grid and not a stale
        ' list.
        GridToCollection()

        Dim fs As IO.FileStream = Nothing
        ' An empty string from CreateFileStreamWrite means the stream opened; any other text is
        ' the error detail shown to the user.
        Dim retVal As String = CreateFileStreamWrite(fs, filePath)

        If retVal <> String.Empty Then
            ShowErrorMessage(My.Resources.MessageAppSettingsFileNotAccessed & retVal)
            Return False
        End If

        ' The Finally closes the stream on every exit from here, including the early return when
        ' no writer is made.
        Try
        Dim writer As XmlTextWriter = Properties.XmlUtilities.GetXmlTextWriter(fs)

        If writer Is Nothing Then
            ShowErrorMessage(My.Resources.MessageAppSettingsFileNotWrittenTo & retVal)
            Return False
        End If

        writer.Formatting = Formatting.Indented
        writer.Indentation = 4
        writer.WriteStartDocument()
        writer.WriteComment(My.Resources.TextCompanyWebsite)
        writer.WriteComment(My.Resources.TextCompanyEmail)
        writer.WriteComment(My.Resources.MessageXMLWarning)

        ' The root name and namespace here are what OpenCollection checks with FileIsMatch and
        ' searches under, so changing either breaks reading of saved files.
        writer.WriteStartElement("ShoppersCollection", "http://www.zallalor.com")

        writer = WriteInfo(writer)

        ' Each shopper writes its own element inside Shoppers; OpenCollection reads back every
        ' element child of Shoppers as one shopper.
        writer.WriteStartElement("Shoppers", "http://www.zallalor.com")
        For Each shopper As Shopper In Shoppers
            writer = shopper.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Flush()
        Finally
            fs.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes an Info block with the product name, the four version numbers and a fileType of
    ''' ShoppersCollection. It returns the same writer so the caller can keep chaining.
    ''' </summary>
    Private Shared Function WriteInfo(ByVal writer As XmlTextWriter) As XmlTextWriter


        writer.WriteStartElement("Info", "http://www.zallalor.com")
        Dim major As Integer = My.Application.Info.Version.Major
        Dim minor As Integer = My.Application.Info.Version.Minor
        Dim build As Integer = My.Application.Info.Version.Build
        Dim revision As Integer = My.Application.Info.Version.Revision
        writer.WriteElementString("application", My.Application.Info.ProductName)
        writer.WriteElementString("versionMajor", CStr(major))
        writer.WriteElementString("versionMinor", CStr(minor))
        writer.WriteElementString("versionBuild", CStr(build))
        writer.WriteElementString("versionRevision", CStr(revision))
        writer.WriteElementString("fileType", "ShoppersCollection")
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Requires at least one row with a non-blank name. CStr of an empty cell's Nothing gives an
    ''' empty string, so a grid whose only rows have empty name cells is refused with the same
    ''' message as an empty grid.
    ''' </summary>
    Private Function CheckForData() As Boolean
        Dim ok As Boolean
        If Me.DataGridView.Rows.Count < 1 Then
            MessageBox.Show(
                            My.Resources.MessageNoItemsToSave,
                            My.Application.Info.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation,
                            MessageBoxDefaultButton.Button1,
                            GetMessageBoxOptions)
            Return False
        End If
        For Each gridRow As DataGridViewRow In Me.DataGridView.Rows
            If CStr(gridRow.Cells(1).Value) <> String.Empty Then
                ok = True
                Exit For
            End If
        Next
        If ok Then Return True
        MessageBox.Show(
                        My.Resources.MessageNoItemsToSave,
                        My.Application.Info.ProductName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1,
                        GetMessageBoxOptions)
        Return False
    End Function

    Private Sub DeleteSelectedRows()
        'Note: The count of selected rows gets smaller as the rows are deleted, 
        ' so go from bottom to top
        For i As Integer = Me.DataGridView.SelectedRows.Count - 1 To 0 Step -1
            Dim gridRow As DataGridViewRow = Me.DataGridView.SelectedRows(i)
            ' Each removal raises RowsRemoved, which marks the document dirty when events are not
            ' blocked.
            Me.DataGridView.Rows.Remove(gridRow)
        Next
    End Sub

    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellValueChanged
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Same dirty marking as CellValueChanged, for values pushed to the grid instead of set on a
    ''' cell.
    ''' </summary>
    Private Sub DataGridView_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView.CellValuePushed
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridView.RowsAdded
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridView.RowsRemoved
        If m_blockGridEvents Then Return
        m_documentChanged = True
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Puts the focus on whichever field is missing instead of adding a row. The name is checked
    ''' after trimming, so a name of spaces only is refused.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If Me.TextBoxName.Text.Trim = String.Empty Then
            TextBoxName.Select()
            Return
        End If
        If Me.ComboBoxGender.Text = String.Empty Then
            ComboBoxGender.Select()
            Return
        End If
        AddDataToGrid()
    End Sub

    Private Sub AddDataToGrid()
        Me.DataGridView.Rows.Add()
            ' New shoppers start active. Name is trimmed and gender lowercased so entries look
            ' like rows loaded from a file.
            Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(0).Value = True
            Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(1).Value = Me.TextBoxName.Text.Trim
            Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(2).Value = _
                Me.ComboBoxGender.Text.ToLower(CultureInfo.InvariantCulture)

        ' Clears the current selection so only the new row ends up selected, and a following
        ' Ctrl+R removes just that row.
        If Me.DataGridView.SelectedRows.Count > 0 Then
            For i As Integer = Me.DataGridView.SelectedRows.Count - 1 To 0 Step -1
                Me.DataGridView.SelectedRows(i).Selected = False
            Next
        End If
        Me.DataGridView.Rows(Me.DataGridView.Rows.Count - 1).Selected = True
        Me.DataGridView.FirstDisplayedScrollingRowIndex = Me.DataGridView.Rows.Count - 1
        ' Clears the name but keeps the gender, ready for the next entry.
        Me.TextBoxName.Text = String.Empty
        Me.TextBoxName.Focus()
        Me.TextBoxName.SelectionStart = 0

    End Sub

    ''' <summary>
    ''' Sets the active cell of every grid row, and each change goes through CellValueChanged, so
    ''' toggling this box marks the document dirty.
    ''' </summary>
    Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
        Dim checked As Boolean = CheckBoxSelect.Checked
        For Each row As DataGridViewRow In Me.DataGridView.Rows
            row.Cells(0).Value = checked
        Next
    End Sub
End Class
End Namespace
