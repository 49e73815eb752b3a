' Provides a Windows Forms dialog for editing a list of shopping items in a grid, loading that
' list from XML files and saving it back. The grid is the working copy: CollectionToGrid fills it
' from the collection, and GridToCollection rebuilds a new collection from the rows only when a
' file is saved. A blocking flag keeps programmatic grid fills from raising the dirty state. User
' edits set a dirty flag that enables Save, and OkToClose checks that flag before opening a file,
' starting a new list or closing with OK, offering to save first.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Money
	Public Class ShoppingItemsEditor

#Region " Constructors & Destructors "

		''' <summary>
		''' Keeps a reference to the caller's collection, so OpenCollection clears and refills that
		''' same instance until GridToCollection or FileCannotBeOpened replaces the field with a new
		''' one.
		''' </summary>
		Public Sub New(ByVal shoppingItems As TCollection(Of ShoppingItem))
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			' Lets Editor_KeyDown see the Ctrl shortcuts even while the grid or a text box has
			' focus.
			Me.KeyPreview = True

			Me._shoppingItems = shoppingItems

			Me.m_filePath = ApplicationSettings.ShoppingItemsFilePath

			Me.TextBoxFile.Text = Me.m_filePath

			Me.CollectionToGrid()

			' Events are blocked from the field initializer until here, so the rows added while
			' building the form do not count as user changes.
			Me.m_blockGridEvents = False
		End Sub

#End Region

		' This private field keeps track if the file or document has been modified.
		Private m_documentChanged As Boolean
		''' <summary>
		''' While True, the grid's change handlers return without marking the document dirty or
		''' enabling Save.
		''' </summary>
		Private m_blockGridEvents As Boolean = True
		''' <summary>
		''' An empty path means no file has been chosen yet, so SaveCollection hands off to
		''' SaveCollectionAs.
		''' </summary>
		Private m_filePath As String = String.Empty
		Private _shoppingItems As New TCollection(Of ShoppingItem)

		''' <summary>
		''' Unsaved grid edits are not reflected here, because the rows are copied into the
		''' collection only while saving to a file.
		''' </summary>
		Public ReadOnly Property ShoppingItems() As TCollection(Of ShoppingItem)
			Get
				Return Me._shoppingItems
			End Get
		End Property

#Region " Form Event Handlers "

		''' <summary>
		''' Only an OK close is validated, and a Cancel close skips both checks. The active check
		''' runs before the save prompt, and a Cancel answer or a failed save in OkToClose keeps the
		''' form open.
		''' </summary>
		Private Sub Editor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
			If Me.DialogResult = Windows.Forms.DialogResult.OK Then
				If Me.AtLeastOneShoppingItemActive = False Then
					Utilities.ShowWarningMessage("At least one shopping item must be active.")

					' Cancel the close and allow the user to change.
					e.Cancel = True

				ElseIf Me.OkToClose = False Then
					e.Cancel = True

				End If
			End If
		End Sub

		''' <summary>
		''' Ctrl+R removes the selected rows, Ctrl+O opens a file and Ctrl+N starts an empty list.
		''' Other keys and unmodified presses fall through.
		''' </summary>
		Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
			If e.Control = True Then
				Select Case e.KeyCode

					Case Keys.R
						Me.DeleteSelectedRows()

					Case Keys.O
						Me.OpenCollectionDialog()

					Case Keys.N
						Me.NewCollection()

				End Select
			End If
		End Sub

		Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
			Me.NewCollection()
		End Sub

		Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
			Me.OpenCollectionDialog()
		End Sub

		Private Sub btnRemoveRows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveRows.Click
			Me.DeleteSelectedRows()
		End Sub

		Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
			Me.SaveCollection()
		End Sub

		Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
			Me.SaveCollectionAs()
		End Sub

		''' <summary>
		''' OkToClose runs before the dialog, so the user can save or discard pending edits before
		''' anything is loaded.
		''' </summary>
		Private Sub OpenCollectionDialog()
			' Open the file system dialog to choose a file to open.
			Dim filePath As String = String.Empty

			If Me.OkToClose = False Then
				Return
			End If

			Dim dlg As OpenFileDialog = New OpenFileDialog()
			dlg.ValidateNames = True
			dlg.InitialDirectory = GlobalSettings.AcquireDataDirectory
			dlg.Filter = "Shopping Items (*.xml)|*.xml"

			If dlg.ShowDialog() = DialogResult.OK Then
				filePath = dlg.FileName

				If filePath Is Nothing Then
					Return
				End If

				dlg.Dispose()

				' Allow the dialog window to go away and do all its stuff here before we continue. Fixes form repaint anomalies.
				Utilities.PauseForEvents(100)

				Me.Cursor = Cursors.WaitCursor

				' Blocks grid events so that refilling the rows during the load is not treated as
				' a user edit.
				Me.m_blockGridEvents = True

				' On failure the path and dirty flag stay unchanged, but the grid may now hold the
				' default items if the user accepted them in FileCannotBeOpened.
				If Me.OpenCollection(filePath) Then
					Me.m_documentChanged = False
					Me.btnSave.Enabled = False

					Me.m_filePath = filePath
					Me.TextBoxFile.Text = filePath
				End If

				Me.m_blockGridEvents = False

				Me.Cursor = Cursors.Default
			End If
		End Sub

		''' <summary>
		''' Copies the header check box state into the first cell of every row. Events are normally
		''' unblocked at this point, so each change marks the document dirty.
		''' </summary>
		Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSelect.CheckedChanged
			Dim check As Boolean = Me.CheckBoxSelect.Checked

			Dim row As DataGridViewRow
			For Each row In Me.DataGridView.Rows
				row.Cells(0).Value = check
			Next

		End Sub


#End Region

#Region " Methods "

		''' <summary>
		''' Returns True at the first row whose first cell converts to True. Empty cells and the
		''' new-row placeholder are skipped, so an empty grid gives False.
		''' </summary>
		Private Function AtLeastOneShoppingItemActive() As Boolean
			' Shopping items may have many active shopping items.
			' This function only checks if at least one shopping item is active.

			Me.DataGridView.Update()

			Dim row As DataGridViewRow
			For Each row In Me.DataGridView.Rows
				Try
					If row.IsNewRow = True Then
						' Next row, not a spreadsheet.
						Continue For
					End If

					If Not (row.Cells(0).Value Is Nothing) Then
						If CBool(row.Cells(0).Value) = True Then
							Return True
						End If
					End If
				Catch ex As NullReferenceException
					' Don't care.
				End Try
			Next

			Return False
		End Function

		''' <summary>
		''' The file is rejected in two stages: when it cannot be parsed, and when its root is not a
		''' shopping item collection. Each rejection offers defaults and returns False before the
		''' existing items are cleared.
		''' </summary>
		Private Function OpenCollection(ByVal filePath As String) As Boolean

			Dim xmlDoc As XmlDocument = New XmlDocument()
			Dim iterator As XPathNodeIterator
			Dim navigator As XPathNavigator
			Dim result As Boolean
			Dim shoppingItem As ShoppingItem

			' Try to open the file and read it into the xml document.
			' If the file is corrupt or invalid there will be errors reading the file.
			' These should be handled, a message given to the user and the program
			' continue on without halting.
			xmlDoc = ShoppingUtilitiesModule.GetXmlDocument(filePath)
			If xmlDoc Is Nothing Then
				' Something went wrong. Either the file is invalid or corrupt.
				Me.FileCannotBeOpened()
				Return False
			End If

			navigator = xmlDoc.CreateNavigator()
			If Not ShoppingUtilitiesModule.FileIsMatch(navigator, "ShoppingItemCollection") Then
				' Something went wrong. Either the file is invalid or corrupt.
				Me.FileCannotBeOpened()
				Return False
			End If

			'***********************************
			'
			' Load data from the xml document.
			'
			'***********************************
			Me.ShoppingItems.Clear()

			' Reload navigator back to start of xml document.
			navigator = xmlDoc.CreateNavigator()

			' Read the shopping items.
			iterator = navigator.SelectDescendants("ShoppingItems", "http://www.zallalor.com", True)
			' Positions the iterator on the first ShoppingItems element in the namespace, then
			' switches to iterating that element's child elements, one per item.
			iterator.MoveNext()
			iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

			' When ShoppingItems has no child elements, the collection stays cleared and the grid
			' is emptied by CollectionToGrid.
			If iterator.Count > 0 Then
				Do While iterator.MoveNext = True
					shoppingItem = New ShoppingItem
					' The iterator itself is passed to ReadXml, which reads one item from the
					' element the iterator is currently on.
					shoppingItem.ReadXml(iterator)
					Me.ShoppingItems.Add(shoppingItem)
					iterator.Current.MoveToParent()
				Loop
			End If

			Me.CollectionToGrid()

			result = True

			Return result
		End Function

		''' <summary>
		''' Rows.Clear runs before the flag is set here, so callers raise m_blockGridEvents first to
		''' keep the clear from marking the document dirty. The flag is always left False on return.
		''' </summary>
		Private Sub CollectionToGrid()
			' Load shopping items into datagrid.

			' Clear datagrid.
			Me.DataGridView.Rows.Clear()

			Me.m_blockGridEvents = True

			Dim i As Integer
			' Row i matches item i because the grid was emptied first.
			For i = 0 To Me.ShoppingItems.Count - 1
				Me.DataGridView.Rows.Add()

				Me.DataGridView.Rows(i).Cells(0).Value = Me.ShoppingItems(i).Active
				Me.DataGridView.Rows(i).Cells(1).Value = Me.ShoppingItems(i).Singular
				Me.DataGridView.Rows(i).Cells(2).Value = Me.ShoppingItems(i).Plural
				' Prices are shown as text with two decimals in the current culture, for example
				' 1234.5 becomes "1,234.50" under an English (United States) culture.
				Me.DataGridView.Rows(i).Cells(3).Value = Me.ShoppingItems(i).LowPrice.ToString("N2", System.Globalization.CultureInfo.CurrentCulture)
				Me.DataGridView.Rows(i).Cells(4).Value = Me.ShoppingItems(i).HighPrice.ToString("N2", System.Globalization.CultureInfo.CurrentCulture)
			Next

			Me.m_blockGridEvents = False
		End Sub

		''' <summary>
		''' Builds a fresh collection so that deleted rows disappear from it. Cells left empty keep
		''' the new ShoppingItem's own default for that field.
		''' </summary>
		Private Sub GridToCollection()
			Me.DataGridView.Update()

			' Create a temporary collection and populate it from row data.
			Dim tCollection As New TCollection(Of ShoppingItem)
			Dim item As ShoppingItem
			Dim row As DataGridViewRow

			For Each row In Me.DataGridView.Rows
				Try
					If row.IsNewRow = True Then
						' Next row, not a spreadsheet.
						Continue For
					End If

					item = New ShoppingItem()

					If row.Cells(0).Value IsNot Nothing Then
						item.Active = CBool(row.Cells(0).Value)
					End If

					If row.Cells(1).Value IsNot Nothing Then
						item.Singular = CStr(row.Cells(1).Value)
					End If

					If row.Cells(2).Value IsNot Nothing Then
						item.Plural = CStr(row.Cells(2).Value)
					End If

					If row.Cells(3).Value IsNot Nothing Then
						item.LowPrice = CDec(row.Cells(3).Value)
					End If

					If row.Cells(4).Value IsNot Nothing Then
						item.HighPrice = CDec(row.Cells(4).Value)
					End If

					tCollection.Add(item)
				Catch ex As NullReferenceException
					' Don't care.
				End Try
			Next

			' Replaces the field, so ShoppingItems now returns a different object from the one
			' passed to the constructor.
			Me._shoppingItems = tCollection
		End Sub

		''' <summary>
		''' Yes replaces the collection with the default items and redraws the grid. No leaves both
		''' the collection and the grid as they were.
		''' </summary>
		Private Sub FileCannotBeOpened()
			Dim dr As DialogResult = MessageBox.Show("The shopping items data file cannot be opened. It may be corrupt or is not a shopping items list. " & ControlChars.NewLine & _
				"Do you want to load a default set of shopping items?", _
				My.Application.Info.ProductName, _
				MessageBoxButtons.YesNo, _
				MessageBoxIcon.Exclamation, _
				MessageBoxDefaultButton.Button1, _
				Utilities.GetMessageBoxOptions)

			If dr = Windows.Forms.DialogResult.Yes Then
				Me._shoppingItems = ShoppingUtilitiesModule.GetDefaultShoppingItems()
				Me.CollectionToGrid()
			End If
		End Sub

		''' <summary>
		''' A clean document passes without a prompt. Yes depends on whether the save succeeds, No
		''' discards the edits, and Cancel or any other result keeps the current document.
		''' </summary>
		Private Function OkToClose() As Boolean
			' Returns false if we are not okay to close.

			If Me.m_documentChanged = False Then
				Return True
			End If

			' Offer the user a chance to save changes.
			Dim dr As DialogResult = MessageBox.Show(My.Resources.MessageSaveChangesToFile, _
				My.Application.Info.ProductName, _
				MessageBoxButtons.YesNoCancel, _
				MessageBoxIcon.Exclamation, _
				MessageBoxDefaultButton.Button1, _
				Utilities.GetMessageBoxOptions)

			Select Case dr
				Case System.Windows.Forms.DialogResult.Yes
					' Save file.
					If Me.SaveCollection = True Then
						Return True
					Else
						Return False
					End If

				Case System.Windows.Forms.DialogResult.No
					Return True

				Case System.Windows.Forms.DialogResult.Cancel
					Return False

			End Select

			Return False
		End Function

		''' <summary>
		''' Only the grid is cleared, so ShoppingItems keeps returning the previous items until a
		''' save rebuilds the collection from the rows.
		''' </summary>
		Private Sub NewCollection()
			If Me.OkToClose() = False Then
				Return
			End If

			Me.Cursor = Cursors.WaitCursor

			Me.m_blockGridEvents = True

			' Clear grid.
			Me.DataGridView.Rows.Clear()

			' Reset file path to empty.
			Me.m_documentChanged = False
			Me.btnSave.Enabled = False
			Me.m_filePath = String.Empty

			Me.m_blockGridEvents = False

			Me.Cursor = Cursors.Default
		End Sub

		''' <summary>
		''' Calls without arguments resolve to this prompt-driven overload, and calls with a path
		''' resolve to the overload that does the actual writing.
		''' </summary>
		Private Function SaveCollection() As Boolean
			' This function was called by the Save button.

			' Check if anything is actually in collection.
			If Me.CheckForData() = False Then
				Return False

			ElseIf Me.m_filePath = String.Empty Then
				' Go to the save as function.
				If Me.SaveCollectionAs = True Then
					Me.m_documentChanged = False
					Return True
				Else
					Return False
				End If

			ElseIf Me.SaveCollection(Me.m_filePath) = True Then
				Me.m_documentChanged = False
				Return True

			Else
				Return False
			End If
		End Function

		''' <summary>
		''' On success the path is stored in the text box and in ApplicationSettings, which the
		''' constructor reads as the starting file the next time the editor is created.
		''' </summary>
		Private Function SaveCollectionAs() As Boolean
			' Called by the Save As button.

			' Check if anything is actually in collection.
			If Me.CheckForData() = False Then
				Return False
			End If

			Dim sfd As New SaveFileDialog

			sfd.AddExtension = True
			sfd.ValidateNames = True
			sfd.OverwritePrompt = True
			sfd.DefaultExt = ".xml"
			sfd.FileName = "shopping items"
			sfd.Filter = "Shopping Items (*.xml)|*.xml"
			sfd.InitialDirectory = GlobalSettings.AcquireDataDirectory

			If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
				If sfd.FileName Is Nothing Then
					Return False
				End If

				Me.m_filePath = sfd.FileName
			Else
				sfd.Dispose()
				Return False
			End If

			sfd.Dispose()

			' Allow the dialog window to go away and do all its stuff here
			' before we continue. Fixes form repaint anomalies.

			Utilities.PauseForEvents(100)

			' The path is recorded before this call, so it remains set even when the write returns
			' False.
			If Me.SaveCollection(Me.m_filePath) = True Then
				Me.TextBoxFile.Text = Me.m_filePath
				ApplicationSettings.ShoppingItemsFilePath = Me.m_filePath

				Me.m_documentChanged = False
				Me.btnSave.Enabled = False

				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' File.Create creates the file or truncates an existing one, and the XML is written as
		''' UTF-16 with four-space indentation. The element names and namespace must match what
		''' OpenCollection and FileIsMatch look for, or saved files cannot be reopened.
		''' </summary>
		Private Function SaveCollection(ByVal filePath As String) As Boolean
			Me.GridToCollection()

			' Once past the grid sync, the method returns True; any I/O or serialization exception
			' propagates to the caller.
			Dim fs As FileStream = File.Create(filePath)
			Dim writer As XmlTextWriter = New XmlTextWriter(fs, Encoding.Unicode)

			writer.Formatting = Xml.Formatting.Indented
			writer.Indentation = 4

			writer.WriteStartDocument()

			writer.WriteComment(My.Resources.TextCompanyWebsite)
			writer.WriteComment(My.Resources.TextCompanyEmail)
			writer.WriteComment(My.Resources.MessageXMLWarning)

			' Produces a root element holding an Info header followed by a ShoppingItems element
			' with one child per item, each written by ShoppingItem.WriteXml.
			writer.WriteStartElement("ShoppingItemCollection", "http://www.zallalor.com")
			' Write the file header.
			writer = WriteInfo(writer)

			writer.WriteStartElement("ShoppingItems", "http://www.zallalor.com")

			' Save the shopping items.
			Dim shoppingItem As ShoppingItem
			For Each shoppingItem In Me.ShoppingItems
				writer = shoppingItem.WriteXml(writer)
			Next

			writer.WriteEndElement() ' ShoppingItems.

			writer.WriteEndElement() ' Root.
			writer.WriteEndDocument()

			writer.Flush()
			fs.Close()

			Return True
		End Function

		''' <summary>
		''' Writes the product name, the four version parts and a fileType element that repeats the
		''' root element name, then returns the same writer so the calls can be chained.
		''' </summary>
		Private Shared Function WriteInfo(ByVal writer As XmlTextWriter) As XmlTextWriter
			writer.WriteStartElement("Info", "http://www.zallalor.com")

			Dim majorVer As Integer = My.Application.Info.Version.Major
			Dim minorVer As Integer = My.Application.Info.Version.Minor
			Dim buildVer As Integer = My.Application.Info.Version.Build
			Dim revisionVer As Integer = My.Application.Info.Version.Revision

			writer.WriteElementString("application", My.Application.Info.ProductName)
			writer.WriteElementString("versionMajor", CStr(majorVer))
			writer.WriteElementString("versionMinor", CStr(minorVer))
			writer.WriteElementString("versionBuild", CStr(buildVer))
			writer.WriteElementString("versionRevision", CStr(revisionVer))
			writer.WriteElementString("fileType", "ShoppingItemCollection")

			writer.WriteEndElement()

			Return writer
		End Function

		''' <summary>
		''' Both failure cases show the same message. The second pass requires at least one row with
		''' non-empty text in the singular column before a save may proceed.
		''' </summary>
		Private Function CheckForData() As Boolean
			' Check if anything is actually in collection.
			If Me.DataGridView.Rows.Count < 1 Then
				MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
				Return False
			End If

			' Check if there is at least one actual shopping item to save.
			' Move through the rows looking for one with data in cell 1.
			Dim foundMatch As Boolean = False
			Dim row As DataGridViewRow
			For Each row In Me.DataGridView.Rows
				If row.Cells(1).Value IsNot Nothing AndAlso CStr(row.Cells(1).Value) <> String.Empty Then
					foundMatch = True
					Exit For
				End If
			Next

			If foundMatch = True Then
				Return True
			End If

			MessageBox.Show(My.Resources.MessageNoItemsToSave, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
			Return False
		End Function

		Private Sub DeleteSelectedRows()
			Dim row As DataGridViewRow
			Dim i As Integer

			' Walks from the last index down, because removing a row shrinks SelectedRows and an
			' ascending loop would skip entries. Each removal raises RowsRemoved, which marks the
			' document dirty.
			For i = Me.DataGridView.SelectedRows.Count - 1 To 0 Step -1
				row = Me.DataGridView.SelectedRows.Item(i)
				Me.DataGridView.Rows.Remove(row)
			Next
		End Sub

		''' <summary>
		''' Setting Cancel keeps the user in the cell until the value passes. The Active column is
		''' not checked.
		''' </summary>
		Private Sub DataGridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView.CellValidating

			Select Case e.ColumnIndex
				Case 1, 2
					' Text cells cannot be empty, which affects the ability to add new rows.
					If CStr(e.FormattedValue).Trim() = String.Empty Then
						e.Cancel = True
						Utilities.ShowWarningMessage("Value cannot be blank.")
					End If

				Case 3, 4
					' Make sure data is valid values.
					If Me.IsValidDecimal(CStr(e.FormattedValue)) = False Then
						' Cancel the change.
						e.Cancel = True
						Utilities.ShowWarningMessage(My.Resources.MessageNotValidNumber)
					End If
			End Select

		End Sub

		''' <summary>
		''' Decimal.TryParse uses the current culture and number style, so "1,234.50" passes under
		''' an English (United States) culture, while empty text fails.
		''' </summary>
		Private Shared Function IsValidDecimal(ByVal value As String) As Boolean

			Dim numberValue As Decimal

			If Decimal.TryParse(value, numberValue) = True Then
				Return True
			End If

			Return False

		End Function

		''' <summary>
		''' CellValueChanged, CellValuePushed, RowsAdded and RowsRemoved share this pattern: unless
		''' events are blocked, they mark the document dirty and enable Save.
		''' </summary>
		Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView.CellValueChanged
			If Me.m_blockGridEvents = True Then
				Return
			End If

			Me.m_documentChanged = True
			Me.btnSave.Enabled = True
		End Sub

		Private Sub DataGridView_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles DataGridView.CellValuePushed
			If Me.m_blockGridEvents = True Then
				Return
			End If

			Me.m_documentChanged = True
			Me.btnSave.Enabled = True
		End Sub

		''' <summary>
		''' Because allowNumber is the constant True, each branch simply tests its condition.
		''' Digits, control keys such as Backspace and the culture's decimal separator pass through.
		''' Any other character, including a minus sign or a group separator, is swallowed with a
		''' message, so under a comma-decimal culture a typed '.' is rejected.
		''' </summary>
		Private Shared Sub CheckCharacter(ByVal e As KeyPressEventArgs)
			Dim c As Char = ZallaLor.MathResourceStudio.Math.Utilities.GetCurrentNumberDecimalSeparator()
			Const allowNumber As Boolean = True

			' Only check if allowed to input numbers and the character entered is a number.
			If allowNumber = (Char.IsNumber(e.KeyChar)) Then
				e.Handled = False

			ElseIf allowNumber = Char.IsControl(e.KeyChar) Then
				e.Handled = False

			ElseIf allowNumber = (e.KeyChar = c) Then
				e.Handled = False

			Else
				e.Handled = True

				MessageBox.Show(My.Resources.MesssageInvalidCharacter, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
			End If
		End Sub

		Private Sub CheckCell(ByVal sender As Object, ByVal e As KeyPressEventArgs)
			ShoppingItemsEditor.CheckCharacter(e)
		End Sub

		''' <summary>
		''' The grid reuses its editing control across cells, so the handler is removed first to
		''' avoid stacking. It is then attached only for the price columns, index 3 and above, so
		''' the text columns still accept letters.
		''' </summary>
		Private Sub DataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DataGridView.EditingControlShowing

			' Remove any previously tagged on event handler to prevent it from stacking.
			RemoveHandler e.Control.KeyPress, AddressOf Me.CheckCell

			If Me.DataGridView.CurrentCell.ColumnIndex > 2 Then
				AddHandler e.Control.KeyPress, AddressOf Me.CheckCell
			End If

		End Sub

		Private Sub DataGridView_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles DataGridView.RowsAdded
			If Me.m_blockGridEvents = True Then
				Return
			End If

			Me.m_documentChanged = True
			Me.btnSave.Enabled = True
		End Sub

		Private Sub DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles DataGridView.RowsRemoved
			If Me.m_blockGridEvents = True Then
				Return
			End If

			Me.m_documentChanged = True
			Me.btnSave.Enabled = True
		End Sub

		Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
			If Me.DataIsValid() = True Then
				Me.AddDataToGrid()
			End If

		End Sub

		''' <summary>
		''' The boxes are checked in on-screen order, and focus moves to the first empty one. A
		''' price that will not parse shows a warning but leaves focus where it is.
		''' </summary>
		Private Function DataIsValid() As Boolean

			If Me.TextBoxSingular.Text.Trim() = String.Empty Then
				Me.TextBoxSingular.Select()
				Return False

			ElseIf Me.TextBoxPlural.Text.Trim() = String.Empty Then
				Me.TextBoxPlural.Select()
				Return False

			ElseIf Me.TextBoxLowPrice.Text.Trim() = String.Empty Then
				Me.TextBoxLowPrice.Select()
				Return False

			ElseIf Me.TextBoxHighPrice.Text.Trim() = String.Empty Then
				Me.TextBoxHighPrice.Select()
				Return False

			ElseIf Not Me.IsValidDecimal(Me.TextBoxLowPrice.Text.Trim()) Then
				Utilities.ShowWarningMessage(My.Resources.MessageLowPriceNotValid)
				Return False

			ElseIf Not Me.IsValidDecimal(Me.TextBoxHighPrice.Text.Trim()) Then
				Utilities.ShowWarningMessage(My.Resources.MessageHighPriceNotValid)
				Return False

			Else
				Return True

			End If

		End Function

		''' <summary>
		''' Runs only after DataIsValid, so the CDec calls below receive text that Decimal.TryParse
		''' has already accepted. New entries always start as active.
		''' </summary>
		Private Sub AddDataToGrid()

			Me.DataGridView.Rows.Add()

			Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(0).Value = True
			Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(1).Value = Me.TextBoxSingular.Text.Trim
			Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(2).Value = Me.TextBoxPlural.Text.Trim

			Dim lowPrice As String
			Dim highPrice As String

			' Normalises the typed price to two decimals, for example "3.5" becomes "3.50",
			' matching what CollectionToGrid shows for loaded items.
			lowPrice = CDec(Me.TextBoxLowPrice.Text.Trim()).ToString("N2", System.Globalization.CultureInfo.CurrentCulture)
			highPrice = CDec(Me.TextBoxHighPrice.Text.Trim()).ToString("N2", System.Globalization.CultureInfo.CurrentCulture)

			Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(3).Value = lowPrice
			Me.DataGridView.Rows(Me.DataGridView.RowCount - 1).Cells(4).Value = highPrice

			If Me.DataGridView.SelectedRows.Count > 0 Then
				Dim i As Integer
				' Deselects in reverse for the same reason as DeleteSelectedRows, leaving only the
				' new row selected and scrolled into view.
				For i = Me.DataGridView.SelectedRows.Count - 1 To 0 Step -1
					Me.DataGridView.SelectedRows(i).Selected = False
				Next
			End If

			Me.DataGridView.Rows(Me.DataGridView.Rows.Count - 1).Selected = True
			Me.DataGridView.FirstDisplayedScrollingRowIndex = Me.DataGridView.Rows.Count - 1

			Me.TextBoxSingular.Text = String.Empty
			Me.TextBoxPlural.Text = String.Empty
			Me.TextBoxLowPrice.Text = String.Empty
			Me.TextBoxHighPrice.Text = String.Empty

			Me.TextBoxSingular.Focus()
			Me.TextBoxSingular.SelectionStart = 0
		End Sub

		''' <summary>
		''' The price text boxes use the same character filter as the price cells in the grid.
		''' </summary>
		Private Sub TextBoxLowPrice_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBoxLowPrice.KeyPress
			ShoppingItemsEditor.CheckCharacter(e)
		End Sub

		Private Sub TextBoxHighPrice_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBoxHighPrice.KeyPress
			ShoppingItemsEditor.CheckCharacter(e)

		End Sub

#End Region

	End Class
End Namespace
