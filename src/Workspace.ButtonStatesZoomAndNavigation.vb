' Keeps the main window's menus, toolbar buttons and context-menu items in step with the active
' document, and runs the zoom, page navigation, numbering check marks, side panel and Help menu
' commands. DocumentChanged is the hub: with no tab or the start page selected it disables
' everything, otherwise EnableDocumentButtons turns on file commands and calls the Update methods,
' each of which reads one piece of state (page index, zoom text, undo/redo stacks, section count,
' clipboard item). Zoom flows through ComboZoom's text: ProcessZoom and ProcessZoomValue turn it
' into a factor, store it in ApplicationSettings.Zoom, redraw with DrawAfterZoom and then refresh
' the zoom buttons, while SetZoom writes the stored factor back into the text. The shared flag
' m_blockComboZoomEvent makes the text-driven zoom methods return at once while code writes
' ComboZoom.Text itself.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.EventArgs

Partial Friend Class Workspace
    Inherits Form

#Region "Help Menu Methods"

    ''' <summary>
    ''' Opens the search tab of the help file, whose path is the application folder joined with the
    ''' configured help file name.
    ''' </summary>
    Private Sub MenuHelpSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpSearch.Click
        Help.ShowHelp(Me, Application.StartupPath & GlobalSettings.HelpFile, HelpNavigator.Find, "")
    End Sub

    Private Sub MenuHelpWebsite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpWebsite.Click
        ' Process.Start with a web address hands it to the default browser; each of the four
        ' caught exception types leads to the same warning, and any other exception propagates.
        Try
            Dim ProductWebsite As String = "http://www.zallalor.com"
            Process.Start(ProductWebsite)
        Catch exMenuHelpWebsite As ObjectDisposedException
            NoBrowserAccess()
        Catch exMenuHelpWebsite As ArgumentException
            NoBrowserAccess()
        Catch exMenuHelpWebsite As IO.FileNotFoundException
            NoBrowserAccess()
        Catch exMenuHelpWebsite As ComponentModel.Win32Exception
            NoBrowserAccess()
        End Try
    End Sub

    Private Sub MenuHelpForums_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpForums.Click
        Try
            Dim ProductForums As String = "http://www.zallalor.com/helpdesk/index.php?pg=forums"
            Process.Start(ProductForums)
        Catch exMenuHelpForums As ObjectDisposedException
            NoBrowserAccess()
        Catch exMenuHelpForums As ArgumentException
            NoBrowserAccess()
        Catch exMenuHelpForums As IO.FileNotFoundException
            NoBrowserAccess()
        Catch exMenuHelpForums As ComponentModel.Win32Exception
            NoBrowserAccess()
        End Try
    End Sub

    ''' <summary>
    ''' The Using block disposes the About form once its modal dialog closes, because closing a form
    ''' shown with ShowDialog hides it without disposing it.
    ''' </summary>
    Private Sub MenuHelpAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpAbout.Click
        Using frmAbout As New FormAbout
            frmAbout.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Same modal pattern as the About box: the form is disposed when the Using block ends.
    ''' </summary>
    Private Sub MenuHelpIntroduction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHelpIntroduction.Click
        Using introductionForm As New Introduction
            introductionForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Shared because it touches no instance state; both browser handlers route every caught
    ''' failure through this one warning.
    ''' </summary>
    Private Shared Sub NoBrowserAccess()
        Utilities.ShowWarningMessage(My.Resources.MessageBrowserNotOpened)
    End Sub
#End Region

#Region "Document"

    ''' <summary>
    ''' Document related changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnDocumentChanged(ByVal sender As Object, ByVal e As MyEventArgs)
        ' Drops the event data and reruns the full button refresh, so any document change
        ' re-evaluates every button state.
        DocumentChanged()
    End Sub

    ''' <summary>
    ''' Update main form buttons based on the document status.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DocumentChanged()
        ' The tab count is checked first so SelectedTab is never read when no tab page exists.
        If TabDocuments.TabPages.Count = 0 Then
            DisableAllButtons()
            Return
        End If
        ' The start page is a tab but holds no document, so it gets the same all-disabled state as
        ' an empty workspace.
        If TabDocuments.SelectedTab.Title = StartPageTitle Then
            DisableAllButtons()
            Exit Sub
        End If
        ' Reached only for a real document tab; the enable method works out which of the remaining
        ' buttons apply.
        EnableDocumentButtons()
    End Sub

    ''' <summary>
    ''' Turns off all buttons.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableAllButtons()
        ' Covers every document-dependent menu item, toolbar button, the page label and the zoom
        ' combo; EnableDocumentButtons and the Update methods turn them back on piece by piece.
        MenuFileSave.Enabled = False
        MenuFileSaveAs.Enabled = False
        MenuFileSaveAsQuickDoc.Enabled = False
        MenuFileClose.Enabled = False
        MenuFilePrint.Enabled = False
        MenuFilePageSetup.Enabled = False
        MenuEditCut.Enabled = False
        MenuEditCopy.Enabled = False
        MenuEditDelete.Enabled = False
        MenuEditPaste.Enabled = False
        MenuEditUndo.Enabled = False
        MenuEditRedo.Enabled = False
        MenuViewAnswerKey.Enabled = False
        MenuViewFirstPage.Enabled = False
        MenuViewPreviousPage.Enabled = False
        MenuViewNextPage.Enabled = False
        MenuViewLastPage.Enabled = False
        MenuViewZoomIn.Enabled = False
        MenuViewZoomOut.Enabled = False
        MenuInsertAddSelection.Enabled = False
        MenuFormatFont.Enabled = False
        MenuFormatFontColor.Enabled = False
        MenuFormatAnswerLines.Enabled = False
        MenuFormatAnswerColor.Enabled = False
        MenuFormatNumberingSystem.Enabled = False
        NumberingStyleToolStripMenuItem.Enabled = False
        MenuFormatHeader.Enabled = False
        MenuFormatFooter.Enabled = False
        MenuToolsGenerate.Enabled = False
        MenuToolsGenerateAll.Enabled = False
        MenuToolsShuffle.Enabled = False
        MenuToolsShuffleAll.Enabled = False
        ButtonSave.Enabled = False
        ButtonPrint.Enabled = False
        ButtonGenerate.Enabled = False
        ButtonGenerateAll.Enabled = False
        buttonShuffle.Enabled = False
        buttonShuffleAll.Enabled = False
        ButtonAnswerKey.Enabled = False
        ButtonFirstPage.Enabled = False
        ButtonPreviousPage.Enabled = False
        LabelCurrentPage.Enabled = False
        ButtonNextPage.Enabled = False
        ButtonLastPage.Enabled = False
        ButtonCutItem.Enabled = False
        ButtonCopyItem.Enabled = False
        ButtonDeleteItem.Enabled = False
        ButtonPaste.Enabled = False
        ButtonUndo.Enabled = False
        ButtonRedo.Enabled = False
        ComboZoom.Enabled = False
        ButtonZoomIn.Enabled = False
        ButtonZoomOut.Enabled = False
        ButtonFormatHeader.Enabled = False
        ButtonFormatFooter.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the necessary buttons when a document loads.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableDocumentButtons()
        ' File, print and header/footer commands need only an open document, so they are enabled
        ' unconditionally here.
        MenuFileSave.Enabled = True
        MenuFileSaveAs.Enabled = True
        MenuFileSaveAsQuickDoc.Enabled = True
        MenuFileClose.Enabled = True
        MenuFilePrint.Enabled = True
        MenuFilePageSetup.Enabled = True
        MenuFormatHeader.Enabled = True
        MenuFormatFooter.Enabled = True

        ButtonSave.Enabled = True
        ButtonPrint.Enabled = True
        ButtonFormatHeader.Enabled = True
        ButtonFormatFooter.Enabled = True
        ' Each Update method returns early when ActiveDocument is Nothing, so with no active
        ' document those controls keep whatever state they already had.
        UpdateMoveButtons()
        UpdateZoomButtons()
        UpdateUndoButtons()

        'If page contains items, enable items buttons
        'Otherwise, disable items buttons
        If Not (ActiveDocument Is Nothing) Then
            ' A document with at least one section gets the generate, shuffle, answer key and
            ' format commands; an empty one gets them disabled.
            If ActiveDocument.DocumentData.Sections.Count > 0 Then
                EnableSetButtons()
            Else
                DisableSetButtons()
            End If
        End If
        'UpdateEditButtons will correctly enable/disable the edit buttons based on the selection
        UpdateEditButtons()
    End Sub

    ''' <summary>
    ''' Disables buttons requiring document selection items.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableSetButtons()
        ' Counterpart of EnableSetButtons, called when the active document has no sections; the
        ' header and footer controls are not touched here and stay enabled.
        MenuViewAnswerKey.Enabled = False
        MenuToolsGenerate.Enabled = False
        MenuToolsGenerateAll.Enabled = False
        MenuToolsShuffle.Enabled = False
        MenuToolsShuffleAll.Enabled = False
        MenuFormatFont.Enabled = False
        MenuFormatFontColor.Enabled = False
        MenuFormatAnswerLines.Enabled = False
        MenuFormatAnswerColor.Enabled = False
        MenuFormatNumberingSystem.Enabled = False
        NumberingStyleToolStripMenuItem.Enabled = False
        ButtonGenerate.Enabled = False
        ButtonGenerateAll.Enabled = False
        buttonShuffle.Enabled = False
        buttonShuffleAll.Enabled = False
        ButtonAnswerKey.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables buttons that require document selection items.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableSetButtons()
        ' Also re-enables the header and footer controls, which EnableDocumentButtons has already
        ' turned on.
        MenuViewAnswerKey.Enabled = True
        MenuToolsGenerate.Enabled = True
        MenuToolsGenerateAll.Enabled = True
        MenuToolsShuffle.Enabled = True
        MenuToolsShuffleAll.Enabled = True
        MenuFormatFont.Enabled = True
        MenuFormatFontColor.Enabled = True
        MenuFormatAnswerLines.Enabled = True
        MenuFormatAnswerColor.Enabled = True
        MenuFormatNumberingSystem.Enabled = True
        NumberingStyleToolStripMenuItem.Enabled = True
        MenuFormatHeader.Enabled = True
        MenuFormatFooter.Enabled = True
        ButtonGenerate.Enabled = True
        ButtonGenerateAll.Enabled = True
        buttonShuffle.Enabled = True
        buttonShuffleAll.Enabled = True
        ButtonAnswerKey.Enabled = True
        ButtonFormatHeader.Enabled = True
        ButtonFormatFooter.Enabled = True
    End Sub


    ''' <summary>
    ''' Processes the context menu click events by calling the corresponding File/Edit menu code.
    ''' </summary>
    ''' <param name="sender">The ContextMenuStrip.</param>
    ''' <param name="e">The ToolStripItem clicked.</param>
    ''' <remarks>Buttons will be enabled/disabled by UpdateEditButtons.</remarks>
    Private Sub OnContextEditButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        '***All the context strip menu items have the name "cntxt[menu name]"
        Select Case e.ClickedItem.Name
            ' The clicked item is matched by its Name string, and each case forwards to the
            ' matching menu handler with the original arguments; a name matching no case does
            ' nothing.
            Case "cntxtGenerate"
                MenuToolsGenerate_Click(sender, e)
            Case "cntxtGenerateAll"
                MenuToolsGenerateAll_Click(sender, e)
            Case "cntxtAnswerKey"
                MenuViewAnswerKey_Click(sender, e)
            Case "cntxtCutObject"
                MenuEditCut_Click(sender, e)
            Case "cntxtCopyObject"
                MenuEditCopy_Click(sender, e)
            Case "cntxtPasteAfter"
                MenuEditPasteAfter_Click(sender, e)
            Case "cntxtPasteBefore"
                MenuEditPasteBefore_Click(sender, e)
            Case "cntxtDeleteObject"
                MenuEditDelete_Click(sender, e)
            Case "cntxtSave"
                MenuFileSave_Click(sender, e)
            Case "cntxtSaveAs"
                MenuFileSaveAs_Click(sender, e)
            Case "cntxtSaveAsQuickDoc"
                MenuFileSaveAsQuickDoc_Click(sender, e)
            Case "cntxtPrint"
                MenuFilePrint_Click(sender, e)
            Case "cntxtClose"
                MenuFileClose_Click(sender, e)
        End Select
    End Sub

#End Region

#Region "Update Buttons"
    ''' <summary>
    ''' Updates the enabled/disabled status of the edit buttons based on the document contents.
    ''' </summary>
    ''' <remarks>
    ''' A clipboard item enables the paste buttons.
    ''' </remarks>
    Private Sub UpdateEditButtons()
        ' Cut, copy, delete and add-selection follow only whether the document has any sections,
        ' not what is selected; paste follows only whether ClipboardItem is set.
        If ActiveDocument Is Nothing Then Return


        '*****SELECTED ITEMS*********

        'If the document has no sections, disable the cut/copy/delete menu and buttons
        If ActiveDocument.DocumentData.Sections.Count > 0 Then

            ' The same decision drives the main menu, the toolbar and the document's own context
            ' menu so all three stay consistent.
            MenuEditCut.Enabled = True
            MenuEditCopy.Enabled = True
            MenuEditDelete.Enabled = True

            MenuInsertAddSelection.Enabled = True

            ButtonCutItem.Enabled = True
            ButtonCopyItem.Enabled = True
            ButtonDeleteItem.Enabled = True

            'Context Strip Item
            ActiveDocument.DocInterface.cntxtCutObject.Enabled = True
            ActiveDocument.DocInterface.cntxtCopyObject.Enabled = True
            ActiveDocument.DocInterface.cntxtDeleteObject.Enabled = True

        Else
            MenuEditCut.Enabled = False
            MenuEditCopy.Enabled = False
            MenuEditDelete.Enabled = False

            MenuInsertAddSelection.Enabled = False

            ButtonCutItem.Enabled = False
            ButtonCopyItem.Enabled = False
            ButtonDeleteItem.Enabled = False

            'Context Strip Item
            ActiveDocument.DocInterface.cntxtCutObject.Enabled = False
            ActiveDocument.DocInterface.cntxtCopyObject.Enabled = False
            ActiveDocument.DocInterface.cntxtDeleteObject.Enabled = False

        End If

        '*****CLIPBOARD ITEM*********

        If ClipboardItem Is Nothing Then
            ' With nothing on the clipboard, paste is off everywhere, including both context-menu
            ' paste positions.
            MenuEditPaste.Enabled = False
            ButtonPaste.Enabled = False
            'cntxt Edit 
            ActiveDocument.DocInterface.cntxtPasteAfter.Enabled = False
            ActiveDocument.DocInterface.cntxtPasteBefore.Enabled = False
        Else
            MenuEditPaste.Enabled = True
            ButtonPaste.Enabled = True
            'cntxt Edit 
            ActiveDocument.DocInterface.cntxtPasteAfter.Enabled = True
            ActiveDocument.DocInterface.cntxtPasteBefore.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables the page label and sets the first/previous and next/last controls from where the
    ''' current page sits in the page list.
    ''' </summary>
    Private Sub UpdateMoveButtons()
        If ActiveDocument Is Nothing Then Return
        LabelCurrentPage.Enabled = True
        ' The index is zero-based, so it is shown plus one; for example index 2 of 7 pages shows
        ' "3 of 7".
        LabelCurrentPage.Text = (ActiveDocument.CurrentPageIndex + 1).ToString(CultureInfo.InvariantCulture) & " of " & ActiveDocument.DocumentPages.Pages.Count

        ' On the first page there is nowhere to go back to, so both backward controls are off.
        If ActiveDocument.CurrentPageIndex = 0 Then
            ButtonFirstPage.Enabled = False
            ButtonPreviousPage.Enabled = False
            MenuViewFirstPage.Enabled = False
            MenuViewPreviousPage.Enabled = False
        Else
            ButtonFirstPage.Enabled = True
            ButtonPreviousPage.Enabled = True
            MenuViewFirstPage.Enabled = True
            MenuViewPreviousPage.Enabled = True
        End If

        ' On the last page (index Count - 1) both forward controls are off; a single-page document
        ' therefore has all four navigation controls disabled.
        If ActiveDocument.CurrentPageIndex = ActiveDocument.DocumentPages.Pages.Count - 1 Then
            ButtonNextPage.Enabled = False
            ButtonLastPage.Enabled = False
            MenuViewNextPage.Enabled = False
            MenuViewLastPage.Enabled = False
        Else
            ButtonNextPage.Enabled = True
            ButtonLastPage.Enabled = True
            MenuViewNextPage.Enabled = True
            MenuViewLastPage.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' When buttons aren't pressed, the stacks aren't updated, so Undo/Redo must be kept up to date manually.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateUndoButtons()
        If ActiveDocument Is Nothing Then Return
        ' Redo and Undo each follow their own stack: an empty stack disables its button and menu
        ' item, any entry enables them.
        If ActiveDocument.UndoRedo.RedoStack.Count = 0 Then
            ButtonRedo.Enabled = False
            MenuEditRedo.Enabled = False
        Else
            ButtonRedo.Enabled = True
            MenuEditRedo.Enabled = True
        End If
        If ActiveDocument.UndoRedo.UndoStack.Count = 0 Then
            ButtonUndo.Enabled = False
            MenuEditUndo.Enabled = False
        Else
            ButtonUndo.Enabled = True
            MenuEditUndo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Make sure zoom buttons are enabled/disabled correctly based on the current zoom level.
    ''' </summary>
    ''' <remarks>Zoom levels range from 25% to 300%.</remarks>
    Private Sub UpdateZoomButtons()
        If ComboZoom.Text = String.Empty Then Return     'Doesn't do weird things when populating the combobox
        ' Only trailing percent signs are removed, so "150%" gives 150.
        Dim zoomText As String = ComboZoom.Text.TrimEnd("%"c)
        Dim zoomValue As Integer
        ' Text that is not a whole number, such as "Page Width", falls back to 60, which enables
        ' both directions.
        If Not Integer.TryParse(zoomText, zoomValue) Then
            zoomValue = 60
        End If
        ComboZoom.Enabled = True
        ' At 25 or below zoom out is off and at 300 or above zoom in is off; "100%" enables both.
        If zoomValue <= 25 Then
            ButtonZoomOut.Enabled = False
            MenuViewZoomOut.Enabled = False
        Else
            ButtonZoomOut.Enabled = True
            MenuViewZoomOut.Enabled = True
        End If
        If zoomValue >= 300 Then
            ButtonZoomIn.Enabled = False
            MenuViewZoomIn.Enabled = False
        Else
            ButtonZoomIn.Enabled = True
            MenuViewZoomIn.Enabled = True
        End If
    End Sub
#End Region

#Region "Zoom"
    ''' <summary>
    ''' Converts whatever ComboZoom shows, a named fit mode or a percentage, into a zoom factor,
    ''' writes the computed percentage back for the fit modes, stores the factor and redraws.
    ''' </summary>
    Private Sub ProcessZoom()
        'Recalculates the zoom level in case the fit to page or fit to width was changed.
        'Doing this through the combobox is easier than setting all margins and boundaries.
        If ActiveDocument Is Nothing Then Return
        ' Returns while another method is writing ComboZoom.Text, so the zoom is not recomputed
        ' from text it is setting itself.
        If m_blockComboZoomEvent Then
            Return
        End If
        Dim pageHeight As Integer, displayHeight As Integer, pageWidth As Integer, displayWidth As Integer
        Dim zoomValue As Decimal
        Dim zoomDisplayValue As Integer
        Dim desiredZoomText As String

        desiredZoomText = ComboZoom.Text
        Select Case desiredZoomText
            ' Fit to width: for example a 1000 pixel display and an 850 pixel page give 1000 / 890
            ' * 100 = 112.4, rounded by CInt to 112, so the factor is 1.12 and the text becomes
            ' "112%"; results below 25 are raised to 25.
            Case "Page Width"
                'Set the zoom based on the page width
                displayWidth = ActiveDocument.DocInterface.PanelDisplay.Width
                pageWidth = ActiveDocument.DocumentPages.PageWidth

                zoomDisplayValue = CInt(displayWidth / (pageWidth + 40) * 100)
                If zoomDisplayValue < 25 Then zoomDisplayValue = 25

                zoomValue = CDec(zoomDisplayValue) * 0.01D
                ComboZoom.Text = zoomDisplayValue.ToString(CultureInfo.InvariantCulture) & "%"
            Case "Whole Page"
                'Set the zoom so that the whole page fits in the display
                displayWidth = ActiveDocument.DocInterface.PanelDisplay.Width
                displayHeight = ActiveDocument.DocInterface.PanelDisplay.Height
                pageWidth = ActiveDocument.DocumentPages.PageWidth
                pageHeight = ActiveDocument.DocumentPages.PageHeight
                'Arithmetically compares the zoom value if the width was used versus the height was used.  The smaller value fits on the page.
                If (displayWidth / pageWidth) < (displayHeight / pageHeight) Then
                    ' The comparison uses the raw ratios, but the chosen side is scaled with the
                    ' extra 40 added; for example an 800x600 display and an 850x1100 page compare
                    ' 0.94 with 0.55, take the height, and get 600 / 1140 * 100 = 52.6, so "53%".
                    zoomDisplayValue = CInt(displayWidth / (pageWidth + 40) * 100)
                    If zoomDisplayValue < 25 Then zoomDisplayValue = 25
                    zoomValue = CDec(zoomDisplayValue) * 0.01D
                Else
                    'used the height
                    zoomDisplayValue = CInt(displayHeight / (pageHeight + 40) * 100)
                    If zoomDisplayValue < 25 Then zoomDisplayValue = 25
                    zoomValue = CDec(zoomDisplayValue) * 0.01D
                End If
                ComboZoom.Text = zoomDisplayValue.ToString(CultureInfo.InvariantCulture) & "%"
            ' Any other text is read as a percentage: "150%" gives 1.5, a blank box gives 100, and
            ' unparsable text also gives 100; unlike the fit modes this branch applies no lower or
            ' upper limit.
            Case Else
                Dim custTextFirstPart As String = String.Empty

                If ComboZoom.Text.Trim <> String.Empty Then
                    custTextFirstPart = ComboZoom.Text.TrimEnd("%"c)
                Else
                    custTextFirstPart = "100"
                End If

                If Not Integer.TryParse(custTextFirstPart, zoomDisplayValue) Then
                    zoomDisplayValue = 100
                End If

                ' The percentage is multiplied as a Double and then converted to Decimal, so 150
                ' becomes 1.5.
                zoomValue = CDec(zoomDisplayValue * 0.01)
        End Select

        'Save the current text to the current zoom text property for later use when the combobox lost focus/clicking other ui..
        m_currentComboZoomText = ComboZoom.Text


        'Must be in this order or output gets screwed up.
        ApplicationSettings.Zoom = zoomValue
        ' UpdateZoomButtons runs last because it reads the combo text that the cases above may
        ' have rewritten.
        ActiveDocument.DrawAfterZoom(zoomValue)

        UpdateZoomButtons()
    End Sub

    ''' <summary>
    ''' Applies a typed percentage after checking that it is between 25 and 300; out-of-range input
    ''' shows a message and leaves the zoom, the stored setting and the combo text unchanged.
    ''' </summary>
    Private Sub ProcessZoomValue(ByVal zoomValue As String)
        'Makes sure the application zoom matches what is entered on the toolstrip, if ever it gets off (rare).
        If ActiveDocument Is Nothing Then Return

        If m_blockComboZoomEvent Then
            Return
        End If

        'Strip the percent sign.
        Dim zoomDisplaySB As New Text.StringBuilder
        ' Removes every percent sign, not only a trailing one, so "1%5%0" becomes "150".
        For i = 0 To zoomValue.Length - 1
            If zoomValue.Substring(i, 1) <> "%" Then zoomDisplaySB.Append(zoomValue.Substring(i, 1))
        Next

        Dim zoomDisplayValue As Integer
        ' Text that does not parse as an integer is treated as 100, which passes the range check.
        If Not Integer.TryParse(zoomDisplaySB.ToString, zoomDisplayValue) Then
            zoomDisplayValue = 100
        End If

        ' Both ends are inclusive: 25 and 300 are accepted, 24 and 301 are rejected.
        If zoomDisplayValue < 25 Or zoomDisplayValue > 300 Then
            Dim s As String = My.Resources.MessageEnterANumberBetween & " 25 " & My.Resources.TextAnd & "300."
            MessageBox.Show(s, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.None,
                            MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
            Return
        End If

        ' For example "150%" gives 150, a factor of 1.5, and the text is rewritten as "150%".
        Dim zoomDecimal As Decimal = CDec(zoomDisplayValue * 0.01)
        ComboZoom.Text = zoomDisplaySB.ToString & "%"

        'Save the current text to the current zoom text property for later use when the combobox lost focus/clicking other ui..
        m_currentComboZoomText = ComboZoom.Text

        ApplicationSettings.Zoom = zoomDecimal
        ActiveDocument.DrawAfterZoom(zoomDecimal)

        UpdateZoomButtons()
    End Sub

    ''' <summary>
    ''' Steps the zoom to a neighbouring entry of m_zoomList, whose items are compared as factors
    ''' (1.0 for 100%) against the current combo value.
    ''' </summary>
    Private Sub ProcessZoom(ByVal zoomDirection As String)
        'Steps the zoom in or out to the next level in the zoom list.
        If ActiveDocument Is Nothing Then Return

        Dim zoomCounter As Integer
        Dim zoomDecimal As Decimal, zoomDisplayValue As Integer
        Dim newZoomValue As Decimal
        Dim zoomText As String = String.Empty
        ' A blank or unparsable combo text counts as 100%, a factor of 1.0.
        If ComboZoom.Text.Trim <> String.Empty Then
            zoomText = ComboZoom.Text.TrimEnd("%"c)
        Else
            zoomText = "100"
        End If

        If Not Integer.TryParse(zoomText, zoomDisplayValue) Then
            zoomDisplayValue = 100
        End If

        zoomDecimal = CDec(zoomDisplayValue * 0.01)

        Select Case zoomDirection
            Case "zoomin"
                ' Zoom in takes the first entry, in list order, larger than the current factor; if
                ' none is larger the loop runs out holding the last entry, so the zoom goes to
                ' that entry.
                For zoomCounter = 0 To m_zoomList.Items.Count - 1
                    newZoomValue = CDec(m_zoomList.Items(zoomCounter))
                    If newZoomValue > zoomDecimal Then
                        Exit For
                    End If
                Next
            Case "zoomout"
                ' Zoom out scans from the end and takes the first entry smaller than the current
                ' factor; if none is smaller it ends holding the first entry.
                For zoomCounter = m_zoomList.Items.Count - 1 To 0 Step -1
                    newZoomValue = CDec(m_zoomList.Items(zoomCounter))
                    If newZoomValue < zoomDecimal Then
                        Exit For
                    End If
                Next
        End Select

        ' newZoomValue stays 0 when the direction is neither "zoomin" nor "zoomout", so nothing
        ' changes in that case.
        If newZoomValue > 0.0D Then
            ApplicationSettings.Zoom = newZoomValue
            ActiveDocument.DrawAfterZoom(newZoomValue)
            ' The flag is raised only around the text write so ProcessZoom and ProcessZoomValue
            ' return at once instead of reapplying the zoom from the new text; for example a
            ' factor of 1.25 is shown as "125%".
            m_blockComboZoomEvent = True
            Dim zoomDisplay As Integer = Convert.ToInt32(newZoomValue * 100)
            ComboZoom.Text = zoomDisplay.ToString(CultureInfo.InvariantCulture) & "%"
            m_blockComboZoomEvent = False
            UpdateZoomButtons()
        End If
    End Sub

    ''' <summary>
    ''' Works in the opposite direction to ProcessZoom: the stored setting is the source, and the
    ''' combo text and the drawing are brought into line with it.
    ''' </summary>
    Private Sub SetZoom()
        'Sets the zoom by drawing the page (and objects) at the correct size.
        'Gets the latest value stored in the application settings.
        If ActiveDocument Is Nothing Then Return
        ' Same order as DocumentChanged: the tab count is checked before SelectedTab is read, and
        ' the start page is skipped because it has no pages to draw.
        If TabDocuments.TabPages.Count = 0 Then Exit Sub
        If TabDocuments.SelectedTab.Title = StartPageTitle Then Exit Sub
        If ActiveDocument.DocumentPages Is Nothing Then Exit Sub

        ' Convert.ToInt32 rounds the percentage to the nearest whole number, so 1.125 shows as
        ' "112%" (ties go to the even number).
        Dim currentZoom As Decimal = ApplicationSettings.Zoom
        Dim zoomDisplay As Integer = Convert.ToInt32(ApplicationSettings.Zoom * 100)
        ' Blocking the combo-driven zoom methods while the text is written keeps them from
        ' reparsing it and redrawing a second time.
        m_blockComboZoomEvent = True
        ComboZoom.Text = zoomDisplay.ToString(CultureInfo.InvariantCulture) & "%"
        m_blockComboZoomEvent = False
        ActiveDocument.DrawAfterZoom(currentZoom)
    End Sub

#End Region

#Region "Document Numbering Routines"

    ''' <summary>
    ''' Sets the check marks on the four numbering menu items to match the active document's
    ''' numbering setting.
    ''' </summary>
    Private Sub SetDocumentNumbering()
        If ActiveDocument Is Nothing Then Return
        'Toggles the radio button for the numbering type (None, Exercise Set, Exercise Set Letter, Document)
        If TabDocuments.TabPages.Count <= 0 OrElse TabDocuments.SelectedTab.Title = StartPageTitle Then Exit Sub
        ' The four items act as a radio group, so exactly one is checked.
        MenuFormatNumSysExerciseSetLetter.Checked = False
        ' The letter-only item is cleared before this Select and set only in its own case; the
        ' other cases clear their remaining items, so a known value leaves exactly one item
        ' checked.
        Select Case ActiveDocument.DocumentData.Properties.Numbering
            Case NumberingSystemEnumeration.None
                MenuFormatNumSysNone.Checked = True
                MenuFormatNumSysDocument.Checked = False
                MenuFormatNumSysExerciseSet.Checked = False
            Case NumberingSystemEnumeration.Document
                MenuFormatNumSysDocument.Checked = True
                MenuFormatNumSysExerciseSet.Checked = False
                MenuFormatNumSysNone.Checked = False
            Case NumberingSystemEnumeration.ExerciseSet
                MenuFormatNumSysExerciseSet.Checked = True
                MenuFormatNumSysDocument.Checked = False
                MenuFormatNumSysNone.Checked = False
            Case NumberingSystemEnumeration.ExerciseSetLetterOnly
                MenuFormatNumSysExerciseSetLetter.Checked = True
                MenuFormatNumSysExerciseSet.Checked = False
                MenuFormatNumSysDocument.Checked = False
                MenuFormatNumSysNone.Checked = False
        End Select
    End Sub
#End Region

#Region "Page Navigation & Delete"

    ''' <summary>
    ''' Shows a wait cursor while the document deletes its object, then refreshes undo/redo and page
    ''' navigation, since a deletion adds an undo step and can change the page count.
    ''' </summary>
    Private Sub DeleteItem()
        If ActiveDocument Is Nothing Then Return
        Cursor.Current = Cursors.WaitCursor
        ActiveDocument.DeleteObject()
        UpdateUndoButtons()
        UpdateMoveButtons()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each navigation method moves the document's page and then refreshes the page label and arrow
    ''' buttons, whose enabled state depends on the new index.
    ''' </summary>
    Private Sub GoToNextPage()
        Try
            If Not ActiveDocument Is Nothing Then
                ActiveDocument.MoveNextPage()
                UpdateMoveButtons()
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

    Private Sub GoToPreviousPage()
        Try
            If Not ActiveDocument Is Nothing Then
                ActiveDocument.MovePreviousPage()
                UpdateMoveButtons()
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

    Private Sub GoToFirstPage()
        Try
            If Not ActiveDocument Is Nothing Then
                ActiveDocument.MoveFirstPage()
                UpdateMoveButtons()
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

    Private Sub GoToLastPage()
        Try
            If Not ActiveDocument Is Nothing Then
                ActiveDocument.MoveLastPage()
                UpdateMoveButtons()
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

#End Region

#Region "Hiding Panels"


    ''' <summary>
    ''' Hiding swaps the items panel and its splitter for the collapsed strip; showing reverses the
    ''' swap.
    ''' </summary>
    Private Sub ButtonHideExerciseSets_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles ButtonHideExerciseSets.Click
        ShowHideExerciseSetsPanel(True)
    End Sub

    Private Sub ButtonShowExerciseSets_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles ButtonShowExerciseSets.Click
        ShowHideExerciseSetsPanel(False)
    End Sub

    Private Sub ShowHideExerciseSetsPanel(ByVal blnHide As Boolean)
        'Hides or shows the set panel
        Me.SuspendLayout()
        ' Exactly one of the full panel and the collapsed strip is visible at any time, and the
        ' splitter follows the full panel.
        If blnHide Then
            PanelItems.Visible = False
            Splitter1.Visible = False
            PanelDocumentItemsHiddenBase.Visible = True
        Else
            PanelItems.Visible = True
            Splitter1.Visible = True
            PanelDocumentItemsHiddenBase.Visible = False
        End If

        ' ResumeLayout applies the visibility changes made since SuspendLayout in a single layout
        ' pass.
        Me.ResumeLayout()
    End Sub

    Private Sub PanelDocumentItemsHidden_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles PanelDocumentItemsHidden.Paint
        ' Rotating the coordinate system 90 degrees clockwise makes the label run down the narrow
        ' strip; a point (x, y) lands at (-y, x), so (18, -17) draws 17 pixels from the left and
        ' 18 from the top.
        e.Graphics.RotateTransform(90.0F)
        ' A new font and brush are created on every paint and disposed right after drawing, so no
        ' GDI objects outlive the paint call.
        Dim myFont As New Font(PanelDocumentItemsHidden.Font, FontStyle.Regular)
        Dim myBrush As New SolidBrush(PanelDocumentItemsHidden.ForeColor)
        e.Graphics.DrawString(My.Resources.LabelExerciseSets, myFont, myBrush, 18.0F, -17.0F)
        myBrush.Dispose()
        myFont.Dispose()
    End Sub

#End Region

End Class
