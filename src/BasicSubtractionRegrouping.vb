Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Subtraction worksheet where each place from ones to thousands can force, forbid or ignore
''' regrouping. It draws the sums of BasicAdditionRegrouping backwards: Addend1 gives the
''' difference and Addend2 the subtrahend, and the minuend is their sum. A place regroups in the
''' subtraction exactly when it carries in that sum, so the Regrouping settings keep their meaning.
''' </summary>
Public Class BasicSubtractionRegrouping
    Inherits BasicAdditionRegrouping

    Public Sub New()
        MyBase.New()
        ElementName = "BasicSubtractionRegrouping"
        Name = "Basic Subtraction and Regrouping"
        Instructions.Text = My.Resources.InstructionsSubtraction
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryProperties As PropertyEnumerator = GetSecondaryProperties(propGrid)

        Addend2.GetProperties(propGrid, secondaryProperties, "Subtrahend")
        Addend1.GetProperties(propGrid, secondaryProperties, "Difference")
        Regrouping.GetProperties(propGrid, secondaryProperties, "Regrouping")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Draws unique addend pairs under the regrouping rules, then turns each into minuend and
    ''' subtrahend: 367 and 275 give 642 and 275.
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
            Dim exercise As New BasicSubtractionRegroupingExercise(NumberSet.Groups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

End Class
