Imports ZallaLor.MathResourceStudio.Enums

''' <summary>
''' The Insert and Format commands: design elements, sections, the design gallery, fonts and
''' colours, answer lines, numbering, and the header and footer.
''' </summary>
Partial Friend Class Workspace
    Inherits Form

#Region "Insert Menu"

    ''' <summary>
    ''' The list names are the ones Document.AddDesignElement accepts. With no document open, a
    ''' new one is made for the element.
    ''' </summary>
    Private Sub InsertDesignElement(ByVal listName As String)
        AcquireActiveDocument().AddDesignElement(listName)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuInsertTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertTitle.Click, ToolStripDesignButtonTitle.Click
        InsertDesignElement("Title")
    End Sub

    Private Sub MenuInsertLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertLine.Click, ToolStripDesignButtonLine.Click
        InsertDesignElement("Divider Line")
    End Sub

    Private Sub MenuInsertText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertText.Click, ToolStripDesignButtonText.Click
        InsertDesignElement("Text Block")
    End Sub

    Private Sub MenuInsertLineSpace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertLineSpace.Click, tsbtnLineSpace.Click
        InsertDesignElement("Line Space")
    End Sub

    Private Sub MenuInsertNumberLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertNumberLine.Click, ToolStripDesignButtonNumberLine.Click
        InsertDesignElement("Number Line")
    End Sub

    Private Sub MenuInsertFractionLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertFractionLine.Click, ToolStripDesignButtonFractionLine.Click
        InsertDesignElement("Fraction Line")
    End Sub

    ''' <summary>
    ''' The custom text is a random entry of the custom text file.
    ''' </summary>
    Private Sub MenuInsertCustomText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertCustomText.Click, ToolStripDesignButtonCustomText.Click
        AcquireActiveDocument().AddCustomTextDesignElement()
        UpdateAfterEdit()
    End Sub

    ''' <summary>
    ''' The picture is chosen in the picture editor, the one that edits a picture later.
    ''' </summary>
    Private Sub MenuInsertPicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertPicture.Click, ToolStripDesignButtonPicture.Click
        Using pictureEditor As New Dialogs.FormPictureEditor
        If pictureEditor.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso pictureEditor.SelectedImage IsNot Nothing Then
            AcquireActiveDocument().AddPictureDesignElement(pictureEditor.SelectedImage)
            UpdateAfterEdit()
        End If
        End Using
    End Sub

    Private Sub MenuInsertSectionOneColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertSectionOneColumn.Click, OneColumnToolStripMenuItem.Click
        AcquireActiveDocument().AddSection(SectionTypeEnumeration.OneColumn)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuInsertSectionTwoColumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertSectionTwoColumns.Click, TwoColumnsToolStripMenuItem.Click
        AcquireActiveDocument().AddSection(SectionTypeEnumeration.TwoColumn)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuInsertSectionTwoColumnsAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertSectionTwoColumnsAuto.Click, TwoColumnsAutoFlowToolStripMenuItem.Click
        AcquireActiveDocument().AddSection(SectionTypeEnumeration.AutoColumn)
        UpdateAfterEdit()
    End Sub

    ''' <summary>
    ''' The chosen design object is inserted as a new section after the active one.
    ''' </summary>
    Private Sub MenuInsertDesignGallery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertDesignGallery.Click, ToolStripDesignButtonGallery.Click
        Using gallery As New FormDesignGallery
            If gallery.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso gallery.FilePath <> String.Empty Then
                AcquireActiveDocument().OpenDesignGroup(gallery.FilePath)
                UpdateAfterEdit()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Adds the active section to the design gallery. Like Cut and Copy, UpdateEditButtons enables
    ''' it only while the document has a section.
    ''' </summary>
    Private Sub MenuInsertAddSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuInsertAddSelection.Click
        AddDesignObjectToGallery()
    End Sub

    ''' <summary>
    ''' Saves the active section as a design object under a name the user gives. Also called from
    ''' the gallery's own Add Selection.
    ''' </summary>
    Public Sub AddDesignObjectToGallery()
        If ActiveDocument Is Nothing OrElse ActiveDocument.DocumentData.Sections.Count = 0 Then Return
        ActiveDocument.SaveDesignGroup()
    End Sub

#End Region

#Region "Format Menu"

    ''' <summary>
    ''' The new font goes to the kinds of text ticked in the dialog.
    ''' </summary>
    Private Sub MenuFormatFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatFont.Click
        If ActiveDocument Is Nothing Then Return
        Using fontForm As New FormFontFormat
            If fontForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK OrElse fontForm.NewFont Is Nothing Then Return
            Dim applyChangeTo As New Structures.ApplyFormatChange
            applyChangeTo.AnswerBanks = fontForm.CheckBoxAnswerBanks.Checked
            applyChangeTo.Exercises = fontForm.CheckBoxExercises.Checked
            applyChangeTo.Numbering = fontForm.CheckBoxNumbering.Checked
            applyChangeTo.Instructions = fontForm.CheckBoxInstructions.Checked
            applyChangeTo.TextBlocks = fontForm.CheckBoxTextBlocks.Checked
            applyChangeTo.Titles = fontForm.CheckBoxTitles.Checked
            applyChangeTo.Quotes = fontForm.CheckBoxQuotes.Checked
            Cursor.Current = Cursors.WaitCursor
            ActiveDocument.ApplyFontChange(applyChangeTo, fontForm.NewFont)
            UpdateAfterEdit()
            Cursor.Current = Cursors.Default
        End Using
    End Sub

    ''' <summary>
    ''' The colour goes to all text of the document.
    ''' </summary>
    Private Sub MenuFormatFontColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatFontColor.Click
        If ActiveDocument Is Nothing Then Return
        Dim newColor As Color
        If Not PickColor(Color.Black, newColor) Then Return
        Dim applyChangeTo As New Structures.ApplyFormatChange
        applyChangeTo.AnswerBanks = True
        applyChangeTo.Exercises = True
        applyChangeTo.Numbering = True
        applyChangeTo.Instructions = True
        applyChangeTo.TextBlocks = True
        applyChangeTo.Titles = True
        applyChangeTo.Quotes = True
        ActiveDocument.ApplyFontColorChange(applyChangeTo, newColor)
        UpdateAfterEdit()
    End Sub

    Private Sub MenuFormatAnswerColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatAnswerColor.Click
        If ActiveDocument Is Nothing Then Return
        Dim newColor As Color
        If Not PickColor(ActiveDocument.DocumentData.Properties.MyKeyColor, newColor) Then Return
        ActiveDocument.DocumentData.Properties.MyKeyColor = newColor
        ActiveDocument.ApplyKeyColorChange(newColor)
        UpdateAfterEdit()
    End Sub

    ''' <summary>
    ''' The colour dialog with the program's shared custom colours, as the options pane uses it.
    ''' Returns False when cancelled.
    ''' </summary>
    Private Function PickColor(ByVal startColor As Color, ByRef pickedColor As Color) As Boolean
        Using colorPicker As New ColorDialog
            colorPicker.CustomColors = GlobalSettings.CustomColors
            colorPicker.Color = startColor
            If colorPicker.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return False
            GlobalSettings.CustomColors = colorPicker.CustomColors
            pickedColor = colorPicker.Color
            Return True
        End Using
    End Function

    Private Sub MenuFormatAnswerLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatAnswerLines.Click
        If ActiveDocument Is Nothing Then Return
        Using answerLinesForm As New FormAnswerLines
            If answerLinesForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
            ActiveDocument.ApplySetAnswerLines(answerLinesForm.ShowAnswerLines)
            UpdateAfterEdit()
        End Using
    End Sub

    Private Sub MenuFormatNumSysNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatNumSysNone.Click
        SetNumberingSystem(NumberingSystemEnumeration.None)
    End Sub

    Private Sub MenuFormatNumSysDocument_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatNumSysDocument.Click
        SetNumberingSystem(NumberingSystemEnumeration.Document)
    End Sub

    Private Sub MenuFormatNumSysExerciseSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatNumSysExerciseSet.Click
        SetNumberingSystem(NumberingSystemEnumeration.ExerciseSet)
    End Sub

    Private Sub MenuFormatNumSysExerciseSetLetter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatNumSysExerciseSetLetter.Click
        SetNumberingSystem(NumberingSystemEnumeration.ExerciseSetLetterOnly)
    End Sub

    Private Sub PeriodToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeriodToolStripMenuItem.Click
        SetNumberingStyle(Enums.NumberingStyle.Period)
    End Sub

    Private Sub ParenthesisToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParenthesisToolStripMenuItem.Click
        SetNumberingStyle(Enums.NumberingStyle.Parenthesis)
    End Sub

    Private Sub CircleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CircleToolStripMenuItem.Click
        SetNumberingStyle(Enums.NumberingStyle.Circle)
    End Sub

    ''' <summary>
    ''' The document is built again, which numbers the exercises; SetDocumentNumbering then leaves
    ''' only the chosen item checked.
    ''' </summary>
    Private Sub SetNumberingSystem(ByVal numbering As NumberingSystemEnumeration)
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.DocumentData.Properties.Numbering = numbering
        ActiveDocument.RefreshAllElementsAndBuild()
        SetDocumentNumbering()
        UpdateAfterEdit()
    End Sub

    Private Sub SetNumberingStyle(ByVal style As Enums.NumberingStyle)
        If ActiveDocument Is Nothing Then Return
        ActiveDocument.DocumentData.Properties.NumberingStyle = style
        ActiveDocument.RefreshAllElementsAndBuild()
        SetNumberingStyleChecks()
        UpdateAfterEdit()
    End Sub

    ''' <summary>
    ''' The three style items act as a radio group for the active document.
    ''' </summary>
    Private Sub SetNumberingStyleChecks()
        If ActiveDocument Is Nothing Then Return
        Dim style As Enums.NumberingStyle = ActiveDocument.DocumentData.Properties.NumberingStyle
        PeriodToolStripMenuItem.Checked = (style = Enums.NumberingStyle.Period)
        ParenthesisToolStripMenuItem.Checked = (style = Enums.NumberingStyle.Parenthesis)
        CircleToolStripMenuItem.Checked = (style = Enums.NumberingStyle.Circle)
    End Sub

    Private Sub MenuFormatHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatHeader.Click, ButtonFormatHeader.Click
        OpenHeaderFooterDialog(True)
    End Sub

    Private Sub MenuFormatFooter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormatFooter.Click, ButtonFormatFooter.Click
        OpenHeaderFooterDialog(False)
    End Sub

    ''' <summary>
    ''' Edits a copy of the header (True) or footer (False) properties of the active document; OK
    ''' puts the copy in their place and builds the pages again. Also called on a double-click in
    ''' the header or footer band of a page.
    ''' </summary>
    Public Sub OpenHeaderFooterDialog(ByVal isHeader As Boolean)
        If ActiveDocument Is Nothing Then Return
        Dim properties As MyDocumentProperties = ActiveDocument.DocumentData.Properties
        Using headerFooterForm As New FormHeaderFooter
            If isHeader Then
                headerFooterForm.HeaderProperties = DirectCast(properties.Header.Clone(), MyDocument.MyHeaderProperties)
            Else
                headerFooterForm.FooterProperties = DirectCast(properties.Footer.Clone(), MyDocument.MyFooterProperties)
            End If
            If headerFooterForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
            If isHeader Then
                properties.Header = headerFooterForm.HeaderProperties
            Else
                properties.Footer = headerFooterForm.FooterProperties
            End If
        End Using
        ActiveDocument.RefreshNoElementsAndBuild()
        UpdateAfterEdit()
    End Sub

#End Region

End Class
