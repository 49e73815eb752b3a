' Defines one addition exercise over a group of two numbers. CalculateSolution sums the two
' decimal values into the group's solution and formats it. Edit opens the editor dialog, writes
' confirmed values back into the numbers and recalculates the solution. Clone copies the exercise
' through the inherited Clone overload.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums

Public Class BasicAdditionExercise
    Inherits BasicOperationsExercise

    ''' <summary>
    ''' Add a pair of Numbers together.
    ''' </summary>
    ''' <param name="numberGroup">Array of Numbers to be added together.</param>
    Public Sub New(ByVal numberGroup As NumberGroup)

        MyBase.New(numberGroup)

    End Sub

#Region " CalculateSolution "

    ''' <summary>
    ''' The solution takes its currency from the first number and its decimal places from the sum
    ''' itself, and padding is turned on only for vertical layout.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Operation = OperationsEnumeration.Addition
        Dim number1 As Number = NumberGroup.Numbers(0)
        Dim number2 As Number = NumberGroup.Numbers(1)

        '===================================================
        '   Make sure ModifiedValue is set before solution
        '   is calculated.
        '===================================================

        'Set solution value
        NumberGroup.Solution.DecimalValue = number1.DecimalValue + number2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        If NumberGroup.VerticalOrientation Then
            'Vertical layout needs padded solution values.
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If

        'Set solution fomatting.
        NumberGroup.Solution.SetFormatting()
    End Sub

#End Region

#Region " Edit "

    Public Overrides Function Edit() As Boolean
        Dim index As Integer
        Dim digit As Decimal
        Dim number As Number
        Dim dialog As New BasicAdditionEditor

        dialog.GroupBox1.Text = ExerciseNumber.Text

        'Load the property editor.
        For Each number In NumberGroup.Numbers
            ' Boxes are filled in the same order as the group's Numbers, with index starting at
            ' the Integer default of 0.
            dialog.TextBoxArray(index).Text = CType(number.DecimalValue, String)
            dialog.TextBoxArray(index).Enabled = True
            index += 1
        Next

        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            index = 0
            For Each number In NumberGroup.Numbers
                ' An empty box yields zero. Otherwise the decimal place count is taken from the
                ' parsed Decimal before RemoveDecimals stores the value in GeneratedValue.
                ' ModifiedValue is then set to match, so formatting and the solution use the
                ' edited value.
                If dialog.TextBoxArray(index).Text <> String.Empty Then
                    digit = CType(dialog.TextBoxArray(index).Text, Decimal)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(digit)
                    number.GeneratedValue = Utilities.RemoveDecimals(digit)
                Else
                    number.GeneratedValue = 0
                End If
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                index += 1
            Next

            ' Recomputes the solution from the edited numbers; the dialog is disposed on both the
            ' confirm and cancel paths.
            CalculateSolution()

            dialog.Dispose()
            Return True
        Else
            dialog.Dispose()
            Return False
        End If
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object

        Dim myBasicAdditionExercise As BasicAdditionExercise

        myBasicAdditionExercise = CType(MyBase.MemberwiseClone, BasicAdditionExercise)
        myBasicAdditionExercise = CType(Me.Clone(myBasicAdditionExercise), BasicAdditionExercise)

        Return myBasicAdditionExercise

    End Function

#End Region

End Class
