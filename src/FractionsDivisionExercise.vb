' Wraps one division problem as a printable exercise. The constructor and Edit both store the
' FractionGroup and pass it to UpdateValues. CalculateSolution divides the first fraction by the
' second and loads the normalized result into Solution. RefreshStructureFormat applies fonts and
' colors to the fraction parts, labels and lines.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math.Utilities

''' <summary>
''' Represents a fraction division exercise.
''' </summary>
Public Class FractionsDivisionExercise
    Inherits FractionExercise

#Region "Constructor"
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Public Sub New(ByVal fractionValueGroup As FractionGroup)

        Me.FractionValueGroup = fractionValueGroup
        UpdateValues(fractionValueGroup)

    End Sub
#End Region

#Region "Public Overridden Methods"
    ''' <summary>
    ''' Update the fraction components in the exercise.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' Both color arguments of the solution are the key color, so the whole answer is drawn in
        ' it.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me.Labels("operand").Text = GetHorizontalDivisionFormat()
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color
        Me.Labels("operand").Alignment = StringAlignment.Center

        ' The equals label is styled only in horizontal layout.
        If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = StringAlignment.Center
        End If

        Dim line As XLine
        For Each line In Me.Lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Calculate the solution.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Dim fraction1 As Fraction = Me.FractionValueGroup.Fractions(0)
        Dim fraction2 As Fraction = Me.FractionValueGroup.Fractions(1)
        ' Division uses the Fraction type's / operator, and the quotient is normalized before its
        ' numerator, denominator and whole number are copied into Solution in that order.
        Dim fractionAnswer As Fraction = fraction1 / fraction2

        fractionAnswer.Normalize(True)

        Me.Solution.SetValues(fractionAnswer.Numerator, fractionAnswer.Denominator, fractionAnswer.WholeNumber)

    End Sub

    ''' <summary>
    ''' Edit the exercise.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        ' Using disposes the dialog on every path. The group box caption shows this exercise's
        ' number.
        Using editor As New FractionsDivisionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        editor.Setup(Me.FractionValueGroup)
        Dim dr As DialogResult = editor.ShowDialog()
        ' On OK, the edited group replaces the stored one and the values and solution are rebuilt.
        ' On any other result the function falls through and returns False, the Boolean default.
        If dr = Windows.Forms.DialogResult.OK Then
            Me.FractionValueGroup = editor.AcquireEditedValues()
            UpdateValues(Me.FractionValueGroup)
            CalculateSolution()
            Return True
        End If
        End Using

    End Function

    ''' <summary>
    ''' Clone the exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' A shallow member copy is made first, then handed to the Clone overload that takes an
        ' object, whose result is returned.
        Dim exercise As FractionsDivisionExercise = CType(Me.MemberwiseClone(), FractionsDivisionExercise)
        exercise = CType(Clone(exercise), FractionsDivisionExercise)
        Return exercise

    End Function
#End Region


End Class
