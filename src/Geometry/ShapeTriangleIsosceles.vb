' Draws an isosceles triangle as four lines, the base, a dotted altitude from the apex to the base
' midpoint and the two equal sides, with fraction labels for base, height and side length.
' SetValues turns the shape's pixel size into scaled values and computes the side length by
' Pythagoras on half the base and the height. AcquirePerimeter and AcquireArea later parse those
' labels back from their text. Layout runs CalculateDimensions first, because SetLocationLeft and
' SetLocationTop place the labels using their measured sizes. The Adjust methods then shift every
' part by the same offset.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Components


Namespace Geometry

    ''' <summary>
    ''' IsoscelesTriangle shape.
    ''' </summary>
    Public Class ShapeTriangleIsosceles
        Inherits Shape


#Region " Private Members "

        ''' <summary>
        ''' Three labels: the base, the altitude, and one label shared by both equal sides. The
        ''' values computed in SetValues are kept nowhere else, so AcquirePerimeter and AcquireArea
        ''' must read them back from these labels' text.
        ''' </summary>
        Private _fractionBase As New XFraction
        Private _fractionHeight As New XFraction
        ''' <summary>
        ''' One label stands for both equal sides, so AcquirePerimeter counts it twice.
        ''' </summary>
        Private _fractionHypotenuse As New XFraction
        ''' <summary>
        ''' The four edges are the base along the bottom, the altitude from the apex to the base
        ''' midpoint, and the two sides meeting at the apex. Their coordinates come only from
        ''' SetLocationLeft and SetLocationTop, and the Adjust methods shift them afterwards.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineHeight As New XLine
        Private _lineSide1 As New XLine
        Private _lineSide2 As New XLine

#End Region


#Region " Constructor "

        ''' <summary>
        ''' Only the shape name is set here. The lines and labels get their values, formatting and
        ''' coordinates from SetValues, RefreshStructureFormat and the location methods.
        ''' </summary>
        Public Sub New()
            Me.Name = "triangleIsosceles"
        End Sub

#End Region


#Region " Public Methods "

        ''' <summary>
        ''' Derives base, height and side length from the shape's pixel size and writes them, with
        ''' the value set's numerators and denominators, into the three labels. Nothing is measured
        ''' or positioned here.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

            ' Check argument(s)
            If (valueSet Is Nothing) Then
                ' The check runs before any field is written, so a null argument leaves Width,
                ' Height and FractionalValues unchanged.
                Throw New ArgumentNullException("valueSet")
            End If

            ' First set the known values to their respective components and update the shape
            ' accordingly. This makes it possible to perform any further calculations,
            ' since most of these calculations use these values.
            Me.Width = valueSet.ShapeWidth
            ' Width and Height must be assigned before the scaling below, which reads them back
            ' through Me.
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
            ' The pairs are positional: pair 1 goes to the base, pair 2 to the height and pair 3
            ' to the side label. They are passed through unchanged, and none of the length
            ' calculations below uses them.
            denominator2 = valueSet.Denominator2
            denominator3 = valueSet.Denominator3

            ' Calculate whole numbers by adjustment
            calculatedWholeNumber1 = Convert.ToInt32(Me.Width * valuesAdjustment)
            ' The pixel sizes are scaled and then rounded to the nearest integer, with halves
            ' going to the even neighbour. A width of 120 with an adjustment of 0.05 gives 6.
            ' These integers are the base and height in None and Common modes, and ten times them
            ' in Decimals mode.
            calculatedWholeNumber2 = Convert.ToInt32(Me.Height * valuesAdjustment)

            ' These stay zero if FractionalValues matches none of the three cases below.
            Dim baseValue, heightValue, hypotenuseValue As Decimal

            ' Perform the calculation differently depending on fractional display preference
            Select Case Me.FractionalValues
                ' Each equal side spans half the base and the height. In whole-number mode, base 6
                ' and height 4 give sqrt(9 + 16) = 5. Base 7 and height 6 give sqrt(48.25) ≈ 6.95,
                ' which is stored as 7.
                Case PerimeterAreaFractionalEnumeration.None
                    ' The half-base is divided as a Double, so an odd base keeps its half: base 5
                    ' contributes 2.5², not 2².
                    tmpNumber1 = System.Math.Pow(CType(calculatedWholeNumber1, Double) / 2, 2)
                    tmpNumber2 = System.Math.Pow(CType(calculatedWholeNumber2, Double), 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    baseValue = CType(calculatedWholeNumber1, Decimal)
                    heightValue = CType(calculatedWholeNumber2, Decimal)
                    ' Math.Round without a mode sends a midpoint to the even integer. Base 5 and
                    ' height 6 give sqrt(6.25 + 36) = 6.5, which is stored as 6.
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 0), Decimal)

                Case PerimeterAreaFractionalEnumeration.Decimals
                    ' Decimals mode reads the scaled integers as tenths, so 37 becomes 3.7. The
                    ' 0.1 literal is a Double, so the product is converted back to Decimal.
                    dec1 = CType((calculatedWholeNumber1 * 0.1), Decimal)
                    dec2 = CType((calculatedWholeNumber2 * 0.1), Decimal)
                    tmpNumber1 = System.Math.Pow(dec1 / 2, 2)
                    tmpNumber2 = System.Math.Pow(dec2, 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    ' Mark decimal values as appropriate
                    baseValue = dec1
                    heightValue = dec2
                    ' The values 3.7 and 2.4 give sqrt(1.85² + 2.4²) = sqrt(9.1825) ≈ 3.0303, which
                    ' is stored as 3.03.
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 2), Decimal)

                ' Common mode uses the same arithmetic as None mode, on whole numbers only. The
                ' side's whole part is the rounded root, while its numerator and denominator come
                ' straight from the value set and do not affect that root.
                Case PerimeterAreaFractionalEnumeration.Common
                    tmpNumber1 = System.Math.Pow(CType(calculatedWholeNumber1, Double) / 2, 2)
                    tmpNumber2 = System.Math.Pow(CType(calculatedWholeNumber2, Double), 2)

                    ' Add both parts together to complete the calculation, 
                    ' then take the square root
                    hypotenuse1 = System.Math.Sqrt(tmpNumber1 + tmpNumber2)

                    baseValue = CType(calculatedWholeNumber1, Decimal)
                    heightValue = CType(calculatedWholeNumber2, Decimal)
                    hypotenuseValue = CType(System.Math.Round(hypotenuse1, 0), Decimal)

            End Select

            ' Update the triangle base / height
            _fractionBase.SetValues(numerator1, denominator1, baseValue)
            _fractionHeight.SetValues(numerator2, denominator2, heightValue)

            ' Update last part needed (hypotenuse)
            _fractionHypotenuse.SetValues(numerator3, denominator3, hypotenuseValue)

        End Sub


        ''' <summary>
        ''' Writes the same unit text into all three labels. The XFraction results of
        ''' AcquirePerimeter and AcquireArea are built as new objects and get no unit from this
        ''' method.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)

            ' Update to all components
            _fractionBase.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionHypotenuse.Unit.Text = measurementUnit

        End Sub


        ''' <summary>
        ''' Returns the base plus twice the side, read back from the label text. Common mode sums
        ''' them with exact fraction arithmetic. None and Decimals modes sum only the whole-number
        ''' text and leave the result's numerator and denominator at 0.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFraction

            Dim result As XFraction
            Dim resultNumerator, resultDenominator As Integer
            Dim number1, number2, number3 As Decimal

            ' Perform calculations based on preferences
            Select Case Me.FractionalValues
                Case PerimeterAreaFractionalEnumeration.Common
                    ' Add fraction base values
                    Dim baseWhole1, baseNumerator1, baseDenominator1 As Integer
                    ' CType throws if a label's text is not a valid integer, so SetValues must
                    ' have filled the labels before this is called.
                    baseWhole1 = CType(_fractionBase.WholeNumber.Text, Integer)
                    baseNumerator1 = CType(_fractionBase.Numerator.Text, Integer)
                    baseDenominator1 = CType(_fractionBase.Denominator.Text, Integer)
                    Dim fraction1 As New Fraction(baseNumerator1, baseDenominator1, baseWhole1)

                    ' Add second base fraction values
                    Dim baseWhole2, baseNumerator2, baseDenominator2 As Integer
                    baseWhole2 = CType(_fractionHypotenuse.WholeNumber.Text, Integer)
                    baseNumerator2 = CType(_fractionHypotenuse.Numerator.Text, Integer)
                    baseDenominator2 = CType(_fractionHypotenuse.Denominator.Text, Integer)
                    Dim fraction2 As New Fraction(baseNumerator2, baseDenominator2, baseWhole2)

                    ' Add the two together
                    Dim fraction3 As Fraction = fraction1 + fraction2 + fraction2
                    ' The side fraction is added twice, once for each equal side. Base 6 and side
                    ' 5 give 6 + 5 + 5 = 16.
                    fraction3.Normalize(True)
                    resultNumerator = fraction3.Numerator
                    resultDenominator = fraction3.Denominator
                    number3 = fraction3.WholeNumber

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' Get values for the triangle
                    number1 = CType(_fractionBase.WholeNumber.Text, Decimal)
                    ' The text is parsed as Decimal so a Decimals-mode value keeps its fraction.
                    ' Base 3.7 and side 3.03 give 3.7 + 3.03 + 3.03 = 9.76.
                    number2 = CType(_fractionHypotenuse.WholeNumber.Text, Decimal)

                    ' Perform calculations 
                    number3 = number1 + number2 + number2
            End Select

            ' Prepare result
            result = New XFraction
            ' Outside Common mode, resultNumerator and resultDenominator are still 0 at this
            ' point.
            result.SetValues(resultNumerator, resultDenominator, number3)
            Return result
        End Function


        ''' <summary>
        ''' Returns half of the base times the altitude, and the slanted sides play no part. Common
        ''' mode multiplies fractions, while the other modes multiply the parsed whole-number text.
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

                    ' Add the fraction values for height
                    Dim heightWhole, heightNumerator, heightDenominator As Integer
                    heightWhole = CType(_fractionHeight.WholeNumber.Text, Integer)
                    heightNumerator = CType(_fractionHeight.Numerator.Text, Integer)
                    heightDenominator = CType(_fractionHeight.Denominator.Text, Integer)
                    Dim fraction2 As New Fraction(heightNumerator, heightDenominator, heightWhole)

                    ' Create the 1/2 as a seperate fraction
                    Dim dividerFraction As New Fraction(1, 2, 0)

                    ' Perform the calculation
                    Dim fraction3 As Fraction = fraction1 * fraction2 * dividerFraction
                    ' The product above is base × height × 1/2, so base 6 and height 4 give 12.
                    ' Multiplying by 1/2 keeps the halving inside fraction arithmetic instead of
                    ' taking a decimal step.
                    fraction3.Normalize(True)
                    resultNumerator = fraction3.Numerator
                    resultDenominator = fraction3.Denominator
                    product2 = fraction3.WholeNumber

                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    ' Prepare values
                    number1 = CType(_fractionBase.WholeNumber.Text, Decimal)

                    ' Calculate product
                    product1 = number1 * CType(_fractionHeight.WholeNumber.Text, Decimal)
                    ' The 0.5 literal is a Double, so the product passes through Double before it
                    ' returns to Decimal. Base 3.7 and height 2.4 give 4.44.
                    product2 = CType(product1 * 0.5, Decimal)
            End Select

            ' Pass results
            result = New XFraction
            ' As in AcquirePerimeter, the numerator and denominator passed here are 0 outside
            ' Common mode.
            result.SetValues(resultNumerator, resultDenominator, product2)

            Return result
        End Function


        ''' <summary>
        ''' Gives every line the pen colour and passes the fonts and colours to the labels. The
        ''' altitude's dotted style is set only here, which sets it apart from the three edges.
        ''' SetColor changes colour alone and leaves that style in place.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

            If (font Is Nothing) Then
                ' Only font gets a fallback. A null reducedFont is handed to the labels as it is.
                font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)
            End If

            ' Lines
            _lineBase.Color = color
            _lineHeight.Color = color
            _lineHeight.DashStyle = DashStyle.Dot
            _lineSide1.Color = color
            _lineSide2.Color = color

            ' Fractions
            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionHypotenuse.Update(font, reducedFont, color, keyColor)
        End Sub


        ''' <summary>
        ''' The labels are measured first because SetLocationLeft and SetLocationTop subtract their
        ''' Width and Height. Call this before positioning the shape.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()

            ' Updates fractions
            _fractionBase.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionHypotenuse.CalculateDimensions()

            ' Width
            CalculateWidth()

            ' Height
            CalculateHeight()
        End Sub


        ''' <summary>
        ''' The outer size is the triangle's own size, and the labels do not add to it.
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
        ''' Recomputes every x-coordinate from left and Width. The apex and the altitude share x =
        ''' left + Width \ 2, which uses integer division, so Width 101 puts them at left + 50.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)

            ' Set
            Me.Left = left

            ' Lines
            _lineBase.X1 = left
            _lineBase.X2 = left + Me.Width
            _lineHeight.X1 = left + Me.Width \ 2
            _lineHeight.X2 = left + Me.Width \ 2
            _lineSide1.X1 = left
            _lineSide1.X2 = left + (Me.Width \ 2)
            _lineSide2.X1 = left + (Me.Width \ 2)
            _lineSide2.X2 = left + Me.Width

            ' Fractions
            _fractionHeight.SetHorizontalLeft(left + (Me.Width \ 2))
            ' The base label ends at the altitude's x, on its left, while the height label starts
            ' at that x on its right. CType rounds the Double result to an integer.
            _fractionBase.SetHorizontalLeft(CType(left + (Me.Width * 0.5) - _fractionBase.Width, Integer))
            ' Three quarters of the width is where the right side crosses half height: the apex at
            ' Width/2 plus a further quarter. This matches the label's vertical placement in
            ' SetLocationTop.
            _fractionHypotenuse.SetHorizontalLeft(CType(left + (Me.Width * 0.75), Integer))
        End Sub


        ''' <summary>
        ''' Recomputes every y-coordinate. The base runs along top + Height, the apex sits at top,
        ''' and the altitude spans the full height between them.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)

            ' Set
            Me.Top = top

            ' Lines
            _lineBase.Y1 = top + Me.Height
            _lineBase.Y2 = top + Me.Height
            _lineHeight.Y1 = top
            _lineHeight.Y2 = top + Me.Height
            _lineSide1.Y1 = top + Me.Height
            _lineSide1.Y2 = top
            _lineSide2.Y1 = top
            _lineSide2.Y2 = top + Me.Height

            ' Fractions
            _fractionHeight.SetLocationTop(CType(top + (Me.Height * 0.7) - (_fractionHeight.Height \ 2), Integer))
            ' The base label's bottom edge rests on the base line, so the label is drawn inside
            ' the triangle just above the base.
            _fractionBase.SetLocationTop(top + Me.Height - _fractionBase.Height)
            ' The side label's bottom edge rests at half height, just above the point on the right
            ' side where the label begins horizontally.
            _fractionHypotenuse.SetLocationTop(CType(top + (Me.Height * 0.5) - _fractionHypotenuse.Height, Integer))
        End Sub


        ''' <summary>
        ''' Shifts every part by an offset instead of recomputing the layout, so the relative
        ''' positions set by SetLocationLeft are kept. Those positions must already exist.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            ' Set
            Me.Left = Me.Left + leftAdjustment

            ' Lines
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineHeight.AdjustLocationLeft(leftAdjustment)
            _lineSide1.AdjustLocationLeft(leftAdjustment)
            _lineSide2.AdjustLocationLeft(leftAdjustment)

            ' Fractions
            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub


        ''' <summary>
        ''' This is the vertical counterpart of AdjustLocationLeft. Every line and label moves by
        ''' the same amount, so the labels stay aligned with their edges.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            ' Set
            Me.Top = Me.Top + topAdjustment

            ' Lines
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineHeight.AdjustLocationTop(topAdjustment)
            _lineSide1.AdjustLocationTop(topAdjustment)
            _lineSide2.AdjustLocationTop(topAdjustment)

            ' Fractions
            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub


        ''' <summary>
        ''' Recolours the shape, its four lines and its three labels together, so no part is left in
        ''' the old colour.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As Color)

            ' Set
            Me.Color = color

            ' Lines
            _lineBase.Color = color
            _lineHeight.Color = color
            _lineSide1.Color = color
            _lineSide2.Color = color

            ' Fractions
            _fractionHeight.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionHypotenuse.SetColor(color)
        End Sub


        ''' <summary>
        ''' Lines are drawn before labels, so a label that overlaps an edge paints over it. The
        ''' offsets and zoom go unchanged to every part.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

            ' Lines
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineHeight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide1.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide2.Draw(graphics, offsetLeft, offsetTop, zoom)

            ' Fractions
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub


        ''' <summary>
        ''' MemberwiseClone copies only field references, so each line and label is replaced with
        ''' its own Clone. Without this, moving or recolouring the copy would change the original's
        ''' lines and labels as well.
        ''' </summary>
        Public Overrides Function Clone() As Object

            ' Copy shape information
            Dim triangleIsosceles As ShapeTriangleIsosceles = DirectCast(MyBase.MemberwiseClone(), ShapeTriangleIsosceles)

            ' Copy referenced objects
            triangleIsosceles._lineBase = DirectCast(_lineBase.Clone, XLine)
            triangleIsosceles._lineHeight = DirectCast(_lineHeight.Clone(), XLine)
            triangleIsosceles._lineSide1 = DirectCast(_lineSide1.Clone(), XLine)
            triangleIsosceles._lineSide2 = DirectCast(_lineSide2.Clone(), XLine)
            triangleIsosceles._fractionHeight = DirectCast(_fractionHeight.Clone, XFraction)
            triangleIsosceles._fractionBase = DirectCast(_fractionBase.Clone, XFraction)
            triangleIsosceles._fractionHypotenuse = DirectCast(_fractionHypotenuse.Clone, XFraction)

            Return triangleIsosceles
        End Function

#End Region

    End Class

End Namespace
