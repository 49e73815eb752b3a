Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyDocument

Public Class ExerciseSetTests

    ''' <summary>
    ''' Adds a Basic Addition set the way the program does and returns it.
    ''' </summary>
    Private Shared Function AddBasicAddition() As BasicAddition
        ' Each call builds its own Document, so no test shares a set or its state with another.
        Dim document As New Document()
        document.AddSetElement("Basic Addition", True)
        ' The cast assumes the added set is the first element of the new document's first section;
        ' any other element type there makes CType throw InvalidCastException.
        Return CType(document.DocumentData.Sections(0).DataElements(0), BasicAddition)
    End Function

    ''' <summary>
    ''' Builds one "a+b" string per exercise from its first two generated operands, in Items order.
    ''' Comparing two such lists checks both the operands and their order; exercises 3+4 then 5+1
    ''' give {"3+4", "5+1"}.
    ''' </summary>
    Private Shared Function Pairs(ByVal exerciseSet As BasicAddition) As List(Of String)
        Dim result As New List(Of String)
        For Each exercise As BasicAdditionExercise In exerciseSet.Items
            result.Add(exercise.NumberGroup.Numbers(0).GeneratedValue & "+" & exercise.NumberGroup.Numbers(1).GeneratedValue)
        Next
        Return result
    End Function

    Private Shared Function BankAnswers(ByVal exerciseSet As ExerciseSet) As List(Of String)
        ' Keeps the bank's own order; Cast throws InvalidCastException if any bank item is not an
        ' AnswerBankItem.
        Return exerciseSet.AnswerBank.Items.Cast(Of AnswerBankItem)().Select(Function(entry) entry.FormattedValue).ToList()
    End Function

    <Fact>
    Public Sub AddedBasicAdditionHasCorrectSumsAndAnAnswerBankOfThem()
        Dim exerciseSet As BasicAddition = AddBasicAddition()

        ' The count is checked first so that the loop below covers every requested exercise.
        Assert.Equal(exerciseSet.NumberOfExercises, exerciseSet.Items.Count)
        Dim answers As New List(Of String)
        For Each exercise As BasicAdditionExercise In exerciseSet.Items
            Dim numbers = exercise.NumberGroup.Numbers
            ' The operands' sum is converted to Decimal to match Solution.DecimalValue, so the
            ' generated operands 3 and 4 must give a stored solution of 7D.
            Assert.Equal(CDec(numbers(0).GeneratedValue + numbers(1).GeneratedValue), exercise.NumberGroup.Solution.DecimalValue)
            answers.Add(exercise.AcquireFormattedSolution())
        Next

        Dim bank As List(Of String) = BankAnswers(exerciseSet)
        ' Both lists are sorted because the bank's order need not follow the exercises. After
        ' sorting, the lists are compared as multisets, so a repeated answer must also appear the
        ' same number of times in the bank.
        answers.Sort()
        bank.Sort()
        Assert.Equal(answers, bank)
    End Sub

    <Fact>
    Public Sub WrittenSetReadsBackWithTheSameExercisesAndAnswerBank()
        Dim original As BasicAddition = AddBasicAddition()
        Dim text As New StringWriter()
        Dim writer As New XmlTextWriter(text)
        original.WriteElement(writer)
        ' Flush moves whatever the writer still buffers into the StringWriter before ToString
        ' reads it; without it the XML could be cut short.
        writer.Flush()

        ' Read as Document.ReadElements does: an iterator over the children of the set's element.
        Dim xml As New XmlDocument()
        ' The XML is parsed again, as a document would be loaded, so that the element can be
        ' searched for below.
        xml.LoadXml(text.ToString())
        ' SelectDescendants with matchSelf False searches below the root navigator for elements
        ' with this local name and namespace.
        Dim elementIterator As XPathNodeIterator = xml.CreateNavigator().SelectDescendants("BasicAddition", "http://www.zallalor.com", False)
        ' If no element matched, Current would not be on the set's element and the read below
        ' would get nothing to read.
        Assert.True(elementIterator.MoveNext())
        Dim reloaded As New BasicAddition()
        ' ReadElement receives the element's children, not the element itself.
        reloaded.ReadElement(elementIterator.Current.SelectChildren(XPathNodeType.Element))
        ' Runs after ReadElement, as it would after opening a document; the comparisons below see
        ' the state it leaves.
        reloaded.SetupAfterOpen(600)

        Assert.Equal(Pairs(original), Pairs(reloaded))
        ' The bank lists are compared without sorting, so the bank's order must also survive the
        ' round trip.
        Assert.Equal(BankAnswers(original), BankAnswers(reloaded))
    End Sub

    <Fact>
    Public Sub ShuffleKeepsTheSameExercisesInAnotherOrder()
        Dim exerciseSet As BasicAddition = AddBasicAddition()
        ' ToList takes a snapshot; reading Items again after Shuffle would show the new order.
        Dim before As List(Of Item) = exerciseSet.Items.ToList()

        exerciseSet.Shuffle()

        Dim after As List(Of Item) = exerciseSet.Items.ToList()
        Assert.Equal(before.Count, after.Count)
        ' With equal counts, finding every old exercise in the new list shows that none was lost
        ' or swapped for another object.
        Assert.True(before.All(Function(exercise) after.Contains(exercise)))
        Assert.False(before.SequenceEqual(after))
    End Sub

    <Fact>
    Public Sub FixedExercisesPerRowLaysOutRowsOfThatManyBelowTheInstructions()
        Dim exerciseSet As BasicAddition = AddBasicAddition()
        ' The row size is given as text; the assertion below shows it is read back as the number
        ' 4.
        exerciseSet.ExercisesPerRow = "4"
        Dim column As New DisplayColumn()
        ' The layout fits its rows into this column width.
        column.Width = 700

        exerciseSet.AddToDisplayColumn(column)

        ' The answer bank is hidden by default. The first exercises share the first row with the
        ' instructions and sit below them.
        Dim rows = column.Elements(0).Rows
        Assert.Equal(4, exerciseSet.MyExercisesPerRow)
        ' This is ceiling division: for example, 10 exercises give (10 + 3) \ 4 = 3 rows, holding
        ' 4, 4 and 2.
        Assert.Equal((exerciseSet.Items.Count + 3) \ 4, rows.Count)
        Dim firstRow As List(Of Item) = rows(0).MyItems.Cast(Of Item)().ToList()
        ' The instructions' bottom is the largest Top + Height among the instruction items of the
        ' first row. Max throws InvalidOperationException if that row has no instructions.
        Dim instructionsBottom As Integer = firstRow.Where(Function(entry) entry.ItemType = Enums.ItemTypeEnumeration.Instructions).Max(Function(entry) entry.Top + entry.Height)
        Dim firstExercises = firstRow.OfType(Of Exercise)().ToList()
        Assert.Equal(4, firstExercises.Count)
        ' Both the exercise and its number label must start at or below that bottom, so neither
        ' overlaps the instructions.
        Assert.True(firstExercises.All(Function(exercise) exercise.Top >= instructionsBottom AndAlso exercise.ExerciseNumber.Top >= instructionsBottom))
        ' Four items in the second row, after four exercises in the first, means the set has at
        ' least 8 exercises.
        Assert.Equal(4, rows(1).MyItems.Count)
    End Sub

    <Fact>
    Public Sub AnswerBankColumnsShareTheWidthInsideTheSetAndTheBankBorders()
        Dim exerciseSet As BasicAddition = AddBasicAddition()
        ' With the set's side padding at zero, only its border of 2 narrows the width, which keeps
        ' the arithmetic below exact.
        exerciseSet.Appearance.Padding.Left = 0
        exerciseSet.Appearance.Padding.Right = 0
        exerciseSet.Appearance.Border.LineWidth = 2
        ' The bank is hidden by default, and this test needs it shown.
        exerciseSet.AnswerBank.Visible = True
        exerciseSet.AnswerBank.Columns = "2"
        exerciseSet.AnswerBank.Padding.Left = 5
        exerciseSet.AnswerBank.Padding.Right = 5
        exerciseSet.AnswerBank.Border.LineWidth = 4
        Dim column As New DisplayColumn()
        column.Width = 700

        ' Two bank columns share the 678 evenly, so each answer item must be 678 / 2 = 339 wide.
        exerciseSet.AddToDisplayColumn(column)

        ' 700 less the set's border twice and the bank's padding and border on each side is 678.
        Assert.All(exerciseSet.AnswerBank.Items.Cast(Of Item)(), Sub(answer) Assert.Equal(339, answer.Width))
    End Sub

    <Fact>
    Public Sub NumbersOfANewSetGetRoomForTheirTextInTheFirstBuild()
        ' The document writes the numbers only after the layout, so the layout must size them.
        Dim document As New Document()
        ' Sets up the document before adding, unlike the earlier tests, because the set is fetched
        ' here as the active element of the active section.
        document.SetupNewDocument()
        document.AddSetElement("Basic Addition", True)
        Dim exerciseSet As ExerciseSet = CType(document.AcquireActiveDataSection().AcquireActiveDataElement(), ExerciseSet)

        For Each exercise As Exercise In exerciseSet.Items
            Dim number As Components.XLabel = exercise.ExerciseNumber
            ' A fresh label with the same text, font and color gives the size the text needs; the
            ' laid-out number must be at least that large in both directions.
            Dim measured As New Components.XLabel(number.Text, number.Font, number.Color)
            ' An empty text would let the size check pass without measuring anything, so it is
            ' ruled out first.
            Assert.NotEqual(String.Empty, number.Text)
            Assert.True(number.Width >= measured.Width AndAlso number.Height >= measured.Height, number.Text)
        Next
    End Sub

    <Fact>
    Public Sub RowsBelowALowerEditedFirstRowStayAboveTheFooter()
        ' One 5 cm high rectangle a row; exercise 1 is then edited to 300 x 100 (8 x 3 cm), so the
        ' first row is lower than the rows that follow it.
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement("Measuring Rectangles", True)
        ' The cast assumes the added set becomes the active element of the active section.
        Dim rectangles As Geometry.MeasuringRectangles = CType(document.AcquireActiveDataSection().AcquireActiveDataElement(), Geometry.MeasuringRectangles)
        ' With one exercise per row, each rectangle forms a row of its own.
        rectangles.ExercisesPerRow = "1"
        ' Equal minimum and maximum fix every rectangle at height 200, so all rows start out the
        ' same before the edit.
        rectangles.MinHeight = 200
        rectangles.MaxHeight = 200
        document.GenerateSet()

        ' The editor is answered once it is open; the double click on exercise 1 opens it.
        Dim answer As New Timer With {.Interval = 50}
        ' Invoke below does not return until the double-click handler does, so the editor is
        ' answered from this Forms timer, whose Tick runs whenever a message loop pumps messages.
        AddHandler answer.Tick,
            Sub()
                Dim editor As Geometry.MeasuringRectanglesEditor = Application.OpenForms.OfType(Of Geometry.MeasuringRectanglesEditor)().FirstOrDefault()
                ' Until an editor is open and visible, the tick returns without stopping, so it
                ' tries again every 50 ms.
                If editor Is Nothing OrElse Not editor.Visible Then Return
                ' The timer is stopped before the fields are filled so that the answer is given
                ' only once.
                answer.Stop()
                editor.TextBox1.Text = "300"
                editor.TextBox2.Text = "100"
                editor.ButtonOk.PerformClick()
            End Sub
        Dim first As Exercise = CType(rectangles.Items(0), Exercise)
        ' Item coordinates times DocumentZoom give display pixels at the exercise's centre; for
        ' example, Left 100, Width 300 and zoom 0.5 give x = (100 + 150) * 0.5 = 125.
        Dim x As Integer = CInt((first.Left + first.Width \ 2) * document.DocumentZoom)
        Dim y As Integer = CInt((first.Top + first.Height \ 2) * document.DocumentZoom)
        ' OnMouseDoubleClick is protected on Control, so it is reached through reflection with
        ' Instance and NonPublic, as a real double click would reach it.
        Dim onMouseDoubleClick As MethodInfo = GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        answer.Start()
        onMouseDoubleClick.Invoke(document.DocInterface.PicBoxDisplay, New Object() {New MouseEventArgs(MouseButtons.Left, 2, x, y, 0)})
        ' Disposal waits until Invoke returns; by then the tick has stopped the timer if the
        ' editor appeared.
        answer.Dispose()

        ' The edit took: exercise 1 is now lower than exercise 2.
        Assert.True(first.Height < CType(rectangles.Items(1), Exercise).Height)
        For Each page As Page In document.DocumentPages.Pages
            ' The footer starts at the page's inside bottom less the footer height.
            Dim footerTop As Integer = page.InsideTop + page.InsideHeight - page.FooterHeight
            ' Flattens every element segment of every column of every section segment on the page.
            For Each segment As PageElementSegment In page.SectionSegments.SelectMany(Function(section) section.Columns).SelectMany(Function(column) column.ElementSegments)
                Assert.True(segment.Top + segment.Height <= footerTop, "page " & page.PageNumber & ": " & (segment.Top + segment.Height) & " > " & footerTop)
            Next
        Next
    End Sub

    <Fact>
    Public Sub NoRegroupingOnTheTensHoldsAfterACarryFromTheOnes()
        Dim document As New Document()
        document.AddSetElement("Basic Addition and Regrouping", True)
        Dim exerciseSet As BasicAdditionRegrouping = CType(document.DocumentData.Sections(0).DataElements(0), BasicAdditionRegrouping)
        exerciseSet.Regrouping.Regrouping1 = Enums.RegroupingEnumeration.Random
        exerciseSet.Regrouping.Regrouping10 = Enums.RegroupingEnumeration.No

        ' Generation is random, so the check is repeated over 20 fresh generations.
        For run As Integer = 1 To 20
            exerciseSet.ExerciseSetGenerate()
            For Each exercise As BasicAdditionRegroupingExercise In exerciseSet.Items
                Dim first As Long = exercise.NumberGroup.Numbers(0).GeneratedValue
                Dim second As Long = exercise.NumberGroup.Numbers(1).GeneratedValue
                ' The last two digits must add up to less than 100. 57 + 38 passes: 7 + 8 carries,
                ' and 5 + 3 + 1 = 9 stays in the tens. 67 + 38 fails, because 6 + 3 + 1 = 10.
                Assert.True(first Mod 100 + second Mod 100 < 100, first & "+" & second)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each case is right only if a factor directly after a power or after an implied product
    ''' multiplies: 2^3(4) is 8 × 4 = 32, (1+2)3(4) is 3 × 3 × 4 = 36, and 2^3[1+1] is 8 × 2 = 16.
    ''' </summary>
    <Theory>
    <InlineData("2^3(4)", "32")>
    <InlineData("(1+2)3(4)", "36")>
    <InlineData("2^3[1+1]", "16")>
    Public Sub MultipleOperationsImpliesMultiplicationAfterAPowerAndAfterAnImpliedFactor(ByVal typed As String, ByVal solution As String)
        Dim expression As New AdvancedOps.MultipleOperationsExpression()
        expression.AddParseComponents(AdvancedOps.MultipleOperationsEditor.LoadParseComponents(typed))

        ' Solution is read only after Process has run.
        expression.Process()

        Assert.Equal(solution, expression.Solution)
    End Sub

    ''' <summary>
    ''' An edited exercise replaces the bank entry whose ExerciseIndex is its own, so that entry must
    ''' hold its answer after a shuffle and after a later update.
    ''' </summary>
    <Theory>
    <InlineData("Pre-Algebra Equations (One Side)")>
    Public Sub AfterAShuffleEachExercisesBankEntryHoldsItsAnswer(ByVal listName As String)
        Dim document As New Document()
        document.AddSetElement(listName, True)
        Dim exerciseSet As ExerciseSet = CType(document.DocumentData.Sections(0).DataElements(0), ExerciseSet)

        ' The shuffle goes through the document, and the check follows at once.
        document.ShuffleSets()
        AssertEachBankEntryHoldsItsExercisesAnswer(exerciseSet)
        ' An update after the shuffle must still leave each entry on its exercise's index, not on
        ' its list position.
        exerciseSet.ExerciseSetUpdate()
        AssertEachBankEntryHoldsItsExercisesAnswer(exerciseSet)
    End Sub

    Private Shared Sub AssertEachBankEntryHoldsItsExercisesAnswer(ByVal exerciseSet As ExerciseSet)
        For Each exercise As Exercise In exerciseSet.Items
            ' First throws InvalidOperationException if no entry has the exercise's index, so a
            ' missing entry also fails the test.
            Dim entry As AnswerBankItem = exerciseSet.AnswerBank.Items.Cast(Of AnswerBankItem)().First(Function(bankItem) bankItem.ExerciseIndex = exercise.ExerciseIndex)
            Assert.Equal(exercise.AcquireFormattedSolution(), entry.FormattedValue)
        Next
    End Sub

End Class
