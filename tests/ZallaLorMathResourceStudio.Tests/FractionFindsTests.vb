Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionFindsTests

    <Fact>
    Public Sub ToString_WithDenominatorOne_ShowsTheNumerator()
        ' Whole numbers 2 and 3 are given with a zero numerator and denominator; their product
        ' must print as the 6 alone.
        Dim product As Fraction = New Fraction(0, 0, 2) * New Fraction(0, 0, 3)
        Assert.Equal("6", product.ToString())
        ' 3/1 must format as "3", with no "/1".
        Dim valueSet As New FractionsDecimalsValueSet With {.Fraction = New Fraction(3, 1, 0)}
        Assert.Equal("3", valueSet.AcquireFormattedSolution())
    End Sub

    <Fact>
    Public Sub WriteXml_SavesEachHiddenFlagUnderItsOwnName_AndReadsBack()
        Dim valueSet As New EquivalentFractionsValueSet With {.BaseFraction = New Fraction(1, 2, 0)}
        valueSet.Fractions.Add(New Fraction(2, 4, 0) With {.HiddenNumerator = True})
        Dim text As New StringWriter()
        ' WriteXml returns its writer, which is flushed so the StringWriter holds the whole
        ' output.
        valueSet.WriteXml(New XmlTextWriter(text)).Flush()

        Dim xml As New XmlDocument()
        xml.LoadXml(text.ToString())
        ' The root's second child is taken as the added fraction's element.
        Dim saved As XmlElement = CType(xml.DocumentElement.ChildNodes(1), XmlElement)
        Assert.Equal("True", saved.GetAttribute("hiddenNumerator"))
        ' The False flag is written too, not left out.
        Assert.Equal("False", saved.GetAttribute("hiddenDenominator"))

        ' From the document root, "valueSet" selects the root element; MoveNext puts the iterator
        ' on it before ReadXml.
        Dim iterator As XPathNodeIterator = xml.CreateNavigator().Select("valueSet")
        iterator.MoveNext()
        Dim reloaded As New EquivalentFractionsValueSet()
        reloaded.ReadXml(iterator)
        Assert.True(reloaded.Fractions(0).HiddenNumerator)
        Assert.False(reloaded.Fractions(0).HiddenDenominator)
    End Sub

    <Fact>
    Public Sub ToDecimal_OfAWholeNumberAlone_IsTheWholeNumber()
        ' Adding two whole numbers keeps the zero denominator that marks a whole number alone.
        Assert.Equal(5D, (New Fraction(0, 0, 2) + New Fraction(0, 0, 3)).ToDecimal())
    End Sub

    <Fact>
    Public Sub Subtraction_WithANegativeWholeNumber_CountsTheWholeNumber()
        ' Whole -1 with 1/2 is -1 + 1/2 = -1/2, as ToDecimal and * read it, so 1/2 minus it is 1.
        Assert.Equal(1D, (New Fraction(1, 2, 0) - New Fraction(1, 2, -1)).ToDecimal())
        ' The shared Subtract must agree with the operator.
        Assert.Equal(1D, Fraction.Subtract(New Fraction(1, 2, 0), New Fraction(1, 2, -1)).ToDecimal())
    End Sub

End Class
