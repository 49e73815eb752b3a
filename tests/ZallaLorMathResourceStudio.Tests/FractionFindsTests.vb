Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionFindsTests

    <Fact>
    Public Sub ToString_WithDenominatorOne_ShowsTheNumerator()
        Dim product As Fraction = New Fraction(0, 0, 2) * New Fraction(0, 0, 3)
        Assert.Equal("6", product.ToString())
        Dim valueSet As New FractionsDecimalsValueSet With {.Fraction = New Fraction(3, 1, 0)}
        Assert.Equal("3", valueSet.AcquireFormattedSolution())
    End Sub

End Class
