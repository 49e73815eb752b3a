''' <summary>
'''  Represents a fractions exercise.
''' </summary>
Public Class FractionsSubtractionExercise
    Inherits FractionExercise

    ''' <summary>
    ''' The group is kept as FractionValueGroup, which CalculateSolution and Edit read, and is also
    ''' passed to UpdateValues.
    ''' </summary>
    Sub New(ByVal fractionValueGroup As Fractions.FractionGroup)
        MyBase.New()

        Me.FractionValueGroup = fractionValueGroup
        Me.UpdateValues(fractionValueGroup)
    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution is drawn entirely in keyColor, which is passed for both of its colour
        ' arguments.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        ' Labels must already contain "operand" and, for the horizontal layout, "equals"; the
        ' equals label is restyled only in that layout.
        Me.Labels.Item("operand").Text = My.Resources.SymbolSubtraction
        Me.Labels.Item("operand").Font = font
        Me.Labels.Item("operand").Color = color

        If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then _
          Me.Labels.Item("operand").Alignment = StringAlignment.Center Else _
          Me.Labels.Item("operand").Alignment = StringAlignment.Near

        If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then
            Me.Labels.Item("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels.Item("equals").Font = font
            Me.Labels.Item("equals").Color = color
            Me.Labels.Item("equals").Alignment = StringAlignment.Center
        End If

        Dim Line As Components.XLine

        For Each Line In Me.Lines
            Line.Color = color

        Next
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim tempFraction1 As Fractions.Fraction = Me.FractionValueGroup.Fractions(0)
        Dim tempFraction2 As Fractions.Fraction = Me.FractionValueGroup.Fractions(1)
        ' Subtracts the second fraction from the first with the Fraction - operator.
        ' Normalize(True) runs before the parts are copied into Solution as Decimal numerator,
        ' denominator and whole number.
        Dim ans As Fractions.Fraction = tempFraction1 - tempFraction2

        ans.Normalize(True)

        Me.Solution.SetValues(CDec(ans.Numerator), CDec(ans.Denominator), CDec(ans.WholeNumber))

    End Sub

    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the dialog even on the early Return. Any result other than OK
        ' leaves the exercise unchanged and returns False.
        Using editor As New FractionsSubtractionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.FractionValueGroup)

        Select Case editor.ShowDialog()
            Case System.Windows.Forms.DialogResult.OK
                ' The solution is recalculated from the new group so it matches the edited
                ' fractions before EditItem copies it into the answer bank.
                Me.FractionValueGroup = editor.AcquireEditedValues
                Me.UpdateValues(Me.FractionValueGroup)
                Me.CalculateSolution()
                Return True

        End Select
        End Using

    End Function

#Region " CLONE CODE "

    ''' <summary>
    '''  Clones the current object.
    ''' </summary>
    ''' <returns>A deep copy of the object.</returns>
    Public Overrides Function Clone() As Object

        Dim clonedObject As FractionsSubtractionExercise

        clonedObject = DirectCast(Me.MemberwiseClone, FractionsSubtractionExercise)
        clonedObject = DirectCast(Clone(clonedObject), FractionsSubtractionExercise)

        Return clonedObject
    End Function

#End Region

End Class
