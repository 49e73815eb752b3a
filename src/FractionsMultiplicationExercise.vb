' An exercise that multiplies the two fractions in its FractionGroup and lays out the operands,
' symbols and answer. The constructor stores the group and passes it to UpdateValues. Edit shows
' the editor dialog, and on OK replaces the group, refreshes the values and recomputes the answer.
' RefreshStructureFormat applies fonts and colours to the parts of the layout.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Fractions
Public Class FractionsMultiplicationExercise
    Inherits FractionExercise

#Region " Construction and Initialization "

    Public Sub New(ByVal fractionValueGroup As FractionGroup)
        MyBase.New()
        Me.FractionValueGroup = fractionValueGroup
        UpdateValues(fractionValueGroup)
    End Sub

#End Region

#Region " Format and Layout "

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As System.Drawing.Color)
        Fraction1.Update(font, reducedFont, color, keyColor)
        Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution gets the key colour for both of its colour arguments, which sets it apart
        ' from the operands.
        Solution.Update(font, reducedFont, keyColor, keyColor)
        Labels("operand").Text = My.Resources.SymbolMultiplication
        Labels("operand").Font = font
        Labels("operand").Color = color
        Labels("operand").Alignment = StringAlignment.Center
        ' The equals label is only formatted in horizontal layout.
        If Orientation = OrientationEnumeration.Horizontal Then
            Labels("equals").Text = My.Resources.SymbolEquivalent
            Labels("equals").Font = font
            Labels("equals").Color = color
            Labels("equals").Alignment = StringAlignment.Center
        End If
        For Each line As Components.XLine In Lines
            line.Color = color
        Next
    End Sub

#End Region

#Region " Calculations "

    Public Overrides Sub CalculateSolution()
        Dim vf As Fraction = FractionValueGroup.Fractions(0)
        Dim vf2 As Fraction = FractionValueGroup.Fractions(1)
        ' The product comes from Fraction's multiplication operator and is normalized before its
        ' parts are copied into Solution.
        Dim fraction As Fraction = vf * vf2
        fraction.Normalize(True)
        Solution.SetValues(fraction.Numerator, fraction.Denominator, fraction.WholeNumber)
    End Sub

#End Region

#Region " Implement IExercise "

    ''' <summary>
    ''' Returns True only after OK. For any other result, execution falls out of the Using block to
    ''' the end of the function, which returns the default, False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New FractionsMultiplicationEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(FractionValueGroup)
        Dim result As DialogResult = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            FractionValueGroup = editor.AcquireEditedValues()
            UpdateValues(FractionValueGroup)
            CalculateSolution()
            Return True
        End If
        End Using
    End Function
    ''' <summary>
    ''' The shallow copy is passed to a one-argument Clone overload, and its result is cast back to
    ''' this type.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newexercise As FractionsMultiplicationExercise = MemberwiseClone()
        newexercise = CType(Clone(newexercise), FractionsMultiplicationExercise)
        Return newexercise
    End Function

#End Region

End Class
