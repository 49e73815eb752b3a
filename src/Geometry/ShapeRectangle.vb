' Models a plain rectangle for perimeter and area exercises. SetValues scales the drawing width
' and height from a PerimeterAreaValueSet into two XFraction labels. AcquirePerimeter and
' AcquireArea read those labels back and compute answers in whole, decimal or common-fraction
' form, depending on FractionalValues. Layout runs through CalculateDimensions and then
' SetLocationLeft and SetLocationTop, which pin the height label to the right edge and the width
' label to the bottom edge. The Adjust methods move the outline and both labels by the same delta,
' and Clone gives each copy its own labels.
#Region "Imports"

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Fractions
#End Region

Namespace Geometry

  Public Class ShapeRectangle
    Inherits Shape

#Region "Attributes"

    ''' <summary>
    ''' Label for the horizontal side. Its WholeNumber, Numerator and Denominator texts are what
    ''' AcquirePerimeter and AcquireArea read back, so SetValues has to run before either of them.
    ''' </summary>
    Private _fractionWidth As New XFraction
    ''' <summary>
    ''' Label for the vertical side, filled and read back the same way as the width label.
    ''' </summary>
    Private _fractionHeight As New XFraction

#End Region

#Region "Construction"

    Public Sub New()
      MyBase.New()
      Name = "rectangle"
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Each side is multiplied by ValuesAdjustment and rounded with CInt, which rounds halves to
    ''' even. Example: Width 120 and adjustment 0.25 give 30, shown as 30 in None and Common mode
    ''' and as 3 in Decimals mode. Numerators and denominators are copied from the value set as
    ''' given; they are not derived from the drawing size.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
      If valueSet Is Nothing Then
        Throw New ArgumentNullException("valueSet")
      End If

      Width = valueSet.ShapeWidth
      Height = valueSet.ShapeHeight
      FractionalValues = valueSet.FractionalValues

      Dim adjustment, heightScaled, length As Decimal
      Dim numerator1, numerator2 As Int32
      Dim denominator1, denominator2 As Int32

      adjustment = valueSet.ValuesAdjustment
      numerator1 = valueSet.Numerator1
      numerator2 = valueSet.Numerator2
      denominator1 = valueSet.Denominator1
      denominator2 = valueSet.Denominator2

      Dim length1, height1 As Decimal

      length = Width * adjustment
      heightScaled = Height * adjustment

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None
          length1 = CInt(length)
          height1 = CInt(heightScaled)

        ' The rounded value is multiplied by 0.1 as a Double and converted back to Decimal,
        ' keeping one decimal place, so 37 becomes 3.7.
        Case PerimeterAreaFractionalEnumeration.Decimals
          length1 = CDec(CInt(length) * 0.1)
          height1 = CDec(CInt(heightScaled) * 0.1)

        ' Common mode keeps the whole part exactly as in None mode; the fractional part comes only
        ' from the numerator and denominator passed below.
        Case PerimeterAreaFractionalEnumeration.Common
          length1 = CInt(length)
          height1 = CInt(heightScaled)

      End Select

      _fractionWidth.SetValues(numerator1, denominator1, length1)
      _fractionHeight.SetValues(numerator2, denominator2, height1)
    End Sub


    Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
      _fractionWidth.Unit.Text = measurementUnit
      _fractionHeight.Unit.Text = measurementUnit
    End Sub

    ''' <summary>
    ''' Adds each side twice. In None and Decimals mode only the whole-number texts are parsed, so
    ''' numerator and denominator stay at their default of zero in the returned XFraction. CDec and
    ''' CInt throw if a label text is not numeric.
    ''' </summary>
    Public Overrides Function AcquirePerimeter() As XFraction
      Dim denominator, numerator As Int32
      Dim calculated As Decimal

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None
          calculated = CDec(_fractionWidth.WholeNumber.Text) + CDec(_fractionHeight.WholeNumber.Text) + CDec(_fractionWidth.WholeNumber.Text) + CDec(_fractionHeight.WholeNumber.Text)

        Case PerimeterAreaFractionalEnumeration.Decimals
          calculated = CDec(_fractionWidth.WholeNumber.Text) + CDec(_fractionHeight.WholeNumber.Text) + CDec(_fractionWidth.WholeNumber.Text) + CDec(_fractionHeight.WholeNumber.Text)

        ' The label parts are rebuilt as mixed Fractions and added with the Fraction operators.
        ' For example, width 3 1/2 and height 2 1/4 sum to 11 1/2. Normalize(True) runs before the
        ' parts are read out.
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

          result = fractionWidth + fractionHeight + fractionWidth + fractionHeight
          result.Normalize(True)

          numerator = result.Numerator
          denominator = result.Denominator
          calculated = CDec(result.WholeNumber)

      End Select

      ' A new XFraction is built on every call, and no unit or font is applied to it here.
      Dim acquired As New XFraction
      acquired.SetValues(numerator, denominator, calculated)
      Return acquired
    End Function

    ''' <summary>
    ''' Multiplies width by height using the same branches as AcquirePerimeter. In Common mode, 3
    ''' 1/2 by 2 1/4 gives 7 7/8. In the other modes numerator and denominator again stay zero.
    ''' </summary>
    Public Overrides Function AcquireArea() As XFraction
      Dim calculated As Decimal
      Dim denominator, numerator As Int32

      Select Case FractionalValues

        Case PerimeterAreaFractionalEnumeration.None
          calculated = CDec(_fractionWidth.WholeNumber.Text) * CDec(_fractionHeight.WholeNumber.Text)

        Case PerimeterAreaFractionalEnumeration.Decimals
          calculated = CDec(_fractionWidth.WholeNumber.Text) * CDec(_fractionHeight.WholeNumber.Text)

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

          result = fractionWidth * fractionHeight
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
    ''' A missing main font falls back to a 12 pt regular Arial worksheet font. The other arguments
    ''' are passed to both labels as given.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
      If font Is Nothing Then
        font = Utilities.GetSafeWorksheetFont("Arial", 12.0!, FontStyle.Regular)
      End If

      _fractionWidth.Update(font, reducedFont, color, keyColor)
      _fractionHeight.Update(font, reducedFont, color, keyColor)
    End Sub

    ''' <summary>
    ''' Measures both labels, then makes the outer size equal to the rectangle itself. The labels
    ''' are placed inside the outline, so they do not widen the bounds. SetLocationLeft and
    ''' SetLocationTop read the labels' Width and Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
      _fractionWidth.CalculateDimensions()
      _fractionHeight.CalculateDimensions()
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
    ''' Right-aligns the height label against the right edge and centres the width label, using
    ''' integer division. Example: left 10, Width 100 and label widths of 30 put the height label at
    ''' 80 and the width label at 45.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Int32)
      Me.Left = left
      _fractionHeight.SetHorizontalLeft(left + Width - _fractionHeight.Width)
      _fractionWidth.SetHorizontalLeft(left + (Width \ 2) - (_fractionWidth.Width \ 2))
    End Sub

    ''' <summary>
    ''' Centres the height label vertically and rests the width label on the bottom edge from
    ''' inside. Example: top 20, Height 60 and label heights of 14 put the height label at 43 and
    ''' the width label at 66.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Int32)
      Me.Top = top
      _fractionHeight.SetLocationTop(top + (Height \ 2) - (_fractionHeight.Height \ 2))
      _fractionWidth.SetLocationTop(top + Height - _fractionWidth.Height)
    End Sub

    ''' <summary>
    ''' The same delta goes to the shape and both labels, so the offsets set by SetLocationLeft are
    ''' kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
      Me.Left += leftAdjustment
      _fractionHeight.AdjustLocationLeft(leftAdjustment)
      _fractionWidth.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
      Me.Top += topAdjustment
      _fractionHeight.AdjustLocationTop(topAdjustment)
      _fractionWidth.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Sub SetColor(ByVal color As Color)
      Me.Color = color
      _fractionHeight.SetColor(color)
      _fractionWidth.SetColor(color)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
      If graphics Is Nothing Then
        Throw New ArgumentNullException("graphics")
      End If

      If stringFormat Is Nothing Then
        Throw New ArgumentNullException("stringFormat")
      End If

      ' Pen width and position both scale with zoom, and the offset is subtracted after scaling.
      ' Example: Left 50, zoom 2 and offsetLeft 30 give x 70.
      Dim pen As New Pen(Color, 1.0F * zoom)
      Dim drawWidth, drawHeight As Single
      Dim x As Single = (Left * zoom) - offsetLeft
      Dim y As Single = (Top * zoom) - offsetTop
      drawWidth = Me.Width * zoom
      drawHeight = Me.Height * zoom

      graphics.DrawRectangle(pen, x, y, drawWidth, drawHeight)
      ' Labels are drawn after the outline, so their text is painted on top of it.
      _fractionHeight.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      _fractionWidth.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      pen.Dispose()
    End Sub

    Public Overrides Function Clone() As Object
      ' MemberwiseClone leaves both label fields pointing at this shape's labels. Replacing them
      ' with label clones keeps later moves or recolouring of the copy from touching the original.
      Dim s As ShapeRectangle = CType(MyBase.MemberwiseClone(), ShapeRectangle)
      ' now do custom copying for the fields that need to be changed...
      s._fractionHeight = CType(_fractionHeight.Clone(), XFraction)
      s._fractionWidth = CType(_fractionWidth.Clone(), XFraction)
      Return s
    End Function

#End Region

  End Class
End Namespace
