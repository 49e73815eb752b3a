Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ExerciseItem = ZallaLor.MathResourceStudio.Items.Exercise

Public Class NewSetTypesTests

    ''' <summary>
    ''' Creates the set from its catalogue name as Document.AddSetElement does, without the user's
    ''' saved options, and generates it.
    ''' </summary>
    Private Shared Function NewSet(ByVal listName As String) As ExerciseSet
        Dim reference As SetReference = New SetReferences().Items.First(Function(r) r.ListName = listName)
        Dim exerciseSet As ExerciseSet = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance("ZallaLor.MathResourceStudio." & reference.ClassName), ExerciseSet)
        exerciseSet.BlockMessages = True
        exerciseSet.ExerciseSetGenerate()
        Return exerciseSet
    End Function

    Private Shared Function Answers(ByVal exerciseSet As ExerciseSet) As List(Of String)
        Return exerciseSet.Items.OfType(Of ExerciseItem)().Select(Function(exercise) exercise.AcquireFormattedSolution()).ToList()
    End Function

    ''' <summary>
    ''' Checks the answer of one exercise against its own numbers, worked out here.
    ''' </summary>
    Private Shared Sub AssertAnswerIsRight(ByVal exercise As ExerciseItem)
        If TypeOf exercise Is BasicOperationsExercise Then
            Dim numbers = DirectCast(exercise, BasicOperationsExercise).NumberGroup.Numbers
            Dim first As Decimal = numbers(0).DecimalValue
            Dim second As Decimal = numbers(1).DecimalValue
            Dim answer As Decimal = DirectCast(exercise, BasicOperationsExercise).NumberGroup.Solution.DecimalValue
            If TypeOf exercise Is BasicDivisionExercise Then
                Assert.Equal(0D, first Mod second)
                Assert.Equal(first / second, answer)
            ElseIf TypeOf exercise Is BasicMultiplicationExercise Then
                Assert.Equal(first * second, answer)
            Else
                Assert.True(answer >= 0)
                Assert.Equal(first - second, answer)
            End If
        ElseIf TypeOf exercise Is BeforeAfterBetweenExercise Then
            Dim values As BeforeAfterBetweenValueSet = DirectCast(exercise, BeforeAfterBetweenExercise).ValueSet
            Dim expected As String
            ' The numbers are consecutive; the answer is the missing one(s) next to those shown.
            Assert.Equal(values.Value1 + 1, values.Value2)
            Assert.Equal(values.Value1 + 2, values.Value3)
            Select Case values.ActivityType
                Case "before"
                    expected = CStr(values.Value2 - 1)
                Case "after"
                    expected = CStr(values.Value1 + 1)
                Case "between"
                    expected = CStr((values.Value1 + values.Value3) \ 2)
                Case Else
                    Assert.Equal("beforeAfter", values.ActivityType)
                    expected = CStr(values.Value2 - 1) & "  " & CStr(values.Value2 + 1)
            End Select
            Assert.Equal(expected, exercise.AcquireFormattedSolution())
        Else
            Dim values As ScientificNotationValueSet = DirectCast(exercise, ScientificNotationExercise).ValueSet
            ' The default task asks for the notation: "4.5 × 10^4".
            Dim parts As String() = exercise.AcquireFormattedSolution().Split(" "c)
            Dim coefficient As Decimal = Decimal.Parse(parts(0), CultureInfo.CurrentCulture)
            Dim exponent As Integer = Integer.Parse(parts(2).Substring(3), CultureInfo.InvariantCulture)
            Assert.InRange(coefficient, 1D, 9.99999999999999D)
            Assert.Equal(values.Number, coefficient * CDec(10 ^ exponent))
        End If
    End Sub

    <Theory>
    <InlineData("Basic Multiplication", "BasicMultiplication")>
    <InlineData("Basic Division", "BasicDivision")>
    <InlineData("Basic Subtraction", "BasicSubtraction")>
    <InlineData("Basic Subtraction and Regrouping", "BasicSubtractionRegrouping")>
    <InlineData("Before After Between", "BeforeAfterBetween")>
    <InlineData("Scientific Notation", "ScientificNotation")>
    Public Sub SetFromTheCatalogueGeneratesItsExercisesWithRightAnswers(ByVal listName As String, ByVal className As String)
        Dim exerciseSet As ExerciseSet = NewSet(listName)

        Assert.Equal(className, exerciseSet.GetType().Name)
        Assert.Equal(className, exerciseSet.ElementName)
        Assert.Equal(listName, exerciseSet.Name)
        Assert.Equal(exerciseSet.NumberOfExercises, exerciseSet.Items.Count)
        For Each exercise As ExerciseItem In exerciseSet.Items
            AssertAnswerIsRight(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Written and read back as a document does (tag = ElementName), the set shows the same
    ''' answers; for Scientific Notation this includes each exercise's direction in Mixed mode.
    ''' </summary>
    <Theory>
    <InlineData("Basic Division")>
    <InlineData("Basic Subtraction")>
    <InlineData("Basic Subtraction and Regrouping")>
    <InlineData("Before After Between")>
    <InlineData("Scientific Notation")>
    Public Sub SavedSetReadsBackWithTheSameAnswers(ByVal listName As String)
        Dim original As ExerciseSet = NewSet(listName)
        If TypeOf original Is ScientificNotation Then
            DirectCast(original, ScientificNotation).Task = ScientificNotationTaskEnumeration.Mixed
            original.ExerciseSetGenerate()
        End If
        original.Shuffle()
        Dim text As New StringWriter()
        Dim writer As New XmlTextWriter(text)
        original.WriteElement(writer)
        writer.Flush()

        Dim xml As New XmlDocument()
        xml.LoadXml(text.ToString())
        Dim elementIterator As XPathNodeIterator = xml.CreateNavigator().SelectDescendants(original.ElementName, "http://www.zallalor.com", False)
        Assert.True(elementIterator.MoveNext())
        Dim reloaded As ExerciseSet = DirectCast(ZallaLor.MathResourceStudio.Math.Utilities.CreateInstance(original.GetType().FullName), ExerciseSet)
        reloaded.ReadElement(elementIterator.Current.SelectChildren(XPathNodeType.Element))
        reloaded.SetupAfterOpen(600)

        Assert.Equal(Answers(original), Answers(reloaded))
    End Sub

    <Fact>
    Public Sub SubtractionRegroupingOnOnesOnlyBorrowsInTheOnesColumnOnly()
        Dim exerciseSet As BasicSubtractionRegrouping = DirectCast(NewSet("Basic Subtraction and Regrouping"), BasicSubtractionRegrouping)
        exerciseSet.Regrouping.Regrouping1 = RegroupingEnumeration.Yes
        exerciseSet.ExerciseSetGenerate()

        For Each exercise As BasicSubtractionRegroupingExercise In exerciseSet.Items
            Dim minuend As Long = exercise.NumberGroup.Numbers(0).GeneratedValue
            Dim subtrahend As Long = exercise.NumberGroup.Numbers(1).GeneratedValue
            ' A borrow from the tens shows as a ones digit of the minuend below the subtrahend's.
            Assert.True(minuend Mod 10 < subtrahend Mod 10, minuend & " - " & subtrahend)
            ' With the ones borrowed from, the tens still need no borrow.
            Assert.True((minuend \ 10) Mod 10 - 1 >= (subtrahend \ 10) Mod 10, minuend & " - " & subtrahend)
        Next
    End Sub

    ''' <summary>
    ''' With "and" between hundreds and tens, a whole number of hundreds reads without a dangling
    ''' "and".
    ''' </summary>
    <Fact>
    Public Sub MoneyInWordsWithTheConjunctionReadsWholeHundredsWithoutADanglingAnd()
        Dim values As New Money.MoneyInWordsValueSet With {.ConjunctionHundreds = True, .Currency = Money.MoneyInWordsCurrencyEnumeration.Dollar}
        values.Number = 300D
        values.CalculateSolution()
        Assert.Equal("three hundred dollars zero cents", values.Words)
        values.Number = 1305D
        values.CalculateSolution()
        Assert.Equal("one thousand three hundred and five dollars zero cents", values.Words)
    End Sub

    ''' <summary>
    ''' Prices rounded to a step above the low price, such as 1.00 for French fries at 0.75 to
    ''' 1.50, go up to the step and never come out below the low price or free.
    ''' </summary>
    <Fact>
    Public Sub ShoppingItemPriceNeverFallsBelowItsLowPrice()
        For Each item As Money.ShoppingItem In Money.ShoppingUtilitiesModule.GetDefaultShoppingItems()
            For Each roundTo As String In {"0.25", "0.50", "1.00"}
                For i As Integer = 1 To 30
                    item.SetUnitPrice(roundTo)
                    Assert.True(item.UnitPrice >= item.LowPrice, item.Singular & " " & roundTo & ": " & item.UnitPrice)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' A copy of a set, as the undo stack keeps one, keeps its own choice of units and shapes when
    ''' the set's choice changes.
    ''' </summary>
    <Fact>
    Public Sub CopiedSetKeepsItsOwnChoiceOfUnitsAndShapes()
        Dim metric As MetricMeasure = DirectCast(NewSet("Metric Weights and Measures"), MetricMeasure)
        Dim metricCopy As MetricMeasure = DirectCast(metric.Clone(), MetricMeasure)
        metric.Measures(0).Units(0).Checked = Not metric.Measures(0).Units(0).Checked
        metric.Measures(1).Checked = Not metric.Measures(1).Checked
        Assert.NotEqual(metric.Measures(0).Units(0).Checked, metricCopy.Measures(0).Units(0).Checked)
        Assert.NotEqual(metric.Measures(1).Checked, metricCopy.Measures(1).Checked)

        Dim polygons As Geometry.Polygons = DirectCast(NewSet("Polygons"), Geometry.Polygons)
        Dim polygonsCopy As Geometry.Polygons = DirectCast(polygons.Clone(), Geometry.Polygons)
        polygons.PolygonItems(0).Active = Not polygons.PolygonItems(0).Active
        Assert.NotEqual(polygons.PolygonItems(0).Active, polygonsCopy.PolygonItems(0).Active)
    End Sub

End Class
