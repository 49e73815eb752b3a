Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math

''' <summary>
''' One division exercise: Numbers(0) divided by Numbers(1). It extends BasicMultiplicationExercise
''' so that BasicDivision keeps the multiplication set's saving, editing and cloning.
''' </summary>
Public Class BasicDivisionExercise
    Inherits BasicMultiplicationExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' The divisor must not be 0: the set never draws it and the editor refuses it.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Operation = Enums.OperationsEnumeration.Division
        NumberGroup.Solution.DecimalValue = Decimal.Divide(NumberGroup.Numbers(0).DecimalValue, NumberGroup.Numbers(1).DecimalValue)
        ' The currency comes from the dividend only.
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
        Using dialog As New BasicDivisionEditor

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
