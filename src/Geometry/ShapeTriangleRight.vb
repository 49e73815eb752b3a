' Draws a right triangle with its right angle at the bottom-left: a vertical leg on the left edge,
' the base along the bottom, and a hypotenuse from top-left to bottom-right, each with a fraction
' label. SetValues scales the pixel width and height into the two legs and computes the hypotenuse
' by Pythagoras. AcquirePerimeter and AcquireArea parse the three labels' text back, then sum the
' sides or halve the product of the legs. CalculateDimensions must run before SetLocationLeft and
' SetLocationTop, because label placement subtracts the measured label sizes.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Fractions
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Components


Namespace Geometry

    ''' <summary>
    ''' RightTriangle shape.
    ''' </summary>
    Public Class ShapeTriangleRight
        Inherits Shape


#Region " Private Members "

        ''' <summary>
        ''' Labels for the horizontal leg, the vertical leg and the hypotenuse. SetValues writes
        ''' them and the Acquire methods read their text back, so the computed values are kept only
        ''' here.
        ''' </summary>
        Private _fractionBase As New XFraction
        Private _fractionSide As New XFraction
        Private _fractionHypotenuse As New XFraction
        ''' <summary>
        ''' The three edge lines are positioned by SetLocationLeft and SetLocationTop and moved by
        ''' the Adjust methods. The vertical leg is itself the height, so there is no separate
        ''' altitude line.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineSide As New XLine
        Private _lineHypotenuse As New XLine

#End Region


#Region " Constructor "

        ''' <summary>
        ''' Only the shape name is set here. The values, formatting and coordinates of the lines and
        ''' labels arrive through SetValues, RefreshStructureFormat and the location methods.
        ''' </summary>
        Public Sub New()
            Me.Name = "triangleRight"
        End Sub

#End Region


#Region " Public Methods "

        ''' <summary>
        ''' Turns the shape's pixel size into two legs and a hypotenuse and writes them, with the
        ''' value set's numerators and denominators, into the three labels.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            ' Check argument(s)
            If (valueSet Is Nothing) Then
                ' The check runs before any field is written, so a null argument changes nothing.
                Throw New ArgumentNullException("valueSet")
            End If

            ' First set the known values to their respective components and update the shape
            ' accordingly. This makes it possible to perform any further calculations,
            ' since most of these calculations use these values.
            Me.Width = valueSet.ShapeWidth
            ' Width and Height are set first because the scaling below reads Me.Width and
            ' Me.Height.
            Me.Height = valueSet.ShapeHeight

            ' Set the fractional values accordingly
            Me.FractionalValues = valueSet.FractionalValues

            Dim dec1, dec2 As Decimal
            Dim denominator1, denominator2, denominator3 As Integer
            Dim hypotenuse1 As Double
            Dim calculatedWholeNumber1, calculatedWholeNumber2, numerator1, numerator2, numerator3 As Integer
            Dim tmpNumber1, tmpNumber2 As Double

            ' Get the adjustment value
            Dim valuesAdjustment As Decimal = valueSet.ValuesAdjustment

            ' Retrieve the numerators
            numerator1 = valueSet.Numerator1
            numerator2 = valueSet.Numerator2
            numerator3 = valueSet.Numerator3

            ' Retrieve the denominators
            denominator1 = valueSet.Denominator1
            denominator2 = valueSet.Denominator2
            ' Pair 1 goes to the base, pair 2 to the vertical leg and pair 3 to the hypotenuse.
            ' The fractions are passed through unchanged and never enter the length calculations.
            denominator3 = valueSet.Denominator3

            ' Calculate whole numbers by adjustment
            calculatedWholeNumber1 = Convert.ToInt32(Me.Width * valuesAdjustment)
            ' Rounded to the nearest integer, with ties going to even. A height of 250 with an
            ' adjustment of 0.05 gives 12.5, which is stored as 12.
            calculatedWholeNumber2 = Convert.ToInt32(Me.Height * valuesAdjustment)

            ' These stay zero if FractionalValues is none of the three cases.
            Dim baseValue, sideValue, hypotenuseValue As Decimal

            ' Perform the calculation differently depending on fractional display preference
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.None
                    ' The full legs are squared here, not half the base as in the isosceles shape.
                    ' Legs 5 and 12 give sqrt(25 + 144) = 13.
                    tmpNumber1 = System.Math.Pow(CType(calculatedWholeNumber1, Double), 2)
                    tmpNumber2 = System.Math.Pow(CType(calculatedWholeNumber2, Double), 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    baseValue = CType(calculatedWholeNumber1, Decimal)
                    sideValue = CType(calculatedWholeNumber2, Decimal)
                    ' A root that is not a whole number is rounded to the nearest integer. Legs 6
                    ' and 5 give sqrt(61) ≈ 7.81, which is stored as 8.
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 0), Decimal)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    ' The scaled integers are read as tenths, so 25 becomes 2.5. The 0.1 literal
                    ' makes the product a Double, which is converted back to Decimal.
                    dec1 = CType((calculatedWholeNumber1 * 0.1), Decimal)
                    dec2 = CType((calculatedWholeNumber2 * 0.1), Decimal)
                    tmpNumber1 = System.Math.Pow(dec1, 2)
                    tmpNumber2 = System.Math.Pow(dec2, 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    ' Mark decimal values as appropriate
                    baseValue = dec1
                    sideValue = dec2
                    ' Rounded to two places. Legs 2.5 and 1.2 give sqrt(6.25 + 1.44) = sqrt(7.69)
                    ' ≈ 2.7731, which is stored as 2.77.
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 2), Decimal)

                ' Common mode uses the same arithmetic as None mode. The third numerator and
                ' denominator are attached to the rounded whole hypotenuse without changing it.
                Case PerimeterAreaFractionalEnumeration.Common
                    tmpNumber1 = System.Math.Pow(CType(calculatedWholeNumber1, Double), 2)
                    tmpNumber2 = System.Math.Pow(CType(calculatedWholeNumber2, Double), 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    baseValue = CType(calculatedWholeNumber1, Decimal)
                    sideValue = CType(calculatedWholeNumber2, Decimal)
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 0), Decimal)

            End Select

            ' Update the triangle base / side
            _fractionBase.SetValues(numerator1, denominator1, baseValue)
            _fractionSide.SetValues(numerator2, denominator2, sideValue)

            ' Update last part needed (hypotenuse)
            _fractionHypotenuse.SetValues(numerator3, denominator3, hypotenuseValue)

        End Sub


        ''' <summary>
        ''' One unit string goes to all three labels. The perimeter and area results are new objects
        ''' that this method does not touch.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

            ' Update to all components
            _fractionBase.Unit.Text = measurementUnit
            _fractionSide.Unit.Text = measurementUnit
            _fractionHypotenuse.Unit.Text = measurementUnit

        End Sub


        ''' <summary>
        ''' Sums the three sides from their label text. Common mode adds exact fractions. None and
        ''' Decimals modes add only the whole-number text and leave the result's numerator and
        ''' denominator at 0.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFraction

            Dim result As XFraction
            Dim resultNumerator, resultDenominator As Integer
            Dim number1, number2, number3, number4 As Decimal

            ' Perform calculations based on preferences
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Add fraction base values
                    Dim baseWhole1, baseNumerator1, baseDenominator1 As Integer
                    ' CType throws if a label's text is not a valid integer, so SetValues must
                    ' have run first.
                    baseWhole1 = CType(_fractionBase.WholeNumber.Text, Integer)
                    baseNumerator1 = CType(_fractionBase.Numerator.Text, Integer)
                    baseDenominator1 = CType(_fractionBase.Denominator.Text, Integer)
                    Dim fraction1 As New Fraction(baseNumerator1, baseDenominator1, baseWhole1)

                    ' Add side fraction base values
                    Dim baseWhole2, baseNumerator2, baseDenominator2 As Integer
                    baseWhole2 = CType(_fractionSide.WholeNumber.Text, Integer)
                    baseNumerator2 = CType(_fractionSide.Numerator.Text, Integer)
                    baseDenominator2 = CType(_fractionSide.Denominator.Text, Integer)
                    Dim fraction2 As New Fraction(baseNumerator2, baseDenominator2, baseWhole2)

                    ' Add hypotenuse fraction values
                    Dim baseWhole3, baseNumerator3, baseDenominator3 As Integer
                    baseWhole3 = CType(_fractionHypotenuse.WholeNumber.Text, Integer)
                    baseNumerator3 = CType(_fractionHypotenuse.Numerator.Text, Integer)
                    baseDenominator3 = CType(_fractionHypotenuse.Denominator.Text, Integer)
                    Dim fraction3 As New Fraction(baseNumerator3, baseDenominator3, baseWhole3)

                    ' Add all three together
                    Dim fraction4 As Fraction = fraction1 + fraction2 + fraction3
                    ' The sum above is base + side + hypotenuse, so legs 5 and 12 with hypotenuse
                    ' 13 give 30.
                    fraction4.Normalize(True)
                    resultNumerator = fraction4.Numerator
                    resultDenominator = fraction4.Denominator
                    number4 = fraction4.WholeNumber

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' Get values for the triangle
                    number1 = CType(_fractionBase.WholeNumber.Text, Decimal)
                    number2 = CType(_fractionSide.WholeNumber.Text, Decimal)
                    ' The text is parsed as Decimal so Decimals-mode text keeps its fraction: 2.5
                    ' + 1.2 + 2.77 = 6.47.
                    number3 = CType(_fractionHypotenuse.WholeNumber.Text, Decimal)

                    ' Perform calculations 
                    number4 = number1 + number2 + number3
            End Select

            ' Prepare result
            result = New XFraction
            result.SetValues(resultNumerator, resultDenominator, number4)
            Return result

        End Function


        ''' <summary>
        ''' Returns half the product of the two legs. The hypotenuse plays no part, since the
        ''' vertical leg is already the height.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFraction
            Dim result As XFraction
            Dim resultNumerator, resultDenominator As Integer
            Dim number1, product1, product2 As Decimal

            ' Perform calculations based on preferences
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Add the fraction values for base
                    Dim baseWhole1, baseNumerator1, baseDenominator1 As Integer
                    baseWhole1 = CType(_fractionBase.WholeNumber.Text, Integer)
                    baseNumerator1 = CType(_fractionBase.Numerator.Text, Integer)
                    baseDenominator1 = CType(_fractionBase.Denominator.Text, Integer)
                    Dim fraction1 As New Fraction(baseNumerator1, baseDenominator1, baseWhole1)

                    ' Add the fraction values for side
                    Dim sideWhole, sideNumerator, sideDenominator As Integer
                    sideWhole = CType(_fractionSide.WholeNumber.Text, Integer)
                    sideNumerator = CType(_fractionSide.Numerator.Text, Integer)
                    sideDenominator = CType(_fractionSide.Denominator.Text, Integer)
                    Dim fraction2 As New Fraction(sideNumerator, sideDenominator, sideWhole)

                    ' Create the 1/2 as a seperate fraction
                    Dim dividerFraction As New Fraction(1, 2, 0)

                    ' Perform the calculation
                    Dim fraction3 As Fraction = fraction1 * fraction2 * dividerFraction
                    ' The product above is base × side × 1/2, so legs 5 and 12 give 30. It is
                    ' computed in fraction arithmetic with no decimal step.
                    fraction3.Normalize(True)
                    resultNumerator = fraction3.Numerator
                    resultDenominator = fraction3.Denominator
                    product2 = fraction3.WholeNumber

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' Prepare values
                    number1 = CType(_fractionBase.WholeNumber.Text, Decimal)

                    ' Calculate product
                    product1 = number1 * CType(_fractionSide.WholeNumber.Text, Decimal)
                    ' The Double literal 0.5 routes the product through Double before it returns
                    ' to Decimal: 2.5 × 1.2 × 0.5 = 1.5.
                    product2 = CType(product1 * 0.5, Decimal)
            End Select

            ' Pass results
            result = New XFraction
            ' Outside Common mode, the numerator and denominator passed here are 0.
            result.SetValues(resultNumerator, resultDenominator, product2)

            Return result
        End Function


        ''' <summary>
        ''' Sets only the colour on the lines, with no dash style, and refreshes the labels' fonts
        ''' and colours.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

            If (font Is Nothing) Then
                ' Only font is given a default. reducedFont goes to the labels exactly as passed,
                ' even when it is null.
                font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            ' Lines
            _lineBase.Color = color
            _lineSide.Color = color
            _lineHypotenuse.Color = color

            ' Fractions
            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionSide.Update(font, reducedFont, color, keyColor)
            _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
        End Sub


        ''' <summary>
        ''' Measures the labels before anything is positioned, since SetLocationLeft centres the
        ''' base label on its width and SetLocationTop subtracts label heights.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()

            ' Updates fractions
            _fractionBase.CalculateDimensions()
            _fractionSide.CalculateDimensions()
            _fractionHypotenuse.CalculateDimensions()

            ' Width
            CalculateWidth()

            ' Height
            CalculateHeight()
        End Sub


        ''' <summary>
        ''' The outer width is the triangle's width alone, and the labels do not widen it.
        ''' </summary>
        Private Sub CalculateWidth()

            ' Calculation
            Me.OuterWidth = Me.Width
        End Sub


        Private Sub CalculateHeight()

            ' Calculation
            Me.OuterHeight = Me.Height
        End Sub


        ''' <summary>
        ''' Rebuilds the x-coordinates. The vertical leg sits at x = left, and the base and
        ''' hypotenuse both run from left to left + Width.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)

            ' Set
            Me.Left = left

            ' Lines
            _lineBase.X1 = left
            _lineBase.X2 = left + Me.Width
            _lineSide.X1 = left
            _lineSide.X2 = left
            _lineHypotenuse.X1 = left
            _lineHypotenuse.X2 = left + Me.Width

            ' Fractions
            _fractionSide.SetHorizontalLeft(left)
            ' Centres the base label on the base's midpoint using integer division. Width 100 and
            ' a label width of 31 put the label's left edge at left + 50 - 15.
            _fractionBase.SetHorizontalLeft(left + (Me.Width \ 2) - (_fractionBase.Width \ 2))
            ' The hypotenuse label starts at the hypotenuse's horizontal midpoint.
            _fractionHypotenuse.SetHorizontalLeft(left + (Me.Width \ 2))
        End Sub


        ''' <summary>
        ''' Rebuilds the y-coordinates. The vertical leg and the hypotenuse both start at top,
        ''' meeting at the top-left vertex, and both end on the base line at top + Height.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            ' Set
            Me.Top = top

            ' Lines
            _lineBase.Y1 = top + Me.Height
            _lineBase.Y2 = top + Me.Height
            _lineSide.Y1 = top
            _lineSide.Y2 = top + (Me.Height)
            _lineHypotenuse.Y1 = top
            _lineHypotenuse.Y2 = top + (Me.Height)

            ' Fractions
            _fractionSide.SetLocationTop(CType(top + (Me.Height * 0.5), Integer))
            ' The base label's bottom rests on the base line, so it sits just above the base. The
            ' side label, starting at x = left and half height, lies against the vertical leg
            ' inside the triangle.
            _fractionBase.SetLocationTop(top + Me.Height - _fractionBase.Height)
            ' The label's bottom edge is at the hypotenuse's midpoint height and its left edge at
            ' the midpoint's x. This places it above and to the right of the hypotenuse's centre,
            ' outside the triangle.
            _fractionHypotenuse.SetLocationTop(top + (Me.Height \ 2) - _fractionHypotenuse.Height)
        End Sub


        ''' <summary>
        ''' Applies one offset to every line and label, keeping the layout from SetLocationLeft.
        ''' Those positions must already have been set.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            ' Set
            Me.Left = Me.Left + leftAdjustment

            ' Lines
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineSide.AdjustLocationLeft(leftAdjustment)
            _lineHypotenuse.AdjustLocationLeft(leftAdjustment)

            ' Fractions
            _fractionSide.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub


        ''' <summary>
        ''' This is the vertical counterpart of AdjustLocationLeft. Every edge and label moves by
        ''' the same amount, so the labels keep their places beside their edges.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            ' Set
            Me.Top = Me.Top + topAdjustment

            ' Lines
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineSide.AdjustLocationTop(topAdjustment)
            _lineHypotenuse.AdjustLocationTop(topAdjustment)

            ' Fractions
            _fractionSide.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub


        ''' <summary>
        ''' Recolours the shape together with every line and label, so no part keeps the old colour.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)

            ' Set
            Me.Color = color

            ' Lines
            _lineBase.Color = color
            _lineSide.Color = color
            _lineHypotenuse.Color = color

            ' Fractions
            _fractionSide.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionHypotenuse.SetColor(color)
        End Sub


        ''' <summary>
        ''' Edges are drawn before labels, so labels paint over any edge they overlap. The offsets
        ''' and zoom pass unchanged to each part.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

            ' Lines
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)

            ' Fractions
            _fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub


        ''' <summary>
        ''' MemberwiseClone shares the line and label objects, so each is replaced with its own
        ''' Clone. Otherwise moving or recolouring the copy would also change the original's edges
        ''' and labels.
        ''' </summary>
        Public Overrides Function Clone() As Object

            ' Copy shape information
            Dim triangleRight As ShapeTriangleRight = DirectCast(MyBase.MemberwiseClone(), ShapeTriangleRight)

            ' Copy referenced objects
            triangleRight._lineBase = DirectCast(_lineBase.Clone, XLine)
            triangleRight._lineSide = DirectCast(_lineSide.Clone(), XLine)
            triangleRight._lineHypotenuse = DirectCast(_lineHypotenuse.Clone(), XLine)
            triangleRight._fractionSide = DirectCast(_fractionSide.Clone, XFraction)
            triangleRight._fractionBase = DirectCast(_fractionBase.Clone, XFraction)
            triangleRight._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone, XFraction)

            Return triangleRight
        End Function

#End Region

    End Class

End Namespace
