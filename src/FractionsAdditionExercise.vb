' An addition exercise that renders two fraction operands and their sum. The constructor stores
' the group in the base and pushes its values into the display. RefreshStructureFormat styles the
' operands, solution, operator and equals labels and lines, and CalculateSolution adds the
' operands and fills Solution. Edit runs FractionsAdditionEditor and, on OK, replaces the group,
' refreshes the display and recalculates.
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionsAdditionExercise
    Inherits FractionExercise

    Public Sub New(ByVal fractionValueGroup As FractionGroup)
        MyBase.FractionValueGroup = fractionValueGroup
        Me.UpdateValues(fractionValueGroup)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution uses keyColor for both of its colours, setting it apart from the operands.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me.Labels("operand").Text = My.Resources.SymbolAddition
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color
        If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then
            Me.Labels("operand").Alignment = System.Drawing.StringAlignment.Center
        Else
            Me.Labels("operand").Alignment = System.Drawing.StringAlignment.Near
        End If

        ' The equals label is set only in horizontal layout.
        If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = System.Drawing.StringAlignment.Center
        End If

        Dim line As Components.XLine
        For Each line In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim fraction1 As Fraction = Me.FractionValueGroup.Fractions.Item(0)
        Dim fraction2 As Fraction = Me.FractionValueGroup.Fractions.Item(1)
        ' Sums with Fraction's + operator; the result is normalized before its numerator,
        ' denominator and whole number are copied into Solution.
        Dim solutionFraction As Fraction = fraction1 + fraction2

        solutionFraction.Normalize(True)

        Me.Solution.SetValues(solutionFraction.Numerator, solutionFraction.Denominator, solutionFraction.WholeNumber)
    End Sub

    ''' <summary>
    ''' Returns True only for an OK result; otherwise the function ends without Return and yields
    ''' False. Using disposes the editor once its values are read.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New FractionsAdditionEditor
            editor.GroupBox1.Text = Me.ExerciseNumber.Text
            editor.Setup(Me.FractionValueGroup)
            Dim dr As DialogResult = editor.ShowDialog

            If dr = DialogResult.OK Then
                Me.FractionValueGroup = editor.AcquireEditedValues
                Me.UpdateValues(Me.FractionValueGroup)
                Me.CalculateSolution()
                Return True
            End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim clonedExercise As FractionsAdditionExercise
        ' The shallow copy is handed to the base Clone, whose result is returned.
        clonedExercise = CType(Me.MemberwiseClone(), FractionsAdditionExercise)
        clonedExercise = CType(MyBase.Clone(clonedExercise), FractionsAdditionExercise)
        Return clonedExercise
    End Function
End Class
