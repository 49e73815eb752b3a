Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math

''' <summary>
''' One subtraction exercise of BasicSubtractionRegrouping. It extends
''' BasicAdditionRegroupingExercise so that the set keeps the addition set's saving, editing and
''' cloning; the answer and the edit are those of BasicSubtractionExercise on the same numbers.
''' </summary>
Public Class BasicSubtractionRegroupingExercise
    Inherits BasicAdditionRegroupingExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = Enums.OperationsEnumeration.Subtraction
        Call New BasicSubtractionExercise(NumberGroup).CalculateSolution()
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim subtraction As New BasicSubtractionExercise(NumberGroup)
        ' The dialog is titled with this exercise's number.
        subtraction.ExerciseNumber = ExerciseNumber
        Return subtraction.Edit()
    End Function

End Class
