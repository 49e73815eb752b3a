' Multiplies the first two numbers of a number group and lets the user change them through
' BasicMultiplicationEditor. Edit copies each number into the editor's text boxes by position and
' reads them back after OK. It then calls CalculateSolution so the solution matches the edited
' operands.
Option Explicit On
Public Class BasicMultiplicationExercise
    Inherits BasicOperationsExercise

  Sub New(ByVal numberGroup As ZallaLor.MathResourceStudio.Math.NumberGroup)
    MyBase.New(numberGroup)
  End Sub

  ''' <summary>
  ''' Needs at least two numbers; the product takes the first number's currency, e.g. 1.5 times 2.25
  ''' gives 3.375.
  ''' </summary>
  Public Overrides Sub CalculateSolution()
    Operation = Enums.OperationsEnumeration.Multiplication
    Dim Number1 As Math.Number = NumberGroup.Numbers(0)
    Dim Number2 As Math.Number = NumberGroup.Numbers(1)
    NumberGroup.Solution.DecimalValue = Decimal.Multiply(Number1.DecimalValue, Number2.DecimalValue)
    NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
    NumberGroup.Solution.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
    If NumberGroup.VerticalOrientation Then
      NumberGroup.Solution.DecimalPadding = True
    Else
      NumberGroup.Solution.DecimalPadding = False
    End If
    NumberGroup.Solution.SetFormatting()
  End Sub

  Public Overrides Function Edit() As Boolean
    Dim Index As Integer
    Dim DecimalValue As Decimal
    Dim singleNumber As Math.Number
    Dim Editor As New BasicMultiplicationEditor

    Editor.GroupBox1.Text = ExerciseNumber.Text
    ' Populate the edit form with values.
    For Each singleNumber In NumberGroup.Numbers
      Editor.TextBoxArray(Index).Text = CStr(singleNumber.DecimalValue)
      Editor.TextBoxArray(Index).Enabled = True
      Index += 1
    Next

    Dim DialogResult As Windows.Forms.DialogResult = Editor.ShowDialog
    If DialogResult = System.Windows.Forms.DialogResult.OK Then
      Index = 0
      For Each singleNumber In NumberGroup.Numbers
        ' An empty box stores zero; otherwise decimal places are counted before RemoveDecimals,
        ' and ModifiedValue is then reset to the generated value.
        If Editor.TextBoxArray(Index).Text <> String.Empty Then
          DecimalValue = CDec(Editor.TextBoxArray(Index).Text)
          singleNumber.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(DecimalValue)
          singleNumber.GeneratedValue = Math.Utilities.RemoveDecimals(DecimalValue)
        Else
          singleNumber.GeneratedValue = 0
        End If
        singleNumber.ModifiedValue = singleNumber.GeneratedValue
        singleNumber.SetDecimalFormatting()
        Index += 1
      Next
      CalculateSolution()
      Editor.Dispose()
      Return True
    End If
    ' A cancelled dialog returns the default False and leaves the numbers and solution unchanged.
    Editor.Dispose()
  End Function

  Public Overrides Function Clone As Object
    ' The shallow copy goes to the one-argument Clone overload, and its result is cast back to
    ' this type.
    Dim duplicate As BasicMultiplicationExercise = CType(Me.MemberwiseClone, BasicMultiplicationExercise)
    duplicate = CType(Clone(duplicate), BasicMultiplicationExercise)
    Return duplicate
  End Function

End Class
