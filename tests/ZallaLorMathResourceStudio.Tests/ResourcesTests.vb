Imports System.Drawing
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Geometry
Imports ZallaLor.MathResourceStudio.Items

''' <summary>
''' My.Resources strings and the embedded metafiles, seen through the sets that use them.
''' </summary>
Public Class ResourcesTests

    ' Builds a set the way Document.AddSetElement does (the class its set reference names, then
    ' ExerciseSetGenerate), refreshes it and lays it out in a page-wide column.
    Private Shared Function CreateSet(listName As String) As ExerciseSet
        Dim reference As SetReference = New SetReferences().Items.First(Function(r) r.ListName = listName)
        Dim exerciseSet As ExerciseSet = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance("ZallaLor.MathResourceStudio." & reference.ClassName), ExerciseSet)
        exerciseSet.ExerciseSetGenerate()
        exerciseSet.Refresh()
        exerciseSet.AddToDisplayColumn(New DisplayColumn With {.Width = 750})
        Return exerciseSet
    End Function

    ' Draws every exercise, with the key, on a page-sized bitmap.
    Private Shared Sub DrawItems(exerciseSet As ExerciseSet)
        Using page As New Bitmap(850, 3000), g As Graphics = Graphics.FromImage(page), format As New StringFormat()
            For Each item As Item In exerciseSet.Items
                item.Draw(g, 0, 0, 1.0F, format, True)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub BasicAdditionDrawsThePlusSign()
        Dim exerciseSet As ExerciseSet = CreateSet("Basic Addition")

        Assert.NotEmpty(exerciseSet.Items)
        For Each exercise As BasicOperationsExercise In exerciseSet.Items
            Dim operand = exercise.Labels.First(Function(l) l.Key = "operand")
            Assert.Equal("+", operand.Text)
        Next
        DrawItems(exerciseSet)
    End Sub

    <Fact>
    Public Sub PolygonsSetFindsItsShapesAndLaysOut()
        Dim exerciseSet As ExerciseSet = CreateSet("Polygons")

        Assert.NotEmpty(exerciseSet.Items)
        For Each exercise As PolygonsExercise In exerciseSet.Items
            Assert.NotNull(exercise.Polygon.Image)
        Next
        DrawItems(exerciseSet)
    End Sub

    <Fact>
    Public Sub TellingTimeSetFindsItsClockFacesAndLaysOut()
        Dim exerciseSet As ExerciseSet = CreateSet("Telling Time")

        Assert.NotEmpty(exerciseSet.Items)
        For Each exercise As TellingTimeExercise In exerciseSet.Items
            Assert.NotNull(exercise.AnalogClock.ClockFaceImage)
        Next
        DrawItems(exerciseSet)
    End Sub

End Class
