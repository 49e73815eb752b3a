' Edits exercise-set and design-element properties through modal dialogs, rebuilds the document
' afterwards and works out exercise numbering. Each editor resolves the active section and then
' its active element, loads one property object into a dialog, and only on OK writes the result
' back before calling RefreshActiveElementAndBuild and then DoDocumentChanged. The three
' Refresh...AndBuild methods share one sequence: toggle the option controls from the section
' count, run SetDocumentNumberingWidth, refresh all, one or no elements, call BuildDocument and
' AddUndo, and step the Workspace progress bar by 2 before hiding it. SetDocumentNumbering gives
' each exercise its label, using NumberByRow or NumberByColumn, according to the document's
' numbering system and style. ShowDuplicatesWarning collects duplicate counts from the exercise
' sets into one warning box.
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.PropertyForms
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

Namespace MyDocument
Partial Public Class Document
    ''' <summary>
    ''' Returns without doing anything when there is no active section or no active element, or when
    ''' the element is not an exercise set. ElementType is checked before the cast, so the Try only
    ''' catches a runtime class that disagrees with the reported ElementType.
    ''' </summary>
    Private Sub EditInstructions()
        Dim activeElement As Element
        Dim activeExerciseSet As ExerciseSet

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        activeElement = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return

        If activeElement.ElementType <> ElementTypeEnumeration.ExerciseSet Then Return

        Try
            activeExerciseSet = CType(activeElement, ExerciseSet)
        Catch ex As InvalidCastException
            Return
        End Try
        If activeExerciseSet Is Nothing Then Return

        ' The dialog starts from the set's current Instructions. Any result other than OK leaves
        ' the set untouched, with no rebuild, no undo entry and no change notification.
        Dim dialog As New FormEditInstructions()
        dialog.LoadProperties(activeExerciseSet.Instructions)

        Dim result As DialogResult = dialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            activeExerciseSet.Instructions = dialog.UpdatedProperties()
            ' Rebuilding and AddUndo run before DoDocumentChanged, so the new instructions are
            ' already built and recorded in undo when the change is signalled.
            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same guard chain and OK-only write-back as EditInstructions, applied to the set's
    ''' Numbering. Its Direction later decides whether SetDocumentNumbering uses NumberByRow or
    ''' NumberByColumn for this set.
    ''' </summary>
    Private Sub EditNumbering()
        Dim activeElement As Element
        Dim activeExerciseSet As ExerciseSet

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        activeElement = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return

        If activeElement.ElementType <> ElementTypeEnumeration.ExerciseSet Then Return

        Try
            activeExerciseSet = CType(activeElement, ExerciseSet)
        Catch ex As InvalidCastException
            Return
        End Try
        If activeExerciseSet Is Nothing Then Return

        Dim dialog As New FormEditNumbering()
        dialog.LoadProperties(activeExerciseSet.Numbering)

        Dim result As DialogResult = dialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            activeExerciseSet.Numbering = dialog.UpdatedProperties()
            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same guard chain and OK-only write-back as EditInstructions, applied to the set's
    ''' AnswerBank.
    ''' </summary>
    Private Sub EditAnswerBank()
        Dim activeElement As Element
        Dim activeExerciseSet As ExerciseSet

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        activeElement = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return

        If activeElement.ElementType <> ElementTypeEnumeration.ExerciseSet Then Return

        Try
            activeExerciseSet = CType(activeElement, ExerciseSet)
        Catch ex As InvalidCastException
            Return
        End Try
        If activeExerciseSet Is Nothing Then Return

        Dim dialog As New FormEditAnswerBank()
        dialog.LoadProperties(activeExerciseSet.AnswerBank)

        Dim result As DialogResult = dialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            activeExerciseSet.AnswerBank = dialog.UpdatedProperties()
            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub


    ''' <summary>
    ''' Unlike the exercise-set editors, there is no ElementType check. Any active element whose
    ''' class converts to DesignElement is accepted, and any other class makes CType throw
    ''' InvalidCastException, which ends the method quietly. A Nothing element converts to Nothing
    ''' and is stopped by the check after the Try.
    ''' </summary>
    Private Sub EditBorder()
        Dim activeElement As DesignElement
        Dim dialog As FormEditBorder
        Dim result As System.Windows.Forms.DialogResult

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        Try
            activeElement = CType(activeSection.AcquireActiveDataElement(), DesignElement)
        Catch ex As InvalidCastException
            Return
        End Try
        If activeElement Is Nothing Then Return

        dialog = New FormEditBorder()

        dialog.LoadProperties(activeElement.Border)
        result = dialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            activeElement.Border = dialog.UpdatedProperties()
            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub

    ''' <summary>
    ''' The element edits itself: propertyId chooses what is edited, and the document is rebuilt and
    ''' marked changed only when EditItem returns True.
    ''' </summary>
    Private Sub EditElement(ByVal propertyId As PropertyIdEnumeration)
        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        Dim activeElement As Element = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Exit Sub

        If activeElement.EditItem(propertyId) Then
            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub


    ''' <summary>
    ''' The dialog edits two values at once. Appearance and ExercisesPerRow are both loaded into it,
    ''' and both are written back only on OK, before the single rebuild.
    ''' </summary>
    Private Sub EditAppearance()
        Dim activeElement As Element
        Dim activeExerciseSet As ExerciseSet

        Dim activeSection As Section = AcquireActiveDataSection()
        If activeSection Is Nothing Then Return

        activeElement = activeSection.AcquireActiveDataElement()
        If activeElement Is Nothing Then Return

        If activeElement.ElementType <> ElementTypeEnumeration.ExerciseSet Then Return

        Try
            activeExerciseSet = CType(activeElement, ExerciseSet)
        Catch ex As InvalidCastException
            Return
        End Try
        If activeExerciseSet Is Nothing Then Return

        Dim dialog As New FormEditAppearance()
        dialog.LoadProperties(activeExerciseSet.Appearance, activeExerciseSet.ExercisesPerRow)

        Dim result As DialogResult = dialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            activeExerciseSet.Appearance = dialog.UpdatedProperties()
            activeExerciseSet.ExercisesPerRow = dialog.AcquireExercisesPerRow()

            RefreshActiveElementAndBuild()
            DoDocumentChanged()
        End If
    End Sub

    ''' <summary>
    ''' Sets answer-line visibility on every exercise set in every section, not just the active one.
    ''' </summary>
    Public Sub ApplySetAnswerLines(ByVal visible As Boolean)
        Dim activeExerciseSet As ExerciseSet

        For Each section As Section In DocumentData.Sections
            For Each element As Element In section.DataElements
                If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    activeExerciseSet = CType(element, ExerciseSet)
                    activeExerciseSet.ApplySetAnswerLines(visible)
                End If
            Next
        Next

        ' Calls RefreshNoElementsAndBuild, so no element's Refresh runs; the document is still
        ' rebuilt and an undo entry added. The property grid is then refreshed so it shows the new
        ' value.
        RefreshNoElementsAndBuild()
        DocInterface.ElementPropertyGrid.Refresh()
    End Sub

    ''' <summary>
    ''' All three option controls are enabled when there is at least one section, and all three are
    ''' disabled when the count is zero.
    ''' </summary>
    Private Sub EnableElementOptionsButtons(ByVal sectionsCount As Integer)
        If sectionsCount > 0 Then
            DocInterface.ButtonSetOptionsCollapseAll.Enabled = True
            DocInterface.ButtonSetOptionsExpandAll.Enabled = True
            DocInterface.CheckBoxSaveOptions.Enabled = True
        Else
            DocInterface.ButtonSetOptionsCollapseAll.Enabled = False
            DocInterface.ButtonSetOptionsExpandAll.Enabled = False
            DocInterface.CheckBoxSaveOptions.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Refreshes every element in every section before building. SetDocumentNumberingWidth runs
    ''' first, so each set's heading letter and largest number are already updated when Refresh and
    ''' BuildDocument run.
    ''' </summary>
    Public Sub RefreshAllElementsAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        SetDocumentNumberingWidth()
        IncrementProgressBar(2)

        For Each section As Section In DocumentData.Sections
            For Each element As Element In section.DataElements
                element.Refresh()
            Next
        Next
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        ' The undo entry is taken after BuildDocument, and the progress bar is hidden last.
        AddUndo()
        HideProgressBar()
    End Sub


    ''' <summary>
    ''' Follows the same sequence as RefreshAllElementsAndBuild but refreshes only the active
    ''' element. With no active section or element it still rebuilds and records undo.
    ''' </summary>
    Public Sub RefreshActiveElementAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        SetDocumentNumberingWidth()
        Dim activeSection As Section = AcquireActiveDataSection()
        IncrementProgressBar(2)
        If activeSection Is Nothing = False Then
            Dim activeElement As Element = activeSection.AcquireActiveDataElement()
            If activeElement Is Nothing = False Then activeElement.Refresh()
        End If
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        AddUndo()
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Rebuilds and records undo without calling Refresh on any element; numbering widths are still
    ''' recalculated.
    ''' </summary>
    Public Sub RefreshNoElementsAndBuild()
        EnableElementOptionsButtons(DocumentData.Sections.Count)
        IncrementProgressBar(2)
        SetDocumentNumberingWidth()
        IncrementProgressBar(2)
        BuildDocument()
        IncrementProgressBar(2)
        AddUndo()
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Fills the bar to Maximum, hides it, and resets it to 0, so the next IncrementProgressBar
    ''' starts from an empty bar.
    ''' </summary>
    Public Shared Sub HideProgressBar()
        My.Forms.Workspace.prgBar.Value = My.Forms.Workspace.prgBar.Maximum
        My.Forms.Workspace.prgBar.Visible = False
        My.Forms.Workspace.prgBar.Value = 0
    End Sub

    ''' <summary>
    ''' Makes the bar visible on first use. A step that would reach or pass Maximum is skipped, so
    ''' Value stays below Maximum: with Maximum 5 and Value 4, an increment of 2 gives 6, which is
    ''' not below 5, so Value stays 4. Refreshing the StatusStrip repaints the bar during the long
    ''' synchronous rebuild.
    ''' </summary>
    Public Shared Sub IncrementProgressBar(ByVal increment As Integer)
        If My.Forms.Workspace.prgBar.Visible = False Then My.Forms.Workspace.prgBar.Visible = True
        If My.Forms.Workspace.prgBar.Value + increment < My.Forms.Workspace.prgBar.Maximum Then
            My.Forms.Workspace.prgBar.Value += increment
        End If
        My.Forms.Workspace.StatusStrip.Refresh()
    End Sub

    ''' <summary>
    ''' Does not number exercises. For each exercise set it sets the instruction heading letter and
    ''' passes SetMaxExerciseNumber the largest number string the set will show.
    ''' </summary>
    Private Sub SetDocumentNumberingWidth()
        Dim exerciseNumber As String = String.Empty
        Dim numberingLetter As String
        Dim activeExerciseSet As ExerciseSet
        Dim numberOfExercises As Integer

        ' The suffix follows the document's NumberingStyle. Circle adds three spaces instead of a
        ' punctuation mark, and any other style adds nothing.
        Select Case DocumentData.Properties.NumberingStyle
            Case NumberingStyle.Period
                numberingLetter = "."
            Case NumberingStyle.Parenthesis
                numberingLetter = ")"
            Case NumberingStyle.Circle
                numberingLetter = "   "
            Case Else
                numberingLetter = String.Empty
        End Select

        ' With no numbering, only the heading letters are cleared; SetMaxExerciseNumber is not
        ' called in this case.
        Select Case DocumentData.Properties.Numbering
            Case NumberingSystemEnumeration.None
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            activeExerciseSet.Instructions.NumberingLetter = String.Empty
                        End If
                    Next
                Next
            ' First pass totals the items of all sets; second pass gives every set that same
            ' maximum. For example, sets of 4 and 7 exercises with Period style both receive
            ' "11.".
            Case NumberingSystemEnumeration.Document
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            numberOfExercises += activeExerciseSet.Items.Count
                        End If
                    Next
                Next
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            activeExerciseSet.Instructions.NumberingLetter = String.Empty
                            exerciseNumber = numberOfExercises & numberingLetter
                            activeExerciseSet.SetMaxExerciseNumber(exerciseNumber)
                        End If
                    Next
                Next
            ' The letter counter is shared across all sections, so the third exercise set in the
            ' document gets GetLetterForNumber(3) followed by the style suffix.
            Case NumberingSystemEnumeration.ExerciseSet
                Dim letterForExerciseSet As Integer
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            letterForExerciseSet += 1
                            activeExerciseSet.Instructions.NumberingLetter = GetLetterForNumber(letterForExerciseSet) & numberingLetter
                            ' A set of 9 exercises with Period style receives "9.".
                            exerciseNumber = activeExerciseSet.Items.Count & numberingLetter
                            activeExerciseSet.SetMaxExerciseNumber(exerciseNumber)
                        End If
                    Next
                Next
            ' The heading letter is always followed by ". " whatever the style, and the maximum is
            ' fixed at "1".
            Case NumberingSystemEnumeration.ExerciseSetLetterOnly
                Dim letterForExerciseSet As Integer
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            letterForExerciseSet += 1
                            activeExerciseSet.Instructions.NumberingLetter = GetLetterForNumber(letterForExerciseSet) & ". "
                            activeExerciseSet.SetMaxExerciseNumber("1")
                        End If
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Assigns each exercise its visible label. Circle style uses no suffix and sets drawInCircle
    ''' instead, which is passed through to every SetExerciseNumber call.
    ''' </summary>
    Private Sub SetDocumentNumbering()
        Dim counter As Integer
        Dim exerciseNumber As String = String.Empty
        Dim exerciseNumberDecoration As String = String.Empty
        Dim drawInCircle As Boolean
        Select Case DocumentData.Properties.NumberingStyle
            Case NumberingStyle.Period
                exerciseNumberDecoration = "."
            Case NumberingStyle.Parenthesis
                exerciseNumberDecoration = ")"
            Case NumberingStyle.Circle
                exerciseNumberDecoration = String.Empty
                drawInCircle = True
            Case Else
                exerciseNumberDecoration = String.Empty
        End Select

        Dim counterForExerciseSets As Integer
        Dim activeElement As Element
        Dim activeExercise As Exercise
        Dim activeExerciseSet As ExerciseSet
        Select Case DocumentData.Properties.Numbering
            ' Every exercise gets an empty label with no circle.
            Case NumberingSystemEnumeration.None
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            For Each item As Item In activeExerciseSet.Items
                                activeExercise = CType(item, Exercise)
                                activeExercise.SetExerciseNumber(String.Empty, False)
                            Next
                            counterForExerciseSets += 1
                        End If
                    Next
                Next
            ' counter is carried from set to set and section to section, so numbering continues
            ' through the document. If the first set has 3 exercises, the next set starts at 4.
            Case NumberingSystemEnumeration.Document
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        activeElement = element
                        If activeElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(activeElement, ExerciseSet)
                            If activeExerciseSet.Numbering.Direction = NumberingDirectionEnumeration.ByRow Then
                                counter = NumberByRow(activeExerciseSet, counter, exerciseNumberDecoration, drawInCircle)
                            Else
                                counter = NumberByColumn(activeExerciseSet, counter, exerciseNumberDecoration, drawInCircle)
                            End If
                        End If
                    Next
                Next
            ' Each set restarts from 0, so its first exercise is numbered 1 regardless of the sets
            ' before it.
            Case NumberingSystemEnumeration.ExerciseSet
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        activeElement = element
                        If activeElement.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(activeElement, ExerciseSet)
                            If activeExerciseSet.Numbering.Direction = NumberingDirectionEnumeration.ByRow Then
                                counter = NumberByRow(activeExerciseSet, 0, exerciseNumberDecoration, drawInCircle)
                            Else
                                counter = NumberByColumn(activeExerciseSet, 0, exerciseNumberDecoration, drawInCircle)
                            End If
                        End If
                    Next
                Next
            ' Exercises are left unnumbered, as with None. The sets are told apart only by the
            ' heading letters set in SetDocumentNumberingWidth.
            Case NumberingSystemEnumeration.ExerciseSetLetterOnly
                For Each sect As Section In DocumentData.Sections
                    For Each element As Element In sect.DataElements
                        If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                            activeExerciseSet = CType(element, ExerciseSet)
                            For Each item As Item In activeExerciseSet.Items
                                activeExercise = CType(item, Exercise)
                                activeExercise.SetExerciseNumber(String.Empty, False)
                            Next
                            counterForExerciseSets += 1
                        End If
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Numbers the items in stored order, starting at counter + 1, and returns the last number used
    ''' so the caller can continue the sequence. An empty set returns counter unchanged.
    ''' </summary>
    Private Shared Function NumberByRow(ByVal exerciseSet As ExerciseSet, ByVal counter As Integer, ByVal decoration As String, ByVal drawInCircle As Boolean) As Integer
        Dim activeExercise As Exercise
        For Each item As Item In exerciseSet.Items
            activeExercise = CType(item, Exercise)
            counter += 1
            activeExercise.SetExerciseNumber(counter & decoration, drawInCircle)
        Next
        Return counter
    End Function

    ''' <summary>
    ''' Numbers the items column by column, reading the items as rows of MyExercisesPerRow, which is
    ''' expected to be positive. col counts steps down the current column and row is the column
    ''' offset. With 5 items and 2 per row, indices 0, 2, 4, 1, 3 get 1 to 5. The method returns the
    ''' last number used.
    ''' </summary>
    Private Shared Function NumberByColumn(ByVal exerciseSet As ExerciseSet, ByVal counter As Integer, ByVal decoration As String, ByVal drawInCircle As Boolean) As Integer
        Dim activeExercise As Exercise
        Dim col As Integer
        Dim exercisesPerRow As Integer = exerciseSet.MyExercisesPerRow
        Dim row As Integer
        Dim itemIndex As Integer
        For i As Integer = 0 To exerciseSet.Items.Count - 1
            counter += 1
            activeExercise = CType(exerciseSet.Items(itemIndex), Exercise)
            activeExercise.SetExerciseNumber(counter & decoration, drawInCircle)

            col += 1
            ' Moving down one layout row adds exercisesPerRow to the index. Once that index passes
            ' the last item, the walk restarts at the top of the next column.
            itemIndex = exercisesPerRow * col + row
            If itemIndex > exerciseSet.Items.Count - 1 Then
                col = 0
                row += 1
                itemIndex = exercisesPerRow * col + row
            End If
        Next
        Return counter
    End Function

    ''' <summary>
    ''' Reports each exercise set whose BlockMessages is False and whose ShowDuplicateWarning and
    ''' ShowDuplicates are both True. Clearing ShowDuplicates means a reported set is not listed
    ''' again until that flag is set once more.
    ''' </summary>
    Friend Sub ShowDuplicatesWarning()
        Dim message As String = String.Empty
        Dim detail As String = String.Empty
        Dim activeExerciseSet As ExerciseSet
        Dim eolMarker As String = vbCrLf
        ' The header line is built up front, but the box is shown only when at least one set added
        ' a "Key:  count" line to detail.
        message = My.Resources.MessageDuplicateExercises & eolMarker & eolMarker
        For i As Integer = 0 To DocumentData.Sections.Count - 1
            For Each element As Element In DocumentData.Sections(i).DataElements
                If element.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    activeExerciseSet = CType(element, ExerciseSet)
                    If activeExerciseSet.BlockMessages = False And _
                       activeExerciseSet.ShowDuplicateWarning = True And _
                       activeExerciseSet.ShowDuplicates = True Then
                        activeExerciseSet.ShowDuplicates = False
                        detail &= activeExerciseSet.Key & ":  " & activeExerciseSet.DuplicateCount & eolMarker
                    End If
                End If
            Next
        Next
        If detail <> String.Empty Then
            message &= detail
            MessageBox.Show(message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
        End If
    End Sub

End Class
End Namespace
