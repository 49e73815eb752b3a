' Holds one fraction-decimal exercise's data: the fraction, its decimal value and the flag saying
' which side is asked. DecimalValue is stored, not computed on read, so CalculateSolution must run
' after the fraction changes. WriteXml and ReadXml persist all three by attribute position, and
' Clone gives the copy its own fraction.
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class FractionsDecimalsValueSet
    Implements ICloneable

#Region "Private Data"
    Private _decimalValue As Decimal
    Private _fraction As Fraction
    Private _fractionToDecimal As Boolean
#End Region

#Region "Public Properties"
    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal Value As Decimal)
            _decimalValue = Value
        End Set
    End Property

    Public Property Fraction() As Fraction
        Get
            Return _fraction
        End Get
        Set(ByVal Value As Fraction)
            _fraction = Value
        End Set
    End Property

    Public Property FractionToDecimal() As Boolean
        Get
            Return _fractionToDecimal
        End Get
        Set(ByVal Value As Boolean)
            _fractionToDecimal = Value

        End Set
    End Property

#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Throws NullReferenceException when Fraction is Nothing.
    ''' </summary>
    Public Sub CalculateSolution()
        Me.DecimalValue = Me.Fraction.ToDecimal()
    End Sub
    ''' <summary>
    ''' Returns the answer side: the rounded decimal (0.333 for 1/3) when the fraction is the
    ''' question, otherwise the fraction's text.
    ''' </summary>
    Public Function AcquireFormattedSolution() As String
        If Me.FractionToDecimal Then
            Return NumberToCurrentCultureFormat(Decimal.Round(Me.DecimalValue, 3))
        Else
            Return Me.Fraction.ToString()
        End If

    End Function

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' CType writes "True" or "False", which CBool in ReadXml parses back.
            writer.WriteAttributeString("fractionToDecimal", CType(Me.FractionToDecimal, String))
            writer.WriteAttributeString("decimalValue", Me.DecimalValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer = Me.Fraction.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            Dim newWholeNumber As Integer
            Dim newNumerator As Integer
            Dim newDenominator As Integer
            Dim newFractionIterator As Xml.XPath.XPathNodeIterator

            ' Attributes are read by position and must stay in WriteXml's order: direction, then
            ' decimal; the fraction child's are read as whole number, numerator, denominator.
            iterator.Current.MoveToFirstAttribute()
            Me.FractionToDecimal = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.DecimalValue = DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()

            newFractionIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            newFractionIterator.MoveNext()
            newFractionIterator.Current.MoveToFirstAttribute()
            newWholeNumber = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
            newFractionIterator.Current.MoveToNextAttribute()
            newNumerator = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
            newFractionIterator.Current.MoveToNextAttribute()
            newDenominator = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
            Me.Fraction = New Fraction(newNumerator, newDenominator, newWholeNumber)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim _clone As FractionsDecimalsValueSet
        _clone = CType(Me.MemberwiseClone, FractionsDecimalsValueSet)
        ' The copy gets its own fraction so changes inside it do not reach the original; the
        ' decimal and flag are values copied by MemberwiseClone.
        _clone.Fraction = CType(Me.Fraction.Clone, Fraction)
        Return _clone
    End Function

#End Region

End Class
