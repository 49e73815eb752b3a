' Holds one measuring-lines question: a raw length goes in, and a rounded drawn length plus the
' measured answer come out. CalculateSolution reads MeasureToNearest and passes RawLineLength
' through CalculateLineLength, which snaps it to a whole number of measuring steps with a floor.
' It then splits that step count into whole units and a remainder to build Solution and set Unit.
' Only RawLineLength goes to and from XML, so after ReadXml, MeasureToNearest must be set and
' CalculateSolution called again to rebuild LineLength, Solution and Unit.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math

Namespace Geometry

    Public Class MeasuringLinesValueSet : Implements ICloneable

        ''' <summary>
        ''' Unrounded length supplied from outside; the only value WriteXml saves.
        ''' </summary>
        Private _rawLineLength As Integer
        ''' <summary>
        ''' Drawn length after snapping to the chosen step; it keeps its old value if
        ''' MeasureToNearest matches no case.
        ''' </summary>
        Private _lineLength As Integer
        ''' <summary>
        ''' Must equal one of the Case strings in CalculateSolution exactly, inch mark included; any
        ''' other value leaves the derived fields as they were.
        ''' </summary>
        Private _measureToNearest As String
        Private _solution As Fraction
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so callers see text before the first
        ''' CalculateSolution.
        ''' </summary>
        Private _unit As String = String.Empty

        Public Property RawLineLength() As Integer
            Get
                Return _rawLineLength
            End Get
            Set(ByVal Value As Integer)
                _rawLineLength = Value
            End Set
        End Property

        Public Property LineLength() As Integer
            Get
                Return _lineLength
            End Get
            Set(ByVal Value As Integer)
                _lineLength = Value
            End Set
        End Property

        Public Property MeasureToNearest() As String
            Get
                Return _measureToNearest
            End Get
            Set(ByVal Value As String)
                _measureToNearest = Value
            End Set
        End Property

        Public Property Solution() As Fraction
            Get
                Return _solution
            End Get
            Set(ByVal Value As Fraction)
                _solution = Value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return _unit
            End Get
            Set(ByVal Value As String)
                _unit = Value
            End Set
        End Property

        Public Sub CalculateSolution()
            Dim minLength As Integer
            Dim lengthInUnits As Integer
            Dim numerator As Integer
            Dim denominator As Integer
            Dim length As Decimal
            Dim lengthInSixteenths As Integer
            Select Case MeasureToNearest
                ' Each case sets a step size and a floor in the same scale as RawLineLength, snaps
                ' the length to whole steps, then counts the steps. For example, raw 100 in cm
                ' gives CInt(100 / 39.37) = 3 steps, LineLength = CInt(3 * 39.37) = 118, and
                ' CInt(118 / 39.37) = 3, so the answer is 3.
                Case "cm"
                    minLength = 39 'cm
                    length = 39.37D
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    lengthInUnits = CInt(LineLength / length)
                    Solution = New Fraction(0, 0, lengthInUnits)
                    Unit = "cm"
                Case "mm"
                    minLength = 28 'mm
                    length = 3.937D
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    lengthInUnits = CInt(LineLength / length)
                    Solution = New Fraction(0, 0, lengthInUnits)
                    Unit = "mm"
                Case "1"""
                    minLength = 100 'inches
                    length = 100
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    lengthInUnits = CInt(LineLength / length)
                    Solution = New Fraction(0, 0, lengthInUnits)
                    Unit = """"
                Case "1/2"""
                    minLength = 50 '1/2 inch
                    length = 50
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    ' For example, raw 350 gives 7 half-inch steps, and 7 \ 2 = 3 with 7 Mod 2 =
                    ' 1, so Fraction(1, 2, 3) is built before Normalize.
                    lengthInSixteenths = CInt(LineLength / length)
                    numerator = lengthInSixteenths \ 2
                    denominator = lengthInSixteenths Mod 2
                    Solution = New Fraction(denominator, 2, numerator)
                    Solution.Normalize(True)
                    Unit = """"
                Case "1/4"""
                    minLength = 25 '1/4 inch
                    length = 25
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    ' For example, raw 137 snaps to 5 steps (LineLength 125), and 5 \ 4 = 1 with 5
                    ' Mod 4 = 1, giving Fraction(1, 4, 1).
                    lengthInSixteenths = CInt(LineLength / length)
                    numerator = lengthInSixteenths \ 4
                    denominator = lengthInSixteenths Mod 4
                    Solution = New Fraction(denominator, 4, numerator)
                    Solution.Normalize(True)
                    Unit = """"
                Case "1/8"""
                    ' With a floor of 25 and a step of 12.5, raw 6 snaps to 0 steps and is raised
                    ' to 25. That is 2 steps, giving Fraction(2, 8, 0) before Normalize.
                    minLength = 25 '1/8 inch
                    length = 12.5D
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    lengthInSixteenths = CInt(LineLength / length)
                    numerator = lengthInSixteenths \ 8
                    denominator = lengthInSixteenths Mod 8
                    Solution = New Fraction(denominator, 8, numerator)
                    Solution.Normalize(True)
                    Unit = """"
                Case "1/16"""
                    minLength = 25 '1/16 inch
                    length = 6.25D
                    LineLength = CalculateLineLength(RawLineLength, length, minLength)
                    lengthInSixteenths = CInt(LineLength / length)
                    numerator = lengthInSixteenths \ 16
                    denominator = lengthInSixteenths Mod 16
                    Solution = New Fraction(denominator, 16, numerator)
                    Solution.Normalize(True)
                    Unit = """"
            End Select
        End Sub

        ''' <summary>
        ''' Rounds rawLineLength to the nearest whole multiple of unitLength, then raises the result
        ''' to minLineLength if it is shorter. CInt rounds an exact half to the even integer. For
        ''' example, raw 137 with step 25 gives a multiple of 5 and returns 125.
        ''' </summary>
        Private Shared Function CalculateLineLength(ByVal rawLineLength As Integer, ByVal unitLength As Decimal, _
                                                    ByVal minLineLength As Integer) As Integer
            Dim multiple As Integer
            Dim cmLength As Integer
            multiple = CInt(rawLineLength / unitLength)
            cmLength = CInt(multiple * unitLength)
            If cmLength < minLineLength Then cmLength = minLineLength
            Return cmLength
        End Function

        Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                ' Only the raw length is written, in invariant culture so the number reads back
                ' the same under any locale.
                writer.WriteAttributeString("rawLineLength", RawLineLength.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                ' Takes the first attribute as the raw length, matching WriteXml, which writes
                ' rawLineLength as the element's only attribute.
                iterator.Current.MoveToFirstAttribute()
                RawLineLength = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim newVSet As MeasuringLinesValueSet
            ' MemberwiseClone makes a shallow field-by-field copy; nothing is deep-copied here.
            newVSet = CType(MemberwiseClone(), MeasuringLinesValueSet)
            Return newVSet
        End Function

    End Class
End Namespace
