Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Division worksheet built on the multiplication facts, so every quotient is whole: Factor1 gives
''' the quotient and Factor2 the divisor, and each group holds the dividend (their product) and the
''' divisor. Saving, reading, editing and cloning are those of BasicMultiplication.
''' </summary>
Public Class BasicDivision
    Inherits BasicMultiplication

    Public Sub New()
        ElementName = "BasicDivision"
        Name = "Basic Division"
        Instructions.Text = My.Resources.InstructionsDivision
    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim specialCategoryEnumerator As PropertyEnumerator = GetSecondaryProperties(propGrid)

        Factor2.GetProperties(propGrid, specialCategoryEnumerator, "Divisor")
        Factor1.GetProperties(propGrid, specialCategoryEnumerator, "Quotient")

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Draws unique quotient and divisor pairs, then turns each into dividend and divisor: 7 and 8
    ''' give 56 and 8. A divisor of 0 is taken as 1, as in AdvancedDivisionNoRemainders.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        MyBase.GenerateNewData()

        For Each group As NumberGroup In NumberSet.Groups
            If group.Numbers(1).GeneratedValue = 0 Then group.Numbers(1).GeneratedValue = 1
            group.Numbers(0).GeneratedValue *= group.Numbers(1).GeneratedValue
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal group As NumberGroup) As BasicMultiplicationExercise
        Return New BasicDivisionExercise(group)
    End Function

End Class
