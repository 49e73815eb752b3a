Imports ZallaLor.MathResourceStudio
Imports Crownwood.DotNetMagic.Controls
Imports Bestcode.MathParser

Public Class ThirdPartyTests

    ''' <summary>
    ''' Stands in for the user's mouse on the tab strip: the control's own mouse handlers run.
    ''' </summary>
    Private Class ClickableTabControl
        Inherits Crownwood.DotNetMagic.Controls.TabControl

        Public Sub ClickAt(ByVal x As Integer, ByVal y As Integer, ByVal button As MouseButtons)
            Dim e As New MouseEventArgs(button, 1, x, y, 0)
            OnMouseDown(e)
            OnMouseClick(e)
        End Sub
    End Class

    <Fact>
    Public Sub DocumentTabs_ClickSelectsATab_CloseButtonClosesTheSelectedOne()
        Dim tabs As New ClickableTabControl()
        tabs.Size = New Size(400, 300)
        tabs.ShowClose = True
        ' As the Workspace close handler does: close the selected document's tab.
        AddHandler tabs.ClosePressed, Sub(sender, e) tabs.TabPages.Remove(tabs.SelectedTab)
        Dim selections As New List(Of String)
        AddHandler tabs.SelectionChanged, Sub(sender, e) selections.Add(If(tabs.SelectedTab Is Nothing, "", tabs.SelectedTab.Title))

        tabs.TabPages.Add(New TabPage("Start Page", New Panel()))
        Dim document1 As New TabPage("Document1", New Panel())
        tabs.TabPages.Add(document1)
        tabs.TabPages.Add(New TabPage("Document2", New Panel()))
        tabs.SelectedTab = document1
        tabs.ClickAt(5, 8, MouseButtons.Right)             ' on the first tab
        Assert.Equal("Start Page", tabs.SelectedTab.Title)

        tabs.SelectedTab = document1
        tabs.ClickAt(tabs.Width - 10, 8, MouseButtons.Left) ' on the close button
        Assert.Equal(2, tabs.TabPages.Count)
        Assert.Equal("Document2", tabs.SelectedTab.Title)
        Assert.True(tabs.SelectedTab.Visible)

        tabs.TabPages.Clear()
        Assert.Null(tabs.SelectedTab)
        Assert.Equal({"Start Page", "Document1", "Start Page", "Document1", "Document2", "Start Page", ""}, selections)
    End Sub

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
