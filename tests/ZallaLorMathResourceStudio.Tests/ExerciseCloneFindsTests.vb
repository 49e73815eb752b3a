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
        Dim before As Integer = DirectCast(original.Items(0), TableExercise).MyValuesTable.Cells(1).Value
        DirectCast(copy.Items(0), TableExercise).MyValuesTable.Cells(1).Value = before + 1
        Assert.Equal(before, DirectCast(original.Items(0), TableExercise).MyValuesTable.Cells(1).Value)
    End Sub

    <Fact>
    Public Sub OrderingNumbers_EditingThePastedCopyLeavesTheOriginalNumbers()
        Dim original As OrderingNumbers = DirectCast(AddSet("Ordering Numbers"), OrderingNumbers)
        Dim copy As OrderingNumbers = DirectCast(original.Clone(), OrderingNumbers)
        Dim before As Integer = original.ValueSets(0).Numbers.Count
        copy.ValueSets(0).Numbers.Clear()
        copy.ValueSets(0).CalculateSolution()
        Assert.Equal(before, original.ValueSets(0).Numbers.Count)
        Assert.Equal(before, original.ValueSets(0).OrderedNumbers.Count)
    End Sub

End Class
