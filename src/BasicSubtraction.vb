Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Subtraction worksheet built on the addition facts, so no difference is negative: Addend1 gives
''' the difference and Addend2 the subtrahend, and each group holds the minuend (their sum) and the
''' subtrahend. Saving, reading, editing and cloning are those of BasicAddition.
''' </summary>
Public Class BasicSubtraction
    Inherits BasicAddition

    Public Sub New()
        ElementName = "BasicSubtraction"
        Name = "Basic Subtraction"
        Instructions.Text = My.Resources.InstructionsSubtraction
    End Sub

    ''' <summary>
    ''' The sum limit of BasicAddition would limit the minuends; it is not offered here and stays
    ''' off unless saved options switch it on.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim specialCategoryEnumerator As PropertyEnumerator = GetSecondaryProperties(propGrid)

        Addend2.GetProperties(propGrid, specialCategoryEnumerator, "Subtrahend")
        Addend1.GetProperties(propGrid, specialCategoryEnumerator, "Difference")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Draws unique addend pairs, then turns each into minuend and subtrahend: 7 and 5 give 12 and
    ''' 5.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        MyBase.GenerateNewData()

        For Each group As NumberGroup In NumberSet.Groups
            group.Numbers(0).GeneratedValue += group.Numbers(1).GeneratedValue
        Next
    End Sub

    Public Overrides Sub CreateExercises()
        Items.Clear()
        For index As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New BasicSubtractionExercise(NumberSet.Groups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

End Class
