' Defines an addition exercise with regrouping, working on the NumberGroup held by
' BasicOperationsExercise. CalculateSolution adds the first two numbers into the group's Solution,
' taking the currency from the first addend and padding decimals only for vertical layout. Edit
' copies the numbers into the editor dialog. On OK it writes the typed values back and then
' recalculates, so the stored sum always follows the new addends.
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Public Class BasicAdditionRegroupingExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Operation = OperationsEnumeration.Addition
        With NumberGroup
            Dim number1 As Number = .Numbers(0)
            Dim number2 As Number = .Numbers(1)

            .Solution.DecimalValue = number1.DecimalValue + number2.DecimalValue

            ' The currency comes from the first addend alone, while the decimal-place count is
            ' taken from the computed sum.
            .Solution.Currency = NumberGroup.Numbers(0).Currency
            .Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(.Solution.DecimalValue)
            If .VerticalOrientation Then
                .Solution.DecimalPadding = True
            Else
                .Solution.DecimalPadding = False
            End If
            .Solution.SetFormatting()
        End With
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim index As Integer
        Dim decimalValue As Decimal
        Dim number As Number

        Dim BasicAdditionRegroupingEditor As New BasicAdditionRegroupingEditor
        BasicAdditionRegroupingEditor.GroupBox1.Text = ExerciseNumber.Text

        ' index starts at zero by default; the dialog has only two text boxes, so the group is
        ' expected to hold no more than two numbers.
        For Each number In NumberGroup.Numbers
            BasicAdditionRegroupingEditor.TextBoxArray(index).Text = CStr(number.DecimalValue)
            BasicAdditionRegroupingEditor.TextBoxArray(index).Enabled = True
            index += 1
        Next

        Dim result As DialogResult
        result = BasicAdditionRegroupingEditor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            index = 0
            For Each number In NumberGroup.Numbers
                If BasicAdditionRegroupingEditor.TextBoxArray(index).Text <> String.Empty Then
                    decimalValue = CDec(BasicAdditionRegroupingEditor.TextBoxArray(index).Text)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decimalValue)
                    number.GeneratedValue = Utilities.RemoveDecimals(decimalValue)
                Else
                    number.GeneratedValue = 0
                End If

                ' ModifiedValue is reset so the typed value replaces any earlier change before the
                ' number is reformatted.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()

                index += 1
            Next

            ' Runs only after every number has been updated, so the sum reflects both new addends.
            CalculateSolution()
            BasicAdditionRegroupingEditor.Dispose()
            Return True
        End If
        ' Execution falls off the end here, so a cancelled dialog returns the Boolean default,
        ' False.
        BasicAdditionRegroupingEditor.Dispose()
    End Function

    Public Overrides Function Clone() As Object
        Dim retval As BasicAdditionRegroupingExercise = CType(MyBase.MemberwiseClone(), BasicAdditionRegroupingExercise)
        retval = CType(Me.Clone(retval), BasicAdditionRegroupingExercise)
        Return retval
    End Function

End Class
