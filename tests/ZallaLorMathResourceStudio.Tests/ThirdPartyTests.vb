Imports ZallaLor.MathResourceStudio
Imports Bestcode.MathParser

Public Class ThirdPartyTests

    ''' <summary>
    ''' A Multiple Operations expression works out its answer through the parser: nested ( ) [ ] { },
    ''' powers and unary minus give the value; a malformed expression gives "Invalid Expression".
    ''' </summary>
    <Theory>
    <InlineData("{2*[3+(4-1)^2]}/(-4)", "-6")>
    <InlineData("-2^2+[(-3)^2]", "5")>
    <InlineData("{1.5+[0.25*(-2)]}^2/4", "0.25")>
    <InlineData("2*(3+4", "Invalid Expression")>
    <InlineData("[2+3)", "Invalid Expression")>
    <InlineData("3+*4", "Invalid Expression")>
    <InlineData("1.2.3", "Invalid Expression")>
    Public Sub MultipleOperationsExpression_SolvesThroughTheParser(ByVal expression As String, ByVal expected As String)
        Dim item As New AdvancedOps.MultipleOperationsExpression
        item.MaxDecimalPlaces = 4
        item.ParseValue = expression
        item.CalculateSolution()
        If expected = "Invalid Expression" Then
            Assert.Equal(expected, item.Solution)
        Else
            Assert.Equal(Decimal.Parse(expected, Globalization.CultureInfo.InvariantCulture), Decimal.Parse(item.Solution))
        End If
    End Sub

    <Fact>
    Public Sub EquationsSingleVariableSet_AnswersSatisfyTheirEquations()
        ' Created by name as Document.AddSetElement does.
        Dim reference As SetReference = New SetReferences().Items.First(Function(r) r.ListName = "Equations - Single Variable (One Side)")
        Dim equations As Algebra.EquationsI = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance("ZallaLor.MathResourceStudio." & reference.ClassName), Algebra.EquationsI)
        ' Every pattern, so brackets, braces, powers, decimals and division all reach the parser.
        For Each pattern As Algebra.PatternItem In equations.Patterns
            pattern.Active = True
        Next

        equations.ExerciseSetGenerate()

        Assert.NotEmpty(equations.Expressions)
        Dim parser As New MathParser
        For Each equation As Algebra.EquationsExpression In equations.Expressions
            Assert.NotEqual("Invalid Expression", equation.Solution)
            ' Answer lists every value found, e.g. "3 or -3"; each one put in for the variable
            ' must give the solution shown.
            For Each answer As String In equation.Answer.Replace(" or...", "").Split({" or "}, StringSplitOptions.None)
                parser.Expression = equation.ParseTrial.Replace("x", "(" & answer & ")")
                Dim value As Decimal = Decimal.Round(CDec(parser.ValueAsDouble), equation.MaxDecimalPlaces, MidpointRounding.AwayFromZero)
                Assert.Equal(equation.SolutionValue, value)
            Next
        Next
    End Sub

End Class
