Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math

''' <summary>
''' One subtraction exercise: Numbers(0) minus Numbers(1). It extends BasicAdditionExercise so that
''' BasicSubtraction keeps the addition set's saving, editing and cloning.
''' </summary>
Public Class BasicSubtractionExercise
    Inherits BasicAdditionExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = Enums.OperationsEnumeration.Subtraction
        NumberGroup.Solution.DecimalValue = NumberGroup.Numbers(0).DecimalValue - NumberGroup.Numbers(1).DecimalValue
        ' The currency comes from the minuend only.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Vertical layout needs padded solution values.
        NumberGroup.Solution.DecimalPadding = NumberGroup.VerticalOrientation
        NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Returns True only when OK is pressed; the numbers are then rebuilt from the text boxes and
    ''' the solution recalculated.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim index As Integer
        Dim digit As Decimal
        Using dialog As New BasicSubtractionEditor

        dialog.GroupBox1.Text = ExerciseNumber.Text
        For Each number As Number In NumberGroup.Numbers
            dialog.TextBoxArray(index).Text = CStr(number.DecimalValue)
            dialog.TextBoxArray(index).Enabled = True
            index += 1
        Next

        If dialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return False

        index = 0
        For Each number As Number In NumberGroup.Numbers
            ' The dialog closes with OK only after IsValidEdit has parsed every box.
            digit = CDec(dialog.TextBoxArray(index).Text)
            number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(digit)
            number.GeneratedValue = Utilities.RemoveDecimals(digit)
            number.ModifiedValue = number.GeneratedValue
            number.SetDecimalFormatting()
            index += 1
        Next
        CalculateSolution()
        Return True
        End Using
    End Function

End Class
