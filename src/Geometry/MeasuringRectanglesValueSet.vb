' Holds the entered rectangle sizes and derives the exercise from them. SetDimensions snaps each
' size to a whole number of steps for the chosen unit, with a minimum, and expresses it as a whole
' number plus, for fractional inches, a part over 2, 4, 8 or 16. CalculatePerimeterArea then
' combines the two size fractions. Only the base sizes are written to and read from XML, so
' SetDimensions and CalculatePerimeterArea must run again after ReadXml before the solutions can
' be used.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Fractions

Namespace Geometry
Public Class MeasuringRectanglesValueSet
    Implements ICloneable

#Region " Private Member Variables "
    'Input
    Private _baseWidth As Integer
    ''' <summary>
    ''' Raw sizes as entered. All the exercise and solution fields are recomputed from these.
    ''' </summary>
    Private _baseHeight As Integer
    'Exercise
    Private _width As Integer
    ''' <summary>
    ''' Snapped sizes used to draw the rectangle, never below the unit's minimum.
    ''' </summary>
    Private _height As Integer
    ''' <summary>
    ''' Must equal one of the case strings in SetDimensions. Any other value leaves every derived
    ''' field unchanged.
    ''' </summary>
    Private _measureToNearest As String
    'Solution
    Private _solutionWidth As Fraction
    Private _solutionHeight As Fraction
    Private _solutionPerimeter As Fraction
    Private _solutionArea As Fraction
    ''' <summary>
    ''' Stays empty until SetDimensions matches a case.
    ''' </summary>
    Private _unit As String = String.Empty
    ''' <summary>
    ''' These two flags decide whether the perimeter and area rows are drawn and included in the
    ''' solution text.
    ''' </summary>
    Private _perimeter As Boolean = True
    Private _area As Boolean = True
#End Region

#Region " Public Properties "
    'Input
    Public Property BaseWidth() As Integer
        Get
            Return Me._baseWidth
        End Get
        Set(ByVal Value As Integer)
            Me._baseWidth = Value
        End Set
    End Property
    Public Property BaseHeight() As Integer
        Get
            Return Me._baseHeight
        End Get
        Set(ByVal Value As Integer)
            Me._baseHeight = Value
        End Set
    End Property
    'Exercise
    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal Value As Integer)
            Me._width = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal Value As Integer)
            Me._height = Value
        End Set
    End Property
    Public Property MeasureToNearest() As String
        Get
            Return Me._measureToNearest
        End Get
        Set(ByVal Value As String)
            Me._measureToNearest = Value
        End Set
    End Property
    'Solution
    Public Property SolutionWidth() As Fraction
        Get
            Return Me._solutionWidth
        End Get
        Set(ByVal Value As Fraction)
            Me._solutionWidth = Value
        End Set
    End Property
    Public Property SolutionHeight() As Fraction
        Get
            Return Me._solutionHeight
        End Get
        Set(ByVal Value As Fraction)
            Me._solutionHeight = Value
        End Set
    End Property
    Public Property SolutionPerimeter() As Fraction
        Get
            Return Me._solutionPerimeter
        End Get
        Set(ByVal Value As Fraction)
            Me._solutionPerimeter = Value
        End Set
    End Property
    Public Property SolutionArea() As Fraction
        Get
            Return Me._solutionArea
        End Get
        Set(ByVal Value As Fraction)
            Me._solutionArea = Value
        End Set
    End Property
    Public Property Unit() As String
        Get
            Return Me._unit
        End Get
        Set(ByVal Value As String)
            Me._unit = Value
        End Set
    End Property
    Public Property Perimeter() As Boolean
        Get
            Return Me._perimeter
        End Get
        Set(ByVal Value As Boolean)
            Me._perimeter = Value
        End Set
    End Property
    Public Property Area() As Boolean
        Get
            Return Me._area
        End Get
        Set(ByVal value As Boolean)
            Me._area = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Arguments are the minimum size, the step length in drawing units, and the number of steps
    ''' per whole unit (0 means whole steps only). The inch cases use 100 per inch, so 12.5 is one
    ''' eighth.
    ''' </summary>
    Public Sub SetDimensions()
        Select Case MeasureToNearest
            Case "cm"
                CalculateDimensions(39, 39.37D, 0)
                Unit = "cm"
            Case "mm"
                CalculateDimensions(28, 3.937D, 0)
                Unit = "mm"
            ' The doubled quote makes this match the text 1", and the Unit becomes a single inch
            ' mark.
            Case "1"""
                CalculateDimensions(100, 100D, 0)
                Unit = """"
            Case "1/2"""
                CalculateDimensions(50, 50D, 2)
                Unit = """"
            Case "1/4"""
                CalculateDimensions(25, 25D, 4)
                Unit = """"
            Case "1/8"""
                CalculateDimensions(25, 12.5D, 8)
                Unit = """"
            Case "1/16"""
                CalculateDimensions(25, 6.25D, 16)
                Unit = """"
        End Select
    End Sub
    ''' <summary>
    ''' Requires SolutionWidth and SolutionHeight from SetDimensions and uses Fraction's + and *
    ''' operators. For example, 3 1/2 by 2 gives a perimeter of 11 and an area of 7.
    ''' </summary>
    Public Sub CalculatePerimeterArea()
        SolutionPerimeter = SolutionWidth + SolutionHeight + SolutionWidth + SolutionHeight
        SolutionPerimeter.Normalize(True)
        SolutionArea = SolutionWidth * SolutionHeight
        SolutionArea.Normalize(True)
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Width and height use identical arguments, so both sides are snapped to the same step and
    ''' minimum.
    ''' </summary>
    Private Sub CalculateDimensions(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        CalculateWidth(minDimension, unitLength, secondaryUnits)
        CalculateHeight(minDimension, unitLength, secondaryUnits)
    End Sub
    Private Sub CalculateWidth(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        Width = CalculateDimension(BaseWidth, unitLength, minDimension)
        Dim fractionDenominator As Integer
        Dim fractionNumerator As Integer
        'Calculate fraction equivalent of dimension.
        Dim roundedDimension As Integer = CInt(Width / unitLength)
        Dim wholeNumber As Integer
        ' For 14 steps of a quarter, the whole number is 14 \ 4 = 3 and the numerator is 14 Mod 4
        ' = 2, so the width is 3 2/4 before Normalize.
        If secondaryUnits > 0 Then
            wholeNumber = roundedDimension \ secondaryUnits
            Dim fractionRemainder As Integer = roundedDimension - wholeNumber
            If fractionRemainder > 0 Then
                fractionNumerator = roundedDimension Mod secondaryUnits
                fractionDenominator = secondaryUnits
            End If
        Else
            wholeNumber = roundedDimension
        End If
        SolutionWidth = New Fraction(fractionNumerator, fractionDenominator, wholeNumber)
        SolutionWidth.Normalize(True)
    End Sub
    Private Sub CalculateHeight(ByVal minDimension As Integer, ByVal unitLength As Decimal, ByVal secondaryUnits As Integer)
        Height = CalculateDimension(BaseHeight, unitLength, minDimension)
        Dim fractionDenominator As Integer
        Dim fractionNumerator As Integer
        'Calculate fraction equivalent of dimension.
        Dim roundedDimension As Integer = CInt(Height / unitLength)
        Dim wholeNumber As Integer
        If secondaryUnits > 0 Then
            wholeNumber = roundedDimension \ secondaryUnits
            Dim fractionRemainder As Integer = roundedDimension - wholeNumber
            If fractionRemainder > 0 Then
                fractionNumerator = roundedDimension Mod secondaryUnits
                fractionDenominator = secondaryUnits
            End If
        Else
            wholeNumber = roundedDimension
        End If
        SolutionHeight = New Fraction(fractionNumerator, fractionDenominator, wholeNumber)
        SolutionHeight.Normalize(True)
    End Sub
    ''' <summary>
    ''' Rounds to the nearest whole step, then converts back to drawing units. CInt on a Decimal
    ''' rounds halves to even. For example, quarter inches with 340 give 13.6, then 14 steps, then
    ''' 350. For cm, 200 gives 5 steps, then 196.85, which becomes 197. A result below the minimum
    ''' is raised to it.
    ''' </summary>
    Private Shared Function CalculateDimension(ByVal rawDimension As Integer, ByVal unitLength As Decimal, ByVal minDimension As Integer) As Integer
        Dim dimension As Integer
        Dim roundedDimension As Integer = CInt(rawDimension / unitLength)
        dimension = CInt(roundedDimension * unitLength)
        If dimension < minDimension Then dimension = minDimension
        Return dimension
    End Function
#End Region

#Region " XML Methods "
    ''' <summary>
    ''' Writes only baseWidth and baseHeight, formatted with the invariant culture. With a Nothing
    ''' writer it writes nothing and returns it unchanged.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("baseWidth", BaseWidth.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("baseHeight", BaseHeight.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Reads attributes by position, first as BaseWidth and next as BaseHeight, so it depends on
    ''' the order WriteXml uses. It does not recompute any derived field.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            BaseWidth = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            BaseHeight = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region

#Region " ICloneable Members "
    ''' <summary>
    ''' A memberwise copy. No field gets its own Clone call here.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(MemberwiseClone(), MeasuringRectanglesValueSet)
    End Function
#End Region

End Class
End Namespace
