Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.MyDocument

Public Class MeasureTests

    ''' <summary>
    ''' With No Remainders, small to large and only inches chosen, each inch is converted to
    ''' itself, so every answer is the drawn number of inches, never zero.
    ''' </summary>
    <Fact>
    Public Sub NoRemaindersWithOneUnitKeepsTheDrawnValues()
        Dim document As New Document()
        document.AddSetElement("US Weights and Measures", True)
        Dim usMeasure As USMeasure = CType(document.DocumentData.Sections(0).DataElements(0), USMeasure)
        usMeasure.RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders
        usMeasure.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge
        For Each unit As MeasuresUnit In usMeasure.Measures.First(Function(c) c.Name = "Linear").Units
            unit.Checked = (unit.Abbreviation = "in")
        Next
        usMeasure.ExerciseSetGenerate()

        Assert.Equal(usMeasure.NumberOfExercises, usMeasure.Items.Count)
        For Each exercise As USMeasureExercise In usMeasure.Items
            Dim values As USMeasureValueSet = exercise.ValueSet
            Assert.Equal("in", values.ConvertedUnit.Abbreviation)
            Assert.InRange(values.OriginalUnit.Value, usMeasure.RangeLow, usMeasure.RangeHigh)
            Assert.Equal(values.OriginalUnit.Value & " in", exercise.AcquireFormattedSolution())
        Next
    End Sub

End Class
