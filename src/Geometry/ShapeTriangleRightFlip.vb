' Draws a flipped right triangle as three lines with a fraction label on each side, and works out
' its perimeter and area from what those labels hold. SetValues fills the labels from a
' PerimeterAreaValueSet and stores the FractionalValues mode. SetMeasurementUnit and
' RefreshStructureFormat style the labels. CalculateDimensions measures the labels, and
' SetLocationLeft and SetLocationTop then place lines and labels using those measured sizes. Draw
' renders everything, while AcquirePerimeter and AcquireArea parse the labels' Text back and
' branch on the stored FractionalValues, so SetValues must run before either of them.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math
Imports System.Drawing.Drawing2D


Namespace Geometry
''' <summary>
''' Right triangle (flipped) drawn with lines and labelled side lengths
''' </summary>
''' <remarks></remarks>
Public Class ShapeTriangleRightFlip
    Inherits Shape

#Region " Constructor "

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        Name = "triangleRightFlip"
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Individual questions are set for the shape
    ''' </summary>
    ''' <param name="valueSet">Value set to hold initial values</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
        Me.Width = valueSet.ShapeWidth
        Me.Height = valueSet.ShapeHeight
        ' The mode is kept on the shape because AcquirePerimeter and AcquireArea branch on it
        ' later; it must match the mode used to fill the labels here.
        FractionalValues = valueSet.FractionalValues

        Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

        Dim numerator1 As Integer = valueSet.Numerator1
        Dim numerator2 As Integer = valueSet.Numerator2
        Dim numerator3 As Integer = valueSet.Numerator3

        Dim denominator1 As Integer = valueSet.Denominator1
        Dim denominator2 As Integer = valueSet.Denominator2
        Dim denominator3 As Integer = valueSet.Denominator3

        ' Decimal products are converted with round-half-to-even, e.g. Width 120 and Height 90
        ' with an adjustment of 0.05 give 6.00 and 4.50, so roundedWidth is 6 and roundedHeight is
        ' 4.
        Dim roundedWidth As Integer = CType(Me.Width * valuesAdjustment, Integer)
        Dim roundedHeight As Integer = CType(Me.Height * valuesAdjustment, Integer)

        Dim dblSquareOfBaseLength As Double
        Dim dblSquareOfRightLength As Double
        Dim dblSumOfSquares As Double
        Dim hypotensueLength As Double

        Dim baseValue As Decimal = 0
        Dim sideValue As Decimal = 0
        Dim hypotenuseValue As Decimal = 0

        ' If FractionalValues matches none of these cases, all three values stay 0 and the labels
        ' receive zero whole parts.
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                ' Whole-number legs with the hypotenuse rounded to the nearest integer, e.g. 3 and
                ' 4 give 5, while 6 and 4 give the square root of 52, about 7.21, which becomes 7.
                dblSquareOfBaseLength = CType(roundedWidth, Double) ^ 2
                dblSquareOfRightLength = CType(roundedHeight, Double) ^ 2
                dblSumOfSquares = dblSquareOfBaseLength + dblSquareOfRightLength
                hypotensueLength = System.Math.Sqrt(dblSumOfSquares)
                baseValue = CDec(roundedWidth)
                sideValue = CDec(roundedHeight)
                hypotenuseValue = CDec(System.Math.Round(hypotensueLength, 0))
            Case PerimeterAreaFractionalEnumeration.Decimals
                ' Legs are scaled to tenths and the hypotenuse is kept to two decimals, e.g. 34
                ' and 25 become 3.4 and 2.5, and the square root of 11.56 + 6.25 = 17.81 gives
                ' about 4.2202, stored as 4.22.
                Dim decRoundedWidth As Decimal = CDec(roundedWidth * 0.1)
                Dim decRoundedHeight As Decimal = CDec(roundedHeight * 0.1)
                dblSquareOfBaseLength = CDbl(decRoundedWidth) ^ 2
                dblSquareOfRightLength = CDbl(decRoundedHeight) ^ 2
                dblSumOfSquares = dblSquareOfBaseLength + dblSquareOfRightLength
                hypotensueLength = System.Math.Sqrt(dblSumOfSquares)
                baseValue = decRoundedWidth
                sideValue = decRoundedHeight
                hypotenuseValue = CDec(System.Math.Round(hypotensueLength, 2))
            Case PerimeterAreaFractionalEnumeration.Common
                ' The whole parts are computed exactly as in the None case; only the numerator and
                ' denominator pairs passed below make the labels carry common fractions.
                dblSquareOfBaseLength = CType(roundedWidth, Double) ^ 2
                dblSquareOfRightLength = CType(roundedHeight, Double) ^ 2
                dblSumOfSquares = dblSquareOfBaseLength + dblSquareOfRightLength
                hypotensueLength = System.Math.Sqrt(dblSumOfSquares)
                baseValue = CDec(roundedWidth)
                sideValue = CDec(roundedHeight)
                hypotenuseValue = CDec(System.Math.Round(hypotensueLength, 0))
        End Select

        ' Each label gets its own pair from the value set: pair 1 goes to the base, pair 2 to the
        ' vertical side and pair 3 to the hypotenuse.
        Me._fractionBase.SetValues(numerator1, denominator1, baseValue)
        Me._fractionSide.SetValues(numerator2, denominator2, sideValue)
        Me._fractionHypotenuse.SetValues(numerator3, denominator3, hypotenuseValue)

    End Sub

    ''' <summary>
    ''' Sets measurement unit
    ''' </summary>
    ''' <param name="measurementUnit">Measurement unit</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
        ' All three labels share the one unit text.
        Me._fractionBase.Unit.Text = measurementUnit
        Me._fractionSide.Unit.Text = measurementUnit
        Me._fractionHypotenuse.Unit.Text = measurementUnit
    End Sub


    ''' <summary>
    ''' Collects answer from current object
    ''' </summary>
    ''' <returns>Answer from object</returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquirePerimeter() As Components.XFraction

        Dim whole As Decimal
        Dim denominator As Integer
        Dim numerator As Integer
        Select Case FractionalValues
            ' Only the whole parts are summed here, so numerator and denominator stay 0, e.g.
            ' labels 3, 4 and 5 give a perimeter of 12. The Text is parsed with CDec, so empty or
            ' non-numeric label text throws.
            Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                Dim intBaseWhole As Decimal = CDec(Me._fractionBase.WholeNumber.Text)
                Dim intSideWhole As Decimal = CDec(Me._fractionSide.WholeNumber.Text)
                Dim intHypotenuseWhole As Decimal = CDec(Me._fractionHypotenuse.WholeNumber.Text)
                whole = intBaseWhole + intSideWhole + intHypotenuseWhole
            ' Each label's whole, numerator and denominator text is rebuilt into a Fraction so the
            ' three sides can be added exactly.
            Case PerimeterAreaFractionalEnumeration.Common

                ' BASE 
                Dim fracWholeNumber As Integer = CType(Me._fractionBase.WholeNumber.Text, Integer)
                Dim fracNumerator As Integer = CType(Me._fractionBase.Numerator.Text, Integer)
                Dim fracDenominator As Integer = CType(Me._fractionBase.Denominator.Text, Integer)
                Dim frBase As New Fraction(fracNumerator, fracDenominator, fracWholeNumber)
                ' SIDE 
                fracWholeNumber = CType(Me._fractionSide.WholeNumber.Text, Integer)
                fracNumerator = CType(Me._fractionSide.Numerator.Text, Integer)
                fracDenominator = CType(Me._fractionSide.Denominator.Text, Integer)
                Dim frSide As New Fraction(fracNumerator, fracDenominator, fracWholeNumber)
                ' HYPOTENUSE 
                fracWholeNumber = CType(Me._fractionHypotenuse.WholeNumber.Text, Integer)
                fracNumerator = CType(Me._fractionHypotenuse.Numerator.Text, Integer)
                fracDenominator = CType(Me._fractionHypotenuse.Denominator.Text, Integer)
                Dim frHypotenuse As New Fraction(fracNumerator, fracDenominator, fracWholeNumber)

                Dim frTotal As Fraction = frBase + frSide + frHypotenuse
                ' The total is normalized before its parts are read out, so the returned label
                ' carries the form that Fraction.Normalize produces.
                frTotal.Normalize(True)
                denominator = frTotal.Denominator
                numerator = frTotal.Numerator
                whole = CDec(frTotal.WholeNumber)
        End Select

        ' A fresh XFraction carries the answer, so the shape's own labels are left untouched.
        Dim fraction As New Components.XFraction
        fraction.SetValues(numerator, denominator, whole)
        Return fraction

    End Function


    ''' <summary>
    ''' Collects answer from current object
    ''' </summary>
    ''' <returns>Answer from object</returns>
    ''' <remarks></remarks>
    Public Overrides Function AcquireArea() As Components.XFraction
        Dim denominator As Integer
        Dim numerator As Integer
        Dim whole As Decimal
        Select Case FractionalValues
            Case PerimeterAreaFractionalEnumeration.None
                ' Area is half the product of the two legs; the hypotenuse plays no part. For
                ' example 6 and 4 give 12.
                whole = CDec(CDec(Me._fractionBase.WholeNumber.Text) * CDec(Me._fractionSide.WholeNumber.Text) * 0.5)
            Case PerimeterAreaFractionalEnumeration.Decimals
                ' The computation is identical to the None case, e.g. legs 3.4 and 2.5 give 4.25.
                whole = CDec(CDec(Me._fractionBase.WholeNumber.Text) * CDec(Me._fractionSide.WholeNumber.Text) * 0.5)
            Case PerimeterAreaFractionalEnumeration.Common
                ' BASE 
                Dim fracWholeNumber As Integer = CType(Me._fractionBase.WholeNumber.Text, Integer)
                Dim fracNumerator As Integer = CType(Me._fractionBase.Numerator.Text, Integer)
                Dim fracDenominator As Integer = CType(Me._fractionBase.Denominator.Text, Integer)
                Dim frBase As New Fraction(fracNumerator, fracDenominator, fracWholeNumber)
                ' SIDE 
                fracWholeNumber = CType(Me._fractionSide.WholeNumber.Text, Integer)
                fracNumerator = CType(Me._fractionSide.Numerator.Text, Integer)
                fracDenominator = CType(Me._fractionSide.Denominator.Text, Integer)
                Dim frSide As New Fraction(fracNumerator, fracDenominator, fracWholeNumber)
                ' HALF 
                Dim frHalf As New Fraction(1, 2, 0)

                Dim frTotal As Fraction = frBase * frSide * frHalf
                frTotal.Normalize(True)
                denominator = frTotal.Denominator
                numerator = frTotal.Numerator
                whole = CDec(frTotal.WholeNumber)
        End Select

        Dim fraction As New Components.XFraction
        fraction.SetValues(numerator, denominator, whole)
        Return fraction
    End Function

    ''' <summary>
    ''' Shape's fractional components can be refreshed
    ''' </summary>
    ''' <param name="font">Font for display</param>
    ''' <param name="reducedFont">Smaller font for display</param>
    ''' <param name="color">Object color</param>
    ''' <param name="keyColor">Key color</param>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        ' Only a missing main font is replaced; reducedFont is passed on as given.
        If font Is Nothing Then font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
        Me._lineBase.Color = color
        Me._lineSide.Color = color
        Me._lineHypotenuse.Color = color
        Me._fractionBase.Update(font, reducedFont, color, keyColor)
        Me._fractionSide.Update(font, reducedFont, color, keyColor)
        Me._fractionHypotenuse.Update(font, reducedFont, color, keyColor)
    End Sub


    ''' <summary>
    ''' Shape's dimensions can be calculated
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CalculateDimensions()
        ' The labels are measured first because SetLocationLeft and SetLocationTop use their Width
        ' and Height to place them.
        Me._fractionBase.CalculateDimensions()
        Me._fractionSide.CalculateDimensions()
        Me._fractionHypotenuse.CalculateDimensions()
        CalculateWidth()
        CalculateHeight()
    End Sub

    ''' <summary>
    ''' Shape's width can be calculated
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateWidth()
        ' The outer size equals the triangle's own box; label sizes are not added, so labels are
        ' expected to sit within it.
        Me.OuterWidth = Me.Width
    End Sub

    ''' <summary>
    ''' Shape's height can be calculated
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateHeight()
        Me.OuterHeight = Me.Height
    End Sub


    ''' <summary>
    ''' Sets shape's left location
    ''' </summary>
    ''' <param name="left">Left location</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer)

        ' The right angle is at the bottom-right corner. With left 100 and Width 80, the base runs
        ' from 100 to 180, the vertical side sits at x 180 and the hypotenuse spans 100 to 180.
        Me.Left = left
        _lineBase.X1 = left
        _lineBase.X2 = left + Me.Width
        _lineSide.X1 = left + Me.Width
        _lineSide.X2 = left + Me.Width
        _lineHypotenuse.X1 = left
        _lineHypotenuse.X2 = left + Me.Width

        ' With the figures above, the side label's right edge sits on x 180 and the base label is
        ' centred on 140. Integer division drops odd halves. The hypotenuse label ends at 140, so
        ' it lies to the left of the midpoint.
        Me._fractionSide.SetHorizontalLeft(left + Me.Width - Me._fractionSide.Width)
        Me._fractionBase.SetHorizontalLeft(left + (Me.Width \ 2) - (Me._fractionBase.Width \ 2))
        Me._fractionHypotenuse.SetHorizontalLeft(left + (Me.Width \ 2) - Me._fractionHypotenuse.Width)

    End Sub

    ''' <summary>
    ''' Sets shape's top location
    ''' </summary>
    ''' <param name="top">Top location</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        ' With top 50 and Height 60, the base lies at y 110, the side runs from 50 to 110, and the
        ' hypotenuse rises from (left, 110) to (left + Width, 50).
        Me.Top = top

        _lineBase.Y1 = top + Me.Height
        _lineBase.Y2 = top + Me.Height
        _lineSide.Y1 = top
        _lineSide.Y2 = top + Me.Height
        _lineHypotenuse.Y1 = top + Me.Height
        _lineHypotenuse.Y2 = top

        ' The side label's top is placed at the vertical midpoint. The Double result goes through
        ' CInt's round-half-to-even, e.g. 50 + 61 × 0.5 = 80.5 becomes 80.
        Me._fractionSide.SetLocationTop(CInt(top + Me.Height * 0.5))
        ' The base label's bottom edge rests on the base line, inside the triangle, and the
        ' hypotenuse label's bottom edge rests on the midpoint height.
        Me._fractionBase.SetLocationTop(top + Me.Height - Me._fractionBase.Height)
        Me._fractionHypotenuse.SetLocationTop(top + (Me.Height \ 2) - Me._fractionHypotenuse.Height)
    End Sub


    ''' <summary>
    ''' Adjusts location of the shape
    ''' </summary>
    ''' <param name="leftAdjustment">Left adjustment value</param>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Unlike SetLocationLeft, this shifts every part by the same amount without recomputing,
        ' so the existing relative layout is kept.
        Me.Left += leftAdjustment
        Me._lineBase.AdjustLocationLeft(leftAdjustment)
        Me._lineSide.AdjustLocationLeft(leftAdjustment)
        Me._lineHypotenuse.AdjustLocationLeft(leftAdjustment)
        Me._fractionSide.AdjustLocationLeft(leftAdjustment)
        Me._fractionBase.AdjustLocationLeft(leftAdjustment)
        Me._fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
    End Sub


    ''' <summary>
    ''' Adjusts top location of shape
    ''' </summary>
    ''' <param name="topAdjustment">Top adjustment value</param>
    ''' <remarks></remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Applies the same uniform shift as AdjustLocationLeft, but vertically.
        Me.Top += topAdjustment
        Me._lineBase.AdjustLocationTop(topAdjustment)
        Me._lineSide.AdjustLocationTop(topAdjustment)
        Me._lineHypotenuse.AdjustLocationTop(topAdjustment)
        Me._fractionSide.AdjustLocationTop(topAdjustment)
        Me._fractionBase.AdjustLocationTop(topAdjustment)
        Me._fractionHypotenuse.AdjustLocationTop(topAdjustment)
    End Sub


    ''' <summary>
    ''' Sets shape's color
    ''' </summary>
    ''' <param name="color">Shape color</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
        ' Recolours the shape, its lines and its labels together.
        Me.Color = color
        Me._lineBase.Color = color
        Me._lineSide.Color = color
        Me._lineHypotenuse.Color = color

        Me._fractionSide.SetColor(color)
        Me._fractionBase.SetColor(color)
        Me._fractionHypotenuse.SetColor(color)
    End Sub


    ''' <summary>
    ''' Shape is drawn here
    ''' </summary>
    ''' <param name="graphics">Graphics object</param>
    ''' <param name="offsetLeft">Left offset</param>
    ''' <param name="offsetTop">Top offset</param>
    ''' <param name="zoom">Zoom factor</param>
    ''' <param name="stringFormat">String format</param>
    ''' <param name="drawKey">Whether key is to be drawn</param>
    ''' <remarks></remarks>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ' Lines are drawn first so the labels paint over them where they overlap.
        Me._lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)
        Me._fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me._fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me._fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
    End Sub

#End Region

#Region " Private Members "

    ''' <summary>
    ''' Shape's base fraction 
    ''' </summary>
    ''' <remarks></remarks>
    Private _fractionBase As New Components.XFraction

    ''' <summary>
    ''' Shape's side fraction 
    ''' </summary>
    ''' <remarks></remarks>
    Private _fractionSide As New Components.XFraction

    ''' <summary>
    ''' Shape's hypotenuse fraction 
    ''' </summary>
    ''' <remarks></remarks>
    Private _fractionHypotenuse As New Components.XFraction

    ''' <summary>
    ''' Shape's base line
    ''' </summary>
    ''' <remarks></remarks>
    Private _lineBase As New Components.XLine

    ''' <summary>
    ''' Shape's side line
    ''' </summary>
    ''' <remarks></remarks>
    Private _lineSide As New Components.XLine

    ''' <summary>
    ''' Shape's hypotenuse line
    ''' </summary>
    ''' <remarks></remarks>
    Private _lineHypotenuse As New Components.XLine

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Shape is cloned here
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies only references, so each line and label is replaced with its own
        ' clone. Otherwise moving or recolouring the copy would also change the original.
        Dim newShape As ShapeTriangleRightFlip = CType(Me.MemberwiseClone, ShapeTriangleRightFlip)
        newShape._lineBase = DirectCast(Me._lineBase.Clone, XLine)
        newShape._lineSide = DirectCast(Me._lineSide.Clone, XLine)
        newShape._lineHypotenuse = DirectCast(Me._lineHypotenuse.Clone, XLine)
        newShape._fractionSide = DirectCast(Me._fractionSide.Clone, XFraction)
        newShape._fractionBase = DirectCast(Me._fractionBase.Clone, XFraction)
        newShape._fractionHypotenuse = DirectCast(Me._fractionHypotenuse.Clone, XFraction)

        Return newShape

    End Function

#End Region

End Class
End Namespace
