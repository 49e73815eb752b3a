' Models a rectangle with a rectangular notch cut from its bottom-left corner, for perimeter and
' area exercises. SetValues turns the cut ratios into drawing lengths and fills four XFraction
' labels: outer width, outer height, notch width and notch height. AcquirePerimeter uses only the
' outer labels, while AcquireArea subtracts the notch product from the outer product.
' SetLocationLeft and SetLocationTop compute the six XLine edges and the label positions from the
' lengths stored by SetValues, so SetValues has to come first. The Adjust methods, SetColor, Draw
' and Clone each walk the same ten lines and labels.
#Region "Imports"

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions
#End Region

Namespace Geometry

  Public Class ShapeLB
    Inherits Shape

#Region "Attributes"

    ''' <summary>
    ''' Outer width and height labels; the perimeter and area are computed from their texts.
    ''' </summary>
    Private _fractionWidth As New XFraction
    Private _fractionHeight As New XFraction
    ''' <summary>
    ''' Notch height and width labels; only AcquireArea reads them.
    ''' </summary>
    Private _fractionCutHeight As New XFraction
    Private _fractionCutWidth As New XFraction
    ''' <summary>
    ''' The six outline edges are left, right, top and bottom, plus the notch's vertical and
    ''' horizontal edges. The left and bottom edges are shortened by the notch.
    ''' </summary>
    Private _lineLeft As New XLine
    Private _lineRight As New XLine
    Private _lineTop As New XLine
    Private _lineBottom As New XLine
    Private _lineCutVert As New XLine
    Private _lineCutHoriz As New XLine
    ''' <summary>
    ''' Drawn length of the left edge, equal to Height minus the notch height.
    ''' </summary>
    Private _lengthLeft As Int32
    ''' <summary>
    ''' Notch height in drawing units, Height times CutVertical.
    ''' </summary>
    Private _lengthCutVertical As Int32
    ''' <summary>
    ''' Notch width in drawing units, Width times CutHorizontal.
    ''' </summary>
    Private _lengthCutHorizontal As Int32

#End Region

#Region "Construction"

    Public Sub New()
      Name = "shapeLB"
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Example: Width 150, Height 100, CutHorizontal 0.5 and CutVertical 0.4 give a notch 75 wide
    ''' and 40 tall and a left edge of 60. All four lengths are then scaled and rounded per
    ''' FractionalValues.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
      If valueSet Is Nothing Then
        Throw New ArgumentNullException("valueSet")
      End If

      Width = valueSet.ShapeWidth
      Height = valueSet.ShapeHeight
      FractionalValues = valueSet.FractionalValues

      ' CInt rounds halves to even, so a ratio of 0.25 on Height 10 gives 2, not 3.
      _lengthCutVertical = CInt(Height * valueSet.CutVertical)
      _lengthCutHorizontal = CInt(Width * valueSet.CutHorizontal)
      _lengthLeft = Height - _lengthCutVertical

      Dim adjustment, height2, length, length2, heightScaled As Decimal
      Dim numerator1, numerator2, numerator3, numerator4 As Int32
      Dim denominator1, denominator2, denominator3, denominator4 As Int32

      adjustment = valueSet.ValuesAdjustment
      numerator1 = valueSet.Numerator1
      numerator2 = valueSet.Numerator2
      numerator3 = valueSet.Numerator3
      numerator4 = valueSet.Numerator4
      denominator1 = valueSet.Denominator1
      denominator2 = valueSet.Denominator2
      denominator3 = valueSet.Denominator3
      denominator4 = valueSet.Denominator4

      Dim length1, height1, height3, length3 As Decimal

      ' The notch sides are scaled by the same ValuesAdjustment as the outer sides. With
      ' adjustment 0.1, a 150 by 100 shape with a 75 by 40 notch gives labels 15, 10, 8 and 4,
      ' because 7.5 rounds to the even 8.
      length = Width * adjustment
      heightScaled = Height * adjustment
      length2 = _lengthCutHorizontal * adjustment
      height2 = _lengthCutVertical * adjustment

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None
          length1 = CInt(length)
          height1 = CInt(heightScaled)
          length3 = CInt(length2)
          height3 = CInt(height2)

        ' Decimals mode keeps one decimal place, so the same shape reads 1.5, 1, 0.8 and 0.4.
        Case PerimeterAreaFractionalEnumeration.Decimals
          length1 = CDec(CInt(length) * 0.1)
          height1 = CDec(CInt(heightScaled) * 0.1)
          length3 = CDec(CInt(length2) * 0.1)
          height3 = CDec(CInt(height2) * 0.1)

        Case PerimeterAreaFractionalEnumeration.Common
          length1 = CInt(length)
          height1 = CInt(heightScaled)
          length3 = CInt(length2)
          height3 = CInt(height2)

      End Select

      ' Fraction parts 1 and 2 of the value set go to the outer sides, and parts 3 and 4 go to the
      ' notch width and height.
      _fractionWidth.SetValues(numerator1, denominator1, length1)
      _fractionHeight.SetValues(numerator2, denominator2, height1)
      _fractionCutWidth.SetValues(numerator3, denominator3, length3)
      _fractionCutHeight.SetValues(numerator4, denominator4, height3)
    End Sub


    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
      _fractionWidth.Unit.Text = measurementUnit
      _fractionHeight.Unit.Text = measurementUnit
      _fractionCutWidth.Unit.Text = measurementUnit
      _fractionCutHeight.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Only the outer sides are used. The notch's two edges together restore exactly the lengths it
    ''' removes from the bottom and left edges, so the outline's perimeter equals that of the full
    ''' rectangle. In None and Decimals mode numerator and denominator stay zero.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFraction
      Dim denominator, numerator As Int32
      Dim calculated As Decimal

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
          Dim widthValue, heightValue As Decimal

          widthValue = CDec(_fractionWidth.WholeNumber.Text)
          heightValue = CDec(_fractionHeight.WholeNumber.Text)
          calculated = heightValue + widthValue + heightValue + widthValue

        ' Builds mixed Fractions from the outer label texts and sums them with the Fraction
        ' operators, as in the other modes.
        Case PerimeterAreaFractionalEnumeration.Common
          Dim denominatorWidth, denominatorHeight As Int32
          Dim wholeWidth, wholeHeight As Int32
          Dim numeratorWidth, numeratorHeight As Int32
          Dim fractionWidth, fractionHeight, result As Fraction

          wholeWidth = CInt(_fractionWidth.WholeNumber.Text)
          numeratorWidth = CInt(_fractionWidth.Numerator.Text)
          denominatorWidth = CInt(_fractionWidth.Denominator.Text)
          fractionWidth = New Fraction(numeratorWidth, denominatorWidth, wholeWidth)

          wholeHeight = CInt(_fractionHeight.WholeNumber.Text)
          numeratorHeight = CInt(_fractionHeight.Numerator.Text)
          denominatorHeight = CInt(_fractionHeight.Denominator.Text)
          fractionHeight = New Fraction(numeratorHeight, denominatorHeight, wholeHeight)

          result = fractionHeight + fractionWidth + fractionHeight + fractionWidth
          result.Normalize(True)

          numerator = result.Numerator
          denominator = result.Denominator
          calculated = CDec(result.WholeNumber)

      End Select

      Dim acquired As New XFraction
      acquired.SetValues(numerator, denominator, calculated)
      Return acquired
    End Function

    ''' <summary>
    ''' Outer area minus notch area. Example: labels 15 and 10 with a notch of 8 by 4 give 150 − 32
    ''' = 118.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFraction
      Dim calculated As Decimal
      Dim numerator, denominator As Int32

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None, PerimeterAreaFractionalEnumeration.Decimals
          Dim widthValue, heightValue, widthCut, heightCut As Decimal

          widthValue = CDec(_fractionWidth.WholeNumber.Text)
          heightValue = CDec(_fractionHeight.WholeNumber.Text)
          widthCut = CDec(_fractionCutWidth.WholeNumber.Text)
          heightCut = CDec(_fractionCutHeight.WholeNumber.Text)

          calculated = (widthValue * heightValue) - (widthCut * heightCut)

        ' Both products are normalised before the subtraction, and the difference is normalised
        ' again. Example: 3 1/2 by 2 gives 7, and a 1 1/2 by 1 notch leaves 5 1/2.
        Case PerimeterAreaFractionalEnumeration.Common
          Dim denominatorWidth, denominatorHeight, denominatorCutWidth, denominatorCutHeight As Int32
          Dim wholeWidth, wholeHeight, wholeCutWidth, wholeCutHeight As Int32
          Dim numeratorWidth, numeratorHeight, numeratorCutWidth, numeratorCutHeight As Int32
          Dim fractionWidth, fractionHeight, fractionCutWidth, fractionCutHeight, squareCut, squareTotal, result As Fraction

          wholeWidth = CInt(_fractionWidth.WholeNumber.Text)
          numeratorWidth = CInt(_fractionWidth.Numerator.Text)
          denominatorWidth = CInt(_fractionWidth.Denominator.Text)
          fractionWidth = New Fraction(numeratorWidth, denominatorWidth, wholeWidth)

          wholeHeight = CInt(_fractionHeight.WholeNumber.Text)
          numeratorHeight = CInt(_fractionHeight.Numerator.Text)
          denominatorHeight = CInt(_fractionHeight.Denominator.Text)
          fractionHeight = New Fraction(numeratorHeight, denominatorHeight, wholeHeight)

          wholeCutWidth = CInt(_fractionCutWidth.WholeNumber.Text)
          numeratorCutWidth = CInt(_fractionCutWidth.Numerator.Text)
          denominatorCutWidth = CInt(_fractionCutWidth.Denominator.Text)
          fractionCutWidth = New Fraction(numeratorCutWidth, denominatorCutWidth, wholeCutWidth)

          wholeCutHeight = CInt(_fractionCutHeight.WholeNumber.Text)
          numeratorCutHeight = CInt(_fractionCutHeight.Numerator.Text)
          denominatorCutHeight = CInt(_fractionCutHeight.Denominator.Text)
          fractionCutHeight = New Fraction(numeratorCutHeight, denominatorCutHeight, wholeCutHeight)

          squareCut = fractionCutWidth * fractionCutHeight
          squareCut.Normalize(True)
          squareTotal = fractionWidth * fractionHeight
          squareTotal.Normalize(True)

          result = squareTotal - squareCut
          result.Normalize(True)

          numerator = result.Numerator
          denominator = result.Denominator
          calculated = CDec(result.WholeNumber)

      End Select

      Dim acquired As New XFraction
      acquired.SetValues(numerator, denominator, calculated)
      Return acquired
    End Function

    ''' <summary>
    ''' A missing main font falls back to a 12 pt regular Arial worksheet font. All four labels
    ''' receive the same format.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
      If font Is Nothing Then
        font = Utilities.GetSafeWorksheetFont("Arial", 12.0!, FontStyle.Regular)
      End If

      _fractionWidth.Update(font, reducedFont, color, keyColor)
      _fractionHeight.Update(font, reducedFont, color, keyColor)
      _fractionCutWidth.Update(font, reducedFont, color, keyColor)
      _fractionCutHeight.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' The outer size is the full Width by Height box; the notch does not shrink the bounds.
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
    ''' Sets the x coordinates of the edges. The bottom edge starts at the notch's right side, and
    ''' the notch's horizontal edge runs from the left edge to that point. Example: left 10, Width
    ''' 150 and a 75 notch put the bottom edge from 85 to 160 and the notch's vertical edge at 85.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Int32)
      Me.Left = left

      _lineLeft.X1 = left
      _lineLeft.X2 = left
      _lineRight.X1 = left + Width
      _lineRight.X2 = left + Width
      _lineTop.X1 = left
      _lineTop.X2 = left + Width
      _lineBottom.X1 = left + _lengthCutHorizontal
      _lineBottom.X2 = left + Width
      _lineCutVert.X1 = left + _lengthCutHorizontal
      _lineCutVert.X2 = left + _lengthCutHorizontal
      _lineCutHoriz.X1 = left
      _lineCutHoriz.X2 = left + _lengthCutHorizontal

      ' The height label is right-aligned inside the right edge and the width label is centred.
      ' The notch height label is right-aligned against the notch's vertical edge, and the notch
      ' width label is centred over the notch's span.
      _fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
      _fractionWidth.SetHorizontalLeft(left + (Width \ 2) - (_fractionWidth.Width \ 2))
      _fractionCutHeight.SetHorizontalLeft(left + _lengthCutHorizontal - _fractionCutHeight.Width)
      _fractionCutWidth.SetHorizontalLeft(left + (_lengthCutHorizontal \ 2) - (_fractionCutWidth.Width \ 2))
    End Sub

    ''' <summary>
    ''' Sets the y coordinates of the edges. The left edge stops where the notch begins, both notch
    ''' edges meet at top + _lengthLeft, and the notch's vertical edge runs from there to the
    ''' bottom. Example: top 20, Height 100 and _lengthLeft 60 end the left edge at 80 and place the
    ''' bottom edge at 120.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Int32)
      Me.Top = top

      _lineLeft.Y1 = top
      _lineLeft.Y2 = top + _lengthLeft
      _lineRight.Y1 = top
      _lineRight.Y2 = top + Height
      _lineTop.Y1 = top
      _lineTop.Y2 = top
      _lineBottom.Y1 = top + Height
      _lineBottom.Y2 = top + Height
      _lineCutVert.Y1 = top + _lengthLeft
      _lineCutVert.Y2 = top + Height
      _lineCutHoriz.Y1 = top + _lengthLeft
      _lineCutHoriz.Y2 = top + _lengthLeft

      ' The width label sits at the top edge and the height label is centred on the right edge.
      ' The notch height label is centred on the notch's vertical edge, and the notch width label
      ' rests just above the notch's horizontal edge.
      _fractionHeight.SetLocationTop(top + (Height \ 2) - (_fractionHeight.Height \ 2))
      _fractionWidth.SetLocationTop(top)
      _fractionCutHeight.SetLocationTop(top + _lengthLeft + (_lengthCutVertical \ 2) - (_fractionCutHeight.Height \ 2))
      _fractionCutWidth.SetLocationTop(top + _lengthLeft - _fractionCutWidth.Height)
    End Sub

    ''' <summary>
    ''' Every line and label gets the same delta. A new edge or label also has to be added here and
    ''' in AdjustLocationTop, SetColor, Draw and Clone, or it will drift or be shared.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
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

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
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
    ''' The shape colour is stored and pushed to all six edges and all four labels.
    ''' </summary>
    Public Overrides Sub SetColor(ByVal color As Color)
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
    ''' Edges are drawn first and labels after them, so label text paints over the lines; each XLine
    ''' applies zoom and offsets itself.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

      _lineLeft.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineRight.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineTop.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineBottom.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineCutVert.Draw(graphics, offsetLeft, offsetTop, zoom)
      _lineCutHoriz.Draw(graphics, offsetLeft, offsetTop, zoom)

      _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      _fractionCutHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      _fractionCutWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
    End Sub

    Public Overrides Function Clone() As Object
      ' MemberwiseClone shares every line and label, so each one is replaced with its own clone
      ' and moving the copy leaves the original in place.
      Dim s As ShapeLB = CType(MyBase.MemberwiseClone(), ShapeLB)
      ' now do custom copying for the fields that need to be changed...
      s._lineLeft = CType(_lineLeft.Clone(), XLine)
      s._lineRight = CType(_lineRight.Clone(), XLine)
      s._lineTop = CType(_lineTop.Clone(), XLine)
      s._lineBottom = CType(_lineBottom.Clone(), XLine)
      s._lineCutVert = CType(_lineCutVert.Clone(), XLine)
      s._lineCutHoriz = CType(_lineCutHoriz.Clone(), XLine)
      s._fractionHeight = CType(_fractionHeight.Clone(), XFraction)
      s._fractionWidth = CType(_fractionWidth.Clone(), XFraction)
      s._fractionCutHeight = CType(_fractionCutHeight.Clone(), XFraction)
      s._fractionCutWidth = CType(_fractionCutWidth.Clone(), XFraction)
      Return s
    End Function

#End Region

  End Class
End Namespace
