Imports System.Globalization
Imports System.Reflection
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyDocument

Public Class OwnTypesTests

    ''' <summary>
    ''' The place a round-to entry stands for: "Hundred (100)" gives 100.
    ''' </summary>
    Private Shared Function PlaceOf(ByVal roundTo As String) As Decimal
        ' Takes the text after the first "(" and trims the closing ")": "Hundred (100)" gives
        ' "100)" and then "100". Without a "(", IndexOf gives -1, the whole text is parsed, and
        ' Decimal.Parse throws FormatException.
        Dim inBrackets As String = roundTo.Substring(roundTo.IndexOf("("c) + 1).TrimEnd(")"c)
        Return Decimal.Parse(inBrackets, CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub AddedRoundingNumbersSetHasTheRoundedValuesAsAnswers()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddSetElement("Rounding Numbers", True)
        ' The cast assumes the added set becomes the active element.
        Dim roundingSet As RoundingNumbers = DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), RoundingNumbers)

        Assert.Equal(roundingSet.NumberOfExercises, roundingSet.Items.Count)
        ' ValueSets and Items are paired by index, so they must have the same count and order.
        For i As Integer = 0 To roundingSet.ValueSets.Count - 1
            Dim valueSet As RoundingNumbersValueSet = roundingSet.ValueSets(i)
            Dim place As Decimal = PlaceOf(valueSet.RoundTo)
            ' Divides by the place, rounds halves away from zero, and multiplies back: 1,250 to
            ' the hundred is 12.5, which becomes 13 and then 1,300.
            Dim rounded As Decimal = Decimal.Round(valueSet.DecimalValue / place, MidpointRounding.AwayFromZero) * place
            Dim exercise As RoundingNumbersExercise = DirectCast(roundingSet.Items(i), RoundingNumbersExercise)
            ' "n0" gives group separators and no decimals in the current culture, for example
            ' "1,300".
            Assert.Equal(rounded.ToString("n0", CultureInfo.CurrentCulture), exercise.AcquireFormattedSolution())
        Next
    End Sub

    ''' <summary>
    ''' A range of exactly 1250 with only the hundreds place makes the single value a midpoint.
    ''' Common rounds it up to 1,300, and Unbiased gives the even hundred, 1,200.
    ''' </summary>
    <Theory>
    <InlineData(RoundingMethodEnumeration.Common, 1300)>
    <InlineData(RoundingMethodEnumeration.Unbiased, 1200)>
    Public Sub MidpointIsRoundedByTheRoundingMethodAtTheUnderlinedDigit(ByVal method As RoundingMethodEnumeration, ByVal expected As Integer)
        Dim roundingSet As New RoundingNumbers()
        roundingSet.RangeLow = 1250
        roundingSet.RangeHigh = 1250
        roundingSet.NumberOfExercises = 1
        roundingSet.RoundingMethod = method
        For Each place As PatternItem In roundingSet.RoundToCollection
            place.Active = (place.Value = "Hundred (100)")
        Next

        ' New data is generated first, and the exercises are created from it.
        roundingSet.GenerateNewData()
        roundingSet.CreateExercises()

        ' Single throws unless exactly one digit is selected; the hundreds digit of 1250 is 2.
        Dim underlined As Digit = roundingSet.ValueSets(0).DigitizedNumber.Digits.Single(Function(digit) digit.Selected)
        Assert.Equal("2", underlined.StringValue)
        Dim exercise As RoundingNumbersExercise = DirectCast(roundingSet.Items(0), RoundingNumbersExercise)
        Assert.Equal(expected.ToString("n0", CultureInfo.CurrentCulture), exercise.AcquireFormattedSolution())
    End Sub

    <Fact>
    Public Sub ClickAtAnElementsPlaceMakesItTheActiveElement()
        Dim document As New Document()
        document.SetupNewDocument()
        document.AddDesignElement("Title")
        document.AddDesignElement("Text Block")
        Dim section As Section = document.AcquireActiveDataSection()
        Dim title As Element = section.DataElements(0)
        ' The text block, added last, is the active element before the click.
        Assert.Equal(1, section.ActiveDataElementIndex)

        ' The middle of the title's place on the first page, in display pixels.
        Dim segment As PageElementSegment = document.DocumentPages.Pages(0).SectionSegments(0).Columns(0).ElementSegments.First(Function(s) s.DataElementIndex = 0)
        ' Page coordinates times DocumentZoom give the display pixel at the segment's centre.
        Dim x As Integer = CInt((segment.Left + segment.Width \ 2) * document.DocumentZoom)
        Dim y As Integer = CInt((segment.Top + segment.Height \ 2) * document.DocumentZoom)

        ' The click as the page's picture box reports it to the document window.
        Dim onMouseClick As MethodInfo = GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' OnMouseClick is protected on Control, so it is called through reflection.
        onMouseClick.Invoke(document.DocInterface.PicBoxDisplay, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})

        Assert.Equal(0, section.ActiveDataElementIndex)
        ' The click must also make the title the document's selected object.
        Assert.Same(title, document.DocumentData.SelectedObject)
    End Sub

    <Fact>
    Public Sub OneLineLabelDrawnAt66PercentShowsItsWholeText()
        ' Measured at 100% as the sets measure their labels, and drawn with the page's StringFormat.
        Dim label As New Components.XLabel("(-1, -2)", ZallaLor.MathResourceStudio.Math.Utilities.GetFullStyleSansSerifFont(12), Color.Black)
        Dim format As StringFormat = StringFormat.GenericDefault
        ' NoClip lets text that runs past the layout box still be drawn.
        format.FormatFlags = StringFormatFlags.NoClip
        Using bitmap As New Bitmap(200, 100)
            Using graphics As Graphics = Graphics.FromImage(bitmap)
                graphics.Clear(Color.White)
                ' Drawn at the top-left corner at zoom 0.66.
                label.Draw(graphics, 0, 0, 0.66F, format)
            End Using
            ' Finds the rightmost column holding any pixel with red below 128, meaning dark ink on
            ' the white background; Last throws if nothing was drawn.
            Dim rightmostInk As Integer = Enumerable.Range(0, bitmap.Width).Last(Function(x) Enumerable.Range(0, bitmap.Height).Any(Function(y) bitmap.GetPixel(x, y).R < 128))
            ' "(-1," without "-2)" ends near the middle of the zoomed width.
            Assert.InRange(rightmostInk, CInt(label.Width * 0.66 * 0.8), bitmap.Width)
        End Using
    End Sub

    <Fact>
    Public Sub RoundToPlacesChangedOnAPastedCopyLeaveTheOriginalSet()
        Dim original As New RoundingNumbers()
        ' A snapshot of the original's active flags, taken before the copy is changed.
        Dim before As List(Of Boolean) = original.RoundToCollection.Select(Function(place) place.Active).ToList()

        ' Copy and paste make the pasted set with Clone.
        Dim pasted As RoundingNumbers = DirectCast(original.Clone(), RoundingNumbers)
        ' Every place on the copy is flipped, so any flag shared with the original would show up
        ' in the comparison below.
        For Each place As PatternItem In pasted.RoundToCollection
            place.Active = Not place.Active
        Next

        Assert.Equal(before, original.RoundToCollection.Select(Function(place) place.Active).ToList())
    End Sub

    <Fact>
    Public Sub RatioConversionsWithOneValueInTheRangeFillsEveryRow()
        Dim ratioSet As New RatioPercent.RatioConversions()
        ratioSet.RangeLow = 1
        ratioSet.RangeHigh = 1
        ratioSet.NumberOfExercises = 1
        ' Three conversion rows are asked for, although the range allows only one value.
        ratioSet.NumberOfConversions = 3

        ' Only 1/1 can be drawn, and only one x = y ratio is wanted per table.
        Dim generate As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() ratioSet.GenerateNewData())

        ' Running on the thread pool lets a generation that never ends fail at the 30-second wait
        ' instead of hanging the test run.
        Assert.True(generate.Wait(TimeSpan.FromSeconds(30)))
        ' Each of the three requested rows must be filled.
        Assert.Equal(3, ratioSet.ValueSets(0).RatioValues.Count)
    End Sub

End Class
