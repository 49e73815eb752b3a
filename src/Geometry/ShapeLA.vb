' Models an L-shaped figure: a Width by Height rectangle with a rectangular notch removed from its
' top-right corner, drawn as six line segments and labelled with four fraction labels. SetValues
' must run first, because it fills the notch lengths and label values that positioning, perimeter
' and area all read. A typical sequence is SetValues, then SetMeasurementUnit and
' RefreshStructureFormat, then CalculateDimensions, then SetLocationLeft and SetLocationTop, and
' finally Draw. AcquirePerimeter and AcquireArea parse their numbers back out of the label text
' rather than using the pixel sizes.
#Region "Usings"

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions

#End Region

Namespace Geometry

    Public Class ShapeLA : Inherits Shape

#Region "Member Variables"

        ''' <summary>
        ''' Length as fraction read by user
        ''' </summary>
        Private _fractionWidth As New XFraction

        ''' <summary>
        ''' Height as fraction read by the user
        ''' </summary>
        Private _fractionHeight As New XFraction

        ''' <summary>
        ''' Cut from height as fraction read by the user
        ''' </summary>
        Private _fractionCutHeight As New XFraction

        ''' <summary>
        ''' Cut from width as fraction read by the user
        ''' </summary>
        Private _fractionCutWidth As New XFraction

        ''' <summary>
        ''' Outline segments: the left and bottom edges span the full height and width, while the
        ''' top edge and the right edge each stop at the notch. The two cut lines trace the notch's
        ''' inner corner.
        ''' </summary>
        Private _lineLeft As New XLine
        Private _lineRight As New XLine
        Private _lineTop As New XLine
        Private _lineBottom As New XLine
        Private _lineCutVert As New XLine
        Private _lineCutHoriz As New XLine

        ''' <summary>
        ''' Length of upper L-Area shape -- top
        ''' </summary>
        Private _lengthTop As Integer

        ''' <summary>
        ''' Length of lower L-Area shape - cut vertical
        ''' </summary>
        Private _lengthCutVertical As Integer

        ''' <summary>
        ''' Length of lower L-Area shape - cut horizontal
        ''' </summary>
        Private _lengthCutHorizontal As Integer

#End Region

        ''' <summary>
        ''' Only the Name is set here; every length and label stays at its default until SetValues
        ''' runs.
        ''' </summary>
        Public Sub New()
            Name = "shapeLA"
        End Sub

        ''' <summary>
        ''' Throws ArgumentNullException for a null set. Otherwise it fills the pixel lengths used
        ''' for layout and the four label values used for display and arithmetic.
        ''' </summary>
        Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            Else
                Width = valueSet.ShapeWidth
                Height = valueSet.ShapeHeight
                FractionalValues = valueSet.FractionalValues

                'determine the amounts cut from the shape before establishing line lengths
                _lengthCutVertical = Height * valueSet.CutVertical
                ' The notch sizes are fractions of the full size, and the result is stored in
                ' Integer fields. Example: Width 200 and CutHorizontal 0.25 give a notch 50 wide
                ' and a top edge 150 long.
                _lengthCutHorizontal = Width * valueSet.CutHorizontal
                _lengthTop = Width - _lengthCutHorizontal

                Dim cutHeightOriginal As Decimal
                Dim cutWidthOriginal As Decimal
                Dim heightOriginal As Decimal
                Dim widthOriginal As Decimal

                'perform the array conversion to localize the numerator/denominator values
                Dim values(8) As Decimal
                ' Index 0 holds the scale factor that turns pixel lengths into displayed values.
                ' Indexes 1 to 4 hold the numerators and indexes 5 to 8 hold the denominators,
                ' paired in the order width, height, cut width, cut height.
                values(0) = valueSet.ValuesAdjustment
                values(1) = valueSet.Numerator1
                values(2) = valueSet.Numerator2
                values(3) = valueSet.Numerator3
                values(4) = valueSet.Numerator4
                values(5) = valueSet.Denominator1
                values(6) = valueSet.Denominator2
                values(7) = valueSet.Denominator3
                values(8) = valueSet.Denominator4

                Dim cutHeight As Decimal
                Dim cutWidth As Decimal
                Dim heightValue As Decimal
                Dim widthValue As Decimal

                'determine the dimension values based on the formatting
                'shape dimension values are fractional values for width/height
                'but cut dimension values are integer values
                widthOriginal = Width * values(0)
                ' The notch values are scaled from the stored integer lengths, not from the cut
                ' ratios, so they match what is drawn.
                heightOriginal = Height * values(0)
                cutWidthOriginal = _lengthCutHorizontal * values(0)
                cutHeightOriginal = _lengthCutVertical * values(0)

                ' Convert.ToInt32 rounds a Decimal to the nearest whole number, with ties going to
                ' the even number. The None and Common branches give the same result.
                Select Case FractionalValues
                    Case PerimeterAreaFractionalEnumeration.None
                        widthValue = Convert.ToInt32(widthOriginal)
                        heightValue = Convert.ToInt32(heightOriginal)
                        cutWidth = Convert.ToInt32(cutWidthOriginal)
                        cutHeight = Convert.ToInt32(cutHeightOriginal)

                    Case PerimeterAreaFractionalEnumeration.Decimals
                        ' In decimal mode the rounded value is read as tenths. For example, a
                        ' scaled width of 37.4 rounds to 37 and becomes 3.7.
                        widthValue = Convert.ToInt32(widthOriginal) * 0.1
                        heightValue = Convert.ToInt32(heightOriginal) * 0.1
                        cutWidth = Convert.ToInt32(cutWidthOriginal) * 0.1
                        cutHeight = Convert.ToInt32(cutHeightOriginal) * 0.1

                    Case PerimeterAreaFractionalEnumeration.Common
                        widthValue = Convert.ToInt32(widthOriginal)
                        heightValue = Convert.ToInt32(heightOriginal)
                        cutWidth = Convert.ToInt32(cutWidthOriginal)
                        cutHeight = Convert.ToInt32(cutHeightOriginal)

                End Select

                ' XFraction.SetValues takes the numerator, then the denominator, then the whole
                ' part. Each label takes its numerator and denominator from the same index pair.
                _fractionWidth.SetValues(values(1), values(5), widthValue)
                _fractionHeight.SetValues(values(2), values(6), heightValue)
                _fractionCutWidth.SetValues(values(3), values(7), cutWidth)
                _fractionCutHeight.SetValues(values(4), values(8), cutHeight)
            End If
        End Sub

        ''' <summary>
        ''' Gives all four labels the same unit text.
        ''' </summary>
        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            _fractionWidth.Unit.Text = measurementUnit
            _fractionHeight.Unit.Text = measurementUnit
            _fractionCutWidth.Unit.Text = measurementUnit
            _fractionCutHeight.Unit.Text = measurementUnit
        End Sub

        ''' <summary>
        ''' The perimeter is twice the width plus twice the height. Cutting a rectangle from one
        ''' corner removes as much edge as the cut lines add back, so an L-shape has the same
        ''' perimeter as its bounding rectangle.
        ''' </summary>
        Public Overrides Function AcquirePerimeter() As XFraction
            Dim denominatorResult As Integer
            Dim numeratorResult As Integer
            Dim perimeter As XFraction
            Dim perimeterValue As Decimal

            Select Case FractionalValues
                ' In these modes only the whole-number text is used, so the numerator and
                ' denominator of the result stay zero.
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals

                    ' CDec and CInt parse the label text. Text that is not numeric throws instead
                    ' of returning zero.
                    Dim w As Decimal = CDec(_fractionWidth.WholeNumber.Text)
                    Dim h As Decimal = CDec(_fractionHeight.WholeNumber.Text)
                    perimeterValue = (h + w + h + w)

                Case PerimeterAreaFractionalEnumeration.Common
                    ' In common-fraction mode each side becomes a mixed number built from the
                    ' label's numerator, denominator and whole-part text.
                    Dim w As Integer = CInt(_fractionWidth.WholeNumber.Text)
                    Dim n As Integer = CInt(_fractionWidth.Numerator.Text)
                    Dim d As Integer = CInt(_fractionWidth.Denominator.Text)
                    Dim lfWidth = New Fraction(n, d, w)

                    Dim h As Integer = CInt(_fractionHeight.WholeNumber.Text)
                    n = CInt(_fractionHeight.Numerator.Text)
                    d = CInt(_fractionHeight.Denominator.Text)
                    Dim lfHeight = New Fraction(n, d, h)

                    Dim lfPerimeter = lfHeight + lfWidth + lfHeight + lfWidth
                    ' The sum is normalized before its numerator, denominator and whole part are
                    ' copied into the result.
                    lfPerimeter.Normalize(True)
                    numeratorResult = lfPerimeter.Numerator
                    denominatorResult = lfPerimeter.Denominator
                    perimeterValue = lfPerimeter.WholeNumber
            End Select

            perimeter = New XFraction
            perimeter.SetValues(numeratorResult, denominatorResult, perimeterValue)
            Return perimeter
        End Function

        ''' <summary>
        ''' The area is the full rectangle minus the notch. For example, a 10 by 8 shape with a 3 by
        ''' 2 notch gives 80 − 6 = 74.
        ''' </summary>
        Public Overrides Function AcquireArea() As XFraction
            Dim areaDenominator As Integer
            Dim areaNumerator As Integer
            Dim areaWhole As Decimal
            Dim area As XFraction

            Select Case FractionalValues
                ' As with the perimeter, these modes leave the numerator and denominator of the
                ' result at zero.
                Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
                    Dim wInner As Decimal = CDec(_fractionWidth.WholeNumber.Text)
                    Dim hInner As Decimal = CDec(_fractionHeight.WholeNumber.Text)
                    Dim wOuter As Decimal = CDec(_fractionCutWidth.WholeNumber.Text)
                    Dim hOuter As Decimal = CDec(_fractionCutHeight.WholeNumber.Text)
                    areaWhole = (wInner * hInner) - (wOuter * hOuter)

                Case PerimeterAreaFractionalEnumeration.Common
                    Dim w As Integer = CInt(_fractionWidth.WholeNumber.Text)
                    Dim n As Integer = CInt((_fractionWidth.Numerator.Text))
                    Dim d As Integer = CInt(_fractionWidth.Denominator.Text)
                    Dim lfWidth = New Fraction(n, d, w)

                    Dim h As Integer = CInt(_fractionHeight.WholeNumber.Text)
                    n = CInt(_fractionHeight.Numerator.Text)
                    d = CInt(_fractionHeight.Denominator.Text)
                    Dim lfHeight = New Fraction(n, d, h)

                    w = CInt(_fractionCutWidth.WholeNumber.Text)
                    n = CInt(_fractionCutWidth.Numerator.Text)
                    d = CInt(_fractionCutWidth.Denominator.Text)
                    Dim lfCutWidth = New Fraction(n, d, w)

                    h = CInt(_fractionCutHeight.WholeNumber.Text)
                    n = CInt(_fractionCutHeight.Numerator.Text)
                    d = CInt(_fractionCutHeight.Denominator.Text)
                    Dim lfCutHeight = New Fraction(n, d, h)

                    ' The notch product and the rectangle product are each normalized before the
                    ' subtraction, and the difference is normalized again before its parts are
                    ' read.
                    Dim lfCut = lfCutWidth * lfCutHeight
                    lfCut.Normalize(True)
                    Dim lfArea = lfWidth * lfHeight

                    lfArea.Normalize(True)
                    Dim lfNewArea = lfArea - lfCut
                    lfNewArea.Normalize(True)
                    areaNumerator = lfNewArea.Numerator
                    areaDenominator = lfNewArea.Denominator
                    areaWhole = lfNewArea.WholeNumber
            End Select

            area = New XFraction
            area.SetValues(areaNumerator, areaDenominator, areaWhole)
            Return area
        End Function

        ''' <summary>
        ''' A null font is replaced with Arial 12, but reducedFont is passed on unchanged.
        ''' </summary>
        Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As System.Drawing.Color)
            If font Is Nothing Then
                font = Utilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)
            End If

            _fractionWidth.Update(font, reducedFont, color, keyColor)
            _fractionHeight.Update(font, reducedFont, color, keyColor)
            _fractionCutWidth.Update(font, reducedFont, color, keyColor)
            _fractionCutHeight.Update(font, reducedFont, color, keyColor)
        End Sub

        ''' <summary>
        ''' The labels are measured first. The shape's outer size is then taken only from Width and
        ''' Height, so labels that extend past the outline do not enlarge it.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionWidth.CalculateDimensions()
            _fractionHeight.CalculateDimensions()
            _fractionCutWidth.CalculateDimensions()
            _fractionCutHeight.CalculateDimensions()


            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        ''' <summary>
        ''' The notch begins at left + _lengthTop, so this must follow SetValues. Label centring
        ''' reads each label's current Width, so the labels should be measured by
        ''' CalculateDimensions beforehand.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            'Left Line
            _lineLeft.X1 = left
            _lineLeft.X2 = left

            'Right Line
            _lineRight.X1 = (left + Width)
            _lineRight.X2 = (left + Width)

            'Top Line
            _lineTop.X1 = left
            _lineTop.X2 = left + _lengthTop

            'Bottom Line
            _lineBottom.X1 = left
            _lineBottom.X2 = left + Width

            'Cut Line -- Veritcal
            _lineCutVert.X1 = left + _lengthTop
            _lineCutVert.X2 = left + _lengthTop

            'Cut Line -- Horizontal
            _lineCutHoriz.X1 = left + _lengthTop
            ' The horizontal cut line runs from the notch's inner corner to the right edge.
            _lineCutHoriz.X2 = left + Width

            'set INNER height fraction
            _fractionHeight.SetHorizontalLeft(left)

            'center INNER width fraction
            _fractionWidth.SetHorizontalLeft((left + (Width \ 2)) - (_fractionWidth.Width \ 2))

            'set OUTER height fraction
            _fractionCutHeight.SetHorizontalLeft(left + _lengthTop)

            'center OUTER width fraction
            _fractionCutWidth.SetHorizontalLeft((left + _lengthTop + (_lengthCutHorizontal \ 2)) - (_fractionCutWidth.Width \ 2))
        End Sub

        ''' <summary>
        ''' Vertically, the right edge starts below the notch and the vertical cut line ends where
        ''' it starts.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            'Left Line
            _lineLeft.Y1 = top
            _lineLeft.Y2 = top + Height

            'Right Line
            _lineRight.Y1 = top + _lengthCutVertical
            _lineRight.Y2 = top + Height

            'Top Line
            _lineTop.Y1 = top
            _lineTop.Y2 = top

            'Bottom Line
            _lineBottom.Y1 = top + Height
            _lineBottom.Y2 = top + Height

            'Cut Line -- Vertical
            _lineCutVert.Y1 = top
            _lineCutVert.Y2 = (top + _lengthCutVertical)

            'Cut Line -- Horizontal
            _lineCutHoriz.Y1 = top + _lengthCutVertical
            _lineCutHoriz.Y2 = top + _lengthCutVertical

            'center INNER height fraction
            _fractionHeight.SetLocationTop((top + (Height \ 2)) - (_fractionHeight.Height \ 2))

            'set INNER width fraction
            _fractionWidth.SetLocationTop(top + Height - _fractionWidth.Height)

            'center OUTER height fraction
            _fractionCutHeight.SetLocationTop((top + (_lengthCutVertical \ 2)) - (_fractionCutHeight.Height \ 2))

            'set OUTER width fraction
            _fractionCutWidth.SetLocationTop((top + (_lengthCutVertical)))
        End Sub

        ''' <summary>
        ''' Shifts every part by the same offset instead of recalculating from the lengths, so the
        ''' relative layout is kept without running SetValues again.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment

            _lineLeft.AdjustLocationLeft(leftAdjustment)
            _lineRight.AdjustLocationLeft(leftAdjustment)
            _lineTop.AdjustLocationLeft(leftAdjustment)
            _lineBottom.AdjustLocationLeft(leftAdjustment)
            _lineCutVert.AdjustLocationLeft(leftAdjustment)
            _lineCutHoriz.AdjustLocationLeft(leftAdjustment)

            _fractionHeight.AdjustLocationLeft(leftAdjustment)
            _fractionWidth.AdjustLocationLeft(leftAdjustment)
            _fractionCutHeight.AdjustLocationLeft(leftAdjustment)
            _fractionCutWidth.AdjustLocationLeft(leftAdjustment)
        End Sub

        ''' <summary>
        ''' Applies the same vertical offset to the shape, its six lines and its four labels.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment

            _lineLeft.AdjustLocationTop(topAdjustment)
            _lineRight.AdjustLocationTop(topAdjustment)
            _lineTop.AdjustLocationTop(topAdjustment)
            _lineBottom.AdjustLocationTop(topAdjustment)
            _lineCutVert.AdjustLocationTop(topAdjustment)
            _lineCutHoriz.AdjustLocationTop(topAdjustment)

            _fractionHeight.AdjustLocationTop(topAdjustment)
            _fractionWidth.AdjustLocationTop(topAdjustment)
            _fractionCutHeight.AdjustLocationTop(topAdjustment)
            _fractionCutWidth.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' Uses one colour for the outline and all four labels.
        ''' </summary>
        Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
            Me.Color = color

            _lineLeft.Color = color
            _lineRight.Color = color
            _lineTop.Color = color
            _lineBottom.Color = color
            _lineCutVert.Color = color
            _lineCutHoriz.Color = color

            _fractionHeight.SetColor(color)
            _fractionWidth.SetColor(color)
            _fractionCutHeight.SetColor(color)
            _fractionCutWidth.SetColor(color)
        End Sub

        ''' <summary>
        ''' All lines are drawn before the labels, so where they overlap the labels paint over the
        ''' outline. The same offset and zoom are passed to every part.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            _lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)

            'fraction
            _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub

#Region "ICloneable"

        ''' <summary>
        ''' MemberwiseClone copies the integer lengths and the references. Each line and label
        ''' reference is then replaced with the result of that object's own Clone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim s As ShapeLA = DirectCast(MyBase.MemberwiseClone(), ShapeLA)

            s._lineLeft = DirectCast(_lineLeft.Clone(), XLine)
            s._lineRight = DirectCast(_lineRight.Clone(), XLine)
            s._lineTop = DirectCast(_lineTop.Clone(), XLine)
            s._lineBottom = DirectCast(_lineBottom.Clone(), XLine)
            s._lineCutVert = DirectCast(_lineCutVert.Clone(), XLine)
            s._lineCutHoriz = DirectCast(_lineCutHoriz.Clone(), XLine)

            s._fractionHeight = DirectCast(_fractionHeight.Clone(), XFraction)
            s._fractionWidth = DirectCast(_fractionWidth.Clone(), XFraction)
            s._fractionCutHeight = DirectCast(_fractionCutHeight.Clone(), XFraction)
            s._fractionCutWidth = DirectCast(_fractionCutWidth.Clone(), XFraction)

            Return s
        End Function

#End Region

    End Class

End Namespace
