Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.AdvancedOps
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Dialogs
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.PropertyForms

''' <summary>
''' The set-option dialogs, the spelling check and the patterns editor, shown modally as the
''' program shows them, with the user's part played once they are on screen.
''' </summary>
Public Class DialogsTests

    ''' <summary>
    ''' Shows the dialog with ShowDialog and runs the user's edits once it is on screen.
    ''' </summary>
    Private Shared Function ShowAndEdit(ByVal dialog As Form, ByVal edit As Action) As DialogResult
        ' The Shown handler fires once the form is on screen, and BeginInvoke queues the edit onto
        ' the message loop that ShowDialog runs, so the edit executes inside the modal loop after
        ' the Shown handlers return.
        AddHandler dialog.Shown, Sub() dialog.BeginInvoke(edit)
        ' ShowDialog blocks until the edit presses a button that closes the dialog, then returns
        ' that button's DialogResult; an edit that closes nothing would leave the call waiting.
        Return dialog.ShowDialog()
    End Function

    ''' <summary>
    ''' While a modal loop runs, acts on each visible form of type T, and closes any other
    ''' visible form (message boxes) after the dialog.
    ''' </summary>
    Private Shared Function StartUser(Of T As Form)(ByVal act As Action(Of T)) As System.Windows.Forms.Timer
        ' A Windows Forms timer ticks on the UI thread, so its handler runs inside whatever modal
        ' loop is pumping messages at the time. The caller owns the returned timer and ends it by
        ' disposing it, as the tests do with Using.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' ToList takes a snapshot first, because closing a form while
                                   ' enumerating Application.OpenForms would change the collection
                                   ' under the loop. Forms not yet visible are left alone until a
                                   ' later tick.
                                   For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                       ' A T that is still visible on the next tick gets act
                                       ' again, so act must close its dialog or cope with running
                                       ' repeatedly.
                                       If TypeOf form Is T Then act(DirectCast(form, T)) Else form.Close()
                                   Next
                               End Sub
        ' The timer starts before it is returned, so it is already ticking when the caller enters
        ' the modal call it is meant to drive.
        timer.Start()
        Return timer
    End Function

    <Fact>
    Public Sub PropertyForms_ReturnThePropertiesTheyWereGiven_ChangedAsEdited()
        ' The original text is set so that a later check can show the instructions object itself
        ' is not changed by the edit.
        Dim instructions As New SetInstructions With {.Text = "Find the sum."}
        Dim instructionsForm As New FormEditInstructions()
        ' LoadProperties must come before showing, so the controls start from the given values.
        instructionsForm.LoadProperties(instructions)
        Assert.Equal(DialogResult.OK, ShowAndEdit(instructionsForm, Sub()
                                                                        instructionsForm.TextBoxText.Text = "Find the difference."
                                                                        instructionsForm.NumericUpDownSpacing.Value = 20
                                                                        instructionsForm.ButtonOk.PerformClick()
                                                                    End Sub))
        ' The returned object holds the edited text and spacing, but the font is the same instance
        ' as the given one while the given Text is unchanged: the form returns a separate object
        ' that shares untouched references.
        Dim editedInstructions As SetInstructions = instructionsForm.UpdatedProperties()
        Assert.Equal("Find the difference.", editedInstructions.Text)
        Assert.Equal(20, editedInstructions.Spacing)
        Assert.Same(instructions.MyFont, editedInstructions.MyFont)
        Assert.Equal("Find the sum.", instructions.Text)

        Dim numberingForm As New FormEditNumbering()
        numberingForm.LoadProperties(New NumberingProperties())
        ShowAndEdit(numberingForm, Sub()
                                       numberingForm.RadioButtonByColumn.Checked = True
                                       numberingForm.ButtonOk.PerformClick()
                                   End Sub)
        ' Only the direction is read back; the dialog result of this edit is not checked.
        Assert.Equal(NumberingDirectionEnumeration.ByColumn, numberingForm.UpdatedProperties().Direction)

        Dim answerBank As New AnswerBank()
        Dim answerBankForm As New FormEditAnswerBank()
        answerBankForm.LoadProperties(answerBank)
        ShowAndEdit(answerBankForm, Sub()
                                        answerBankForm.CheckBoxVisible.Checked = True
                                        ' Columns and numbering are chosen by their string items,
                                        ' and the edited bank stores them as those same strings.
                                        answerBankForm.ComboBoxColumns.SelectedItem = "3"
                                        answerBankForm.ComboBoxNumbering.SelectedItem = "Numeric"
                                        answerBankForm.NumericUpDownPaddingLeft.Value = 9
                                        answerBankForm.ButtonOk.PerformClick()
                                    End Sub)
        Dim editedAnswerBank As AnswerBank = answerBankForm.UpdatedProperties()
        Assert.True(editedAnswerBank.Visible)
        Assert.Equal({"3", "Numeric"}, {editedAnswerBank.Columns, editedAnswerBank.Numbering})
        Assert.Equal(9, editedAnswerBank.Padding.Left)
        ' The bank on the page keeps its padding until the caller assigns the edited bank.
        Assert.Equal(5, answerBank.Padding.Left)

        Dim appearance As New AppearanceProperties()
        Dim appearanceForm As New FormEditAppearance()
        ' The second argument sets the exercises-per-row choice, which is read back through
        ' AcquireExercisesPerRow rather than from the properties.
        appearanceForm.LoadProperties(appearance, "Auto")
        ShowAndEdit(appearanceForm, Sub()
                                        appearanceForm.ComboBoxExercisesPerRow.SelectedItem = "4"
                                        appearanceForm.NumericUpDownRowSpacing.Value = 40
                                        appearanceForm.NumericUpDownPaddingTop.Value = 7
                                        appearanceForm.ButtonOk.PerformClick()
                                    End Sub)
        Assert.Equal("4", appearanceForm.AcquireExercisesPerRow())
        Assert.Equal(40, appearanceForm.UpdatedProperties().RowSpacing)
        Assert.Equal(7, appearanceForm.UpdatedProperties().Padding.Top)
        ' The given appearance keeps a top padding of 0 while the edited one has 7.
        Assert.Equal(0, appearance.Padding.Top)

        ' Cancel returns the border as it was given.
        Dim borderForm As New FormEditBorder()
        borderForm.LoadProperties(New BorderProperties With {.LineWidth = 1})
        ' Cancel closes the dialog with DialogResult.Cancel even though the width box was changed
        ' to 3.
        Assert.Equal(DialogResult.Cancel, ShowAndEdit(borderForm, Sub()
                                                                      borderForm.NumericUpDownWidth.Value = 3
                                                                      borderForm.ButtonCancel.PerformClick()
                                                                  End Sub))
        ' After Cancel, UpdatedProperties gives the loaded width of 1 and not the 3 typed into the
        ' box.
        Assert.Equal(1, borderForm.UpdatedProperties().LineWidth)
        ' A fresh form is used for the OK case, so nothing carries over from the cancelled one.
        Dim borderFormOk As New FormEditBorder()
        borderFormOk.LoadProperties(New BorderProperties With {.LineWidth = 1})
        ShowAndEdit(borderFormOk, Sub()
                                      borderFormOk.CheckBoxLeft.Checked = False
                                      borderFormOk.NumericUpDownWidth.Value = 3
                                      borderFormOk.ButtonOk.PerformClick()
                                  End Sub)
        Assert.False(borderFormOk.UpdatedProperties().Left)
        Assert.Equal(3, borderFormOk.UpdatedProperties().LineWidth)
    End Sub

    <Fact>
    Public Sub SpellCheck_ChangesRecieveToReceive_ThenFindsNothing()
        ' The dictionary is chosen before SetupSpellchecker, which must run before SpellCheckGrid.
        ApplicationSettings.Dictionary = "English (U.S.)"
        ' The grid is never shown; SpellCheckGrid works on its cells directly.
        Dim grid As New DataGridView()
        grid.Columns.Add("Items", "Items")
        grid.Rows.Add("What has keys but can't open locks?")
        grid.Rows.Add("I recieve it every day.")
        Dim spellCheck As New FSpellCheck()
        spellCheck.SetupSpellchecker()

        ' The user accepts the first suggestion for each word shown.
        Dim wordsShown As New List(Of String)
        Using user As System.Windows.Forms.Timer = StartUser(Of FSpellCheck)(Sub(dialog)
                                                                                ' The text selected in the dialog's box is the word
                                                                                ' it flagged, and Change replaces it with the first
                                                                                ' suggestion.
                                                                                wordsShown.Add(dialog.TextBoxNotInDictionary.SelectedText)
                                                                                dialog.ButtonChange.PerformClick()
                                                                            End Sub)
            ' SpellCheckGrid returns the same grid it was given, with the cell changed in place.
            Assert.Same(grid, spellCheck.SpellCheckGrid(grid))
            Assert.Equal({"recieve"}, wordsShown)
            Assert.Equal("I receive it every day.", grid.Rows(1).Cells(0).Value)

            ' A second pass over the corrected grid shows no dialog, so act never runs and the
            ' count stays at 1.
            spellCheck.SpellCheckGrid(grid)
            Assert.Equal(1, wordsShown.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PatternsEditor_AddedPatternIsUsedByTheNextGeneration()
        ' A unique temporary file, set as the patterns file path, keeps this test's patterns apart
        ' from any other run.
        Dim patternsFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "patterns-" & Guid.NewGuid().ToString("N") & ".xml")
        ApplicationSettings.MultipleOpsPatternsFilePath = patternsFile
        Try
            Dim multipleOperations As New MultipleOperations With {.BlockMessages = True}
            ' The user unticks every pattern, adds one and presses OK.
            Using user As System.Windows.Forms.Timer = StartUser(Of PatternsEditor)(Sub(editor)
                                                                                       ' Setting each row's first cell to False unticks
                                                                                       ' that pattern.
                                                                                       For Each row As DataGridViewRow In editor.DataGridViewPatterns.Rows
                                                                                           row.Cells(0).Value = False
                                                                                       Next
                                                                                       editor.TextBoxPattern.Text = "n * n * n * n"
                                                                                       editor.ButtonAdd.PerformClick()
                                                                                       editor.ButtonOk.PerformClick()
                                                                                   End Sub)
                ' EditItem opens the patterns editor for this element id and returns True once it
                ' is accepted.
                Assert.True(multipleOperations.EditItem(PropertyIdEnumeration.ButtonEditElement))
            End Using
            ' NotEmpty is needed because Assert.All passes on an empty list.
            Assert.NotEmpty(multipleOperations.Expressions)
            Assert.All(multipleOperations.Expressions, Sub(expression) Assert.Equal("n * n * n * n", expression.Pattern))

            ' The patterns file holds the new list, so a new set generates from it as well.
            Dim nextSet As New MultipleOperations With {.BlockMessages = True}
            ' A new set generates from the patterns file, so this shows that the editor's OK wrote
            ' the file and did not only change the first set.
            nextSet.ExerciseSetGenerate()
            Assert.NotEmpty(nextSet.Expressions)
            Assert.All(nextSet.Expressions, Sub(expression) Assert.Equal("n * n * n * n", expression.Pattern))
        Finally
            ' The setting is cleared and the file deleted even if an assert fails; File.Delete
            ' does not throw when the file is absent.
            ApplicationSettings.MultipleOpsPatternsFilePath = String.Empty
            IO.File.Delete(patternsFile)
        End Try
    End Sub

    <Fact>
    Public Sub MultipleAddendsEditor_AcceptsAnUnchangedExercise()
        Dim document As New Document()
        ' AddSetElement with True puts a generated set first in the first section, so index 0 of
        ' each list reaches it.
        document.AddSetElement("Multiple Addends", True)
        Dim exerciseSet As MultipleAddends = CType(document.DocumentData.Sections(0).DataElements(0), MultipleAddends)
        Dim exercise As MultipleAddendsExercise = CType(exerciseSet.Items(0), MultipleAddendsExercise)
        ' The sum is taken before editing, to show that accepting an unchanged exercise keeps it.
        Dim sum As Decimal = exercise.NumberGroup.Solution.DecimalValue
        ' The user presses OK at once, outside the timer's tick so a message box can show; were
        ' the editor still open after that, Cancel closes it.
        Dim okPressed As Boolean
        Using user As System.Windows.Forms.Timer = StartUser(Of MultipleAddendsEditor)(Sub(editor)
                                                                                          ' The first tick queues OK; okPressed then makes any
                                                                                          ' later tick press Cancel, while StartUser closes
                                                                                          ' any other visible form.
                                                                                          If okPressed Then editor.ButtonCancel.PerformClick() Else editor.BeginInvoke(New MethodInvoker(AddressOf editor.ButtonOk.PerformClick))
                                                                                          okPressed = True
                                                                                      End Sub)
            ' True means the editor was accepted through OK rather than closed by the Cancel
            ' fallback.
            Assert.True(exerciseSet.EditItem(exercise))
        End Using
        Assert.Equal(sum, exercise.NumberGroup.Solution.DecimalValue)
    End Sub

    <Fact>
    Public Sub TextBlock_GivenTwoLinesInTheTextEditor_ShowsBothLines()
        Dim document As New Document()
        document.AddDesignElement("Text Block")
        Dim textBlock As TextElement = CType(document.DocumentData.Sections(0).DataElements(0), TextElement)
        ' Mono's text box ends each line with a bare line feed.
        Using user As System.Windows.Forms.Timer = StartUser(Of FormTextEditor)(Sub(editor)
                                                                                   ' The two lines are joined by vbLf alone, so the
                                                                                   ' layout must split on a bare line feed and not only
                                                                                   ' on CR LF.
                                                                                   editor.TextBoxText.Text = "Show your working." & vbLf & "Each correct answer scores 2 points."
                                                                                   editor.ButtonOk.PerformClick()
                                                                               End Sub)
            Assert.True(textBlock.EditItem(PropertyIdEnumeration.ButtonEditElement))
        End Using
        Dim column As New DisplayColumn With {.Width = 750}
        ' AddToDisplayColumn lays the block out as rows, and the text of each row's first item is
        ' read back.
        textBlock.AddToDisplayColumn(column)
        Dim lines As List(Of String) = column.Elements(0).Rows.Cast(Of DisplayRow)().Select(Function(row) CType(row.MyItems(0), Items.TextLineItem).Text).ToList()
        Assert.Equal({"Show your working.", "Each correct answer scores 2 points."}, lines)
    End Sub

    <Theory>
    <InlineData("Fractions Division", "txtDen2", "00")>
    <InlineData("Fractions Multiplication", "txtDen1", "00")>
    <InlineData("Simplifying Fractions", "txtDen1", "00")>
    <InlineData("Fractions and Decimals", "txtDen1", "00")>
    <InlineData("Comparing Fractions", "txtDen2", "00")>
    <InlineData("Equivalent Fractions", "txtDen1", "00")>
    <InlineData("Mixed Operations with Fractions", "txtDen1", "00")>
    <InlineData("Multiplication with Whole Numbers", "txtDen", "00")>
    <InlineData("Division with Whole Numbers", "txtDen", "00")>
    <InlineData("Division with Whole Numbers", "txtWhl", "12345678901")>
    <InlineData("Fractions Division", "txtWhl1", "12345678901")>
    Public Sub FractionEditors_RefuseAZeroDenominatorOrAnOversizedNumber(ByVal listName As String, ByVal boxName As String, ByVal typed As String)
        ' Each case names a list, a text box in its editor, and the text typed: "00" for a
        ' denominator, or an eleven-digit number for a whole-number box.
        Dim document As New Document()
        document.AddSetElement(listName, True)
        Dim exerciseSet As ExerciseSet = CType(document.DocumentData.Sections(0).DataElements(0), ExerciseSet)
        Dim exercise As Items.Exercise = CType(exerciseSet.Items(0), Items.Exercise)
        ' The formatted answer is taken first, so the end can show that the refused edit changed
        ' nothing.
        Dim answer As String = exercise.AcquireFormattedSolution()
        ' The user types the text and presses OK; the editor stays open with a message, which is
        ' closed, and the user then presses Cancel.
        Dim okPressed As Boolean
        ' StartUser is not used here because the editor's type differs by case; the editor is
        ' recognised by holding the named box.
        Using user As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler user.Tick, Sub()
                                      For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                          ' Find with True searches nested controls too, so the
                                          ' box is found whatever panel holds it.
                                          Dim boxes As Control() = form.Controls.Find(boxName, True)
                                          If boxes.Length = 0 Then
                                              ' A visible form without the box, such as the
                                              ' refusal message, is closed.
                                              form.Close()
                                          ElseIf okPressed Then
                                              ' Once OK has been pressed and the editor is still
                                              ' open, Cancel ends it.
                                              DirectCast(form.Controls.Find("ButtonCancel", True)(0), Button).PerformClick()
                                          Else
                                              boxes(0).Text = typed
                                              ' OK is queued rather than clicked here, so a
                                              ' message it shows runs outside this tick and the
                                              ' next tick can close it.
                                              form.BeginInvoke(New MethodInvoker(AddressOf DirectCast(form.Controls.Find("ButtonOk", True)(0), Button).PerformClick))
                                              okPressed = True
                                          End If
                                      Next
                                  End Sub
            user.Start()
            ' EditItem returns False because the editor ended with Cancel.
            Assert.False(exerciseSet.EditItem(exercise))
        End Using
        ' okPressed shows the editor did appear and the text was typed, so the False above is not
        ' because no editor opened.
        Assert.True(okPressed)
        Assert.Equal(answer, exercise.AcquireFormattedSolution())
    End Sub

End Class
