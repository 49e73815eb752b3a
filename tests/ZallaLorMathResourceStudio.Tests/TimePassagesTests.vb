Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.MyDocument

Public Class TimePassagesTests

    ''' <summary>
    ''' The clocks take their face from the exercise's value set when refreshed, so after a shuffle a
    ''' change of clock face must still reach the value sets the exercises show.
    ''' </summary>
    <Fact>
    Public Sub ClockFaceChangedAfterAShuffleReachesTheShownExercises()
        Dim document As New Document()
        document.AddSetElement("Time Passages", True)
        Dim exerciseSet As TimePassages = CType(document.DocumentData.Sections(0).DataElements(0), TimePassages)

        document.ShuffleSet()
        exerciseSet.ClockFace = TimePassagesClockFaceEnumerations.Minimal
        document.UpdateSet()

        Assert.NotEmpty(exerciseSet.Items)
        For Each exercise As TimePassagesExercise In exerciseSet.Items
            ' Minimal is face code 1.
            Assert.Equal(1, exercise.ValueSet.ClockFace)
        Next
    End Sub

End Class
