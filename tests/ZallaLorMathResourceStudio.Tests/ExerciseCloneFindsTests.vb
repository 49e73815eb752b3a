Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyDocument

''' <summary>
''' A set is copied and pasted (cloned) and an exercise of the copy is then edited in place, as
''' its editor does; the original set must keep its values.
''' </summary>
Public Class ExerciseCloneFindsTests

    Private Shared Function AddSet(ByVal listName As String) As ExerciseSet
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement(listName, True)
        ' The set is the active element after AddSetElement, so it is returned from the active
        ' section.
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)
    End Function

    <Theory>
    <InlineData("Counting Table")>
    <InlineData("Table Drill Addition")>
    <InlineData("Table Drill Subtraction")>
    <InlineData("Table Drill Multiplication")>
    <InlineData("Table Drill Division")>
    Public Sub TableExercise_EditingThePastedCopyLeavesTheOriginalTable(ByVal listName As String)
        Dim original As ExerciseSet = AddSet(listName)
        Dim copy As ExerciseSet = DirectCast(original.Clone(), ExerciseSet)
        ' The second cell's value is read from the original before the copy is changed.
        Dim before As Integer = DirectCast(original.Items(0), TableExercise).MyValuesTable.Cells(1).Value
        DirectCast(copy.Items(0), TableExercise).MyValuesTable.Cells(1).Value = before + 1
        Assert.Equal(before, DirectCast(original.Items(0), TableExercise).MyValuesTable.Cells(1).Value)
    End Sub

    <Fact>
    Public Sub OrderingNumbers_EditingThePastedCopyChangesOnlyTheCopysSavedNumbers()
        Dim original As OrderingNumbers = DirectCast(AddSet("Ordering Numbers"), OrderingNumbers)
        Dim copy As OrderingNumbers = DirectCast(original.Clone(), OrderingNumbers)
        ' ToList copies the numbers, so the later comparison is against values taken before the
        ' edit.
        Dim before As List(Of Decimal) = original.ValueSets(0).Numbers.ToList()
        ' The user types 7 in every box and presses OK.
        Dim okWithSeven As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler okWithSeven.Tick, Sub()
                                         For Each editor As OrderingNumbersEditor In Application.OpenForms.OfType(Of OrderingNumbersEditor)().Where(Function(f) f.Visible).ToList()
                                             ' Only enabled boxes are filled, so the count of 7s
                                             ' matches the numbers the exercise holds.
                                             For Each box As TextBox In {editor.TextBox1, editor.TextBox2, editor.TextBox3, editor.TextBox4, editor.TextBox5, editor.TextBox6}.Where(Function(b) b.Enabled)
                                                 box.Text = "7"
                                             Next
                                             ' Setting DialogResult on a modal form closes it, and
                                             ' EditItem then sees OK.
                                             editor.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
        okWithSeven.Start()
        Try
            Assert.True(copy.EditItem(copy.Items(0)))
        Finally
            ' The timer is stopped in Finally, so it cannot act on editors opened later.
            okWithSeven.Stop()
        End Try
        Assert.Equal(Enumerable.Repeat(7D, before.Count), copy.ValueSets(0).Numbers.ToList())
        Assert.Equal(before, original.ValueSets(0).Numbers.ToList())
    End Sub

    <Theory>
    <InlineData("Metric Weights and Measures")>
    <InlineData("US Weights and Measures")>
    Public Sub Measure_EditingThePastedCopyChangesOnlyTheCopysSavedValue(ByVal listName As String)
        Dim original As ExerciseSet = AddSet(listName)
        Dim copy As ExerciseSet = DirectCast(original.Clone(), ExerciseSet)
        ' The lambda takes Object and reaches ValueSets late-bound, so the same code reads both
        ' the metric and the US set.
        Dim savedValue = Function(measureSet As Object) CDec(measureSet.ValueSets(0).OriginalUnit.Value)
        Dim before As Decimal = savedValue(original)
        ' The user types 12345 in the editor and presses OK.
        Dim okWith12345 As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler okWith12345.Tick, Sub()
                                         ' Both editor types are handled and each holds a box
                                         ' named TextBox1, found through nested controls.
                                         For Each editor As Form In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Visible AndAlso (TypeOf f Is MetricMeasureEditor OrElse TypeOf f Is USMeasureEditor)).ToList()
                                             editor.Controls.Find("TextBox1", True)(0).Text = "12345"
                                             editor.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
        okWith12345.Start()
        Try
            Assert.True(copy.EditItem(copy.Items(0)))
        Finally
            okWith12345.Stop()
        End Try
        Assert.Equal(12345D, savedValue(copy))
        ' The copy holds 12345 while the original keeps its value, showing that the saved value is
        ' not shared.
        Assert.Equal(before, savedValue(original))
    End Sub

End Class
