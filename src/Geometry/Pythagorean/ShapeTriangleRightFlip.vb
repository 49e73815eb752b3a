' Lays out the mirror image of the upright right triangle: the right angle is at the bottom right,
' with the vertical side on the right edge, the base along the bottom, and the hypotenuse rising
' from the bottom-left corner to the top-right one. Side lengths come from the value set by the
' same steps as the upright layout, a copy of the missing side's value is kept as the answer, and
' that side's label is swapped for placeholder symbols. The owning exercise formats and measures
' the labels before positioning, because placement subtracts label widths and heights; the Adjust
' methods then shift the finished layout, and Draw paints the edges before the labels.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Components

Namespace Geometry.Pythagorean
    Public Class ShapeTriangleRightFlip
        Inherits Shape

#Region " Member Variables "

        ''' <summary>
        ''' One label per edge; after SetValues the missing edge's label shows placeholders.
        ''' </summary>
        Private _fractionBase As New XFraction
        Private _fractionSide As New XFraction
        Private _fractionHypotenuse As New XFraction
        ''' <summary>
        ''' The answer value, copied before its label is blanked; Clone does not copy it, so copies
        ''' share it, and it is only handed out as a copy.
        ''' </summary>
        Private _fractionMissingSide As New XFraction
        ''' <summary>
        ''' Endpoints are absolute page coordinates, filled in by SetLocationLeft and
        ''' SetLocationTop.
        ''' </summary>
        Private _lineBase As New XLine
        Private _lineSide As New XLine
        Private _lineHypotenuse As New XLine

#End Region

#Region " Constructors "

        Public Sub New()
            ' Distinguishes this layout from the upright one.
            Name = "triangleRightFlip"
        End Sub

#End Region

#Region " Public Methods "

        Public Overrides Sub SetValues(ByVal valueSet As PythagoreanTheoremValueSet)
            If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
            Width = valueSet.ShapeWidth
            Height = valueSet.ShapeHeight
            Dim baseNumerator As Integer
            Dim sideNumerator As Integer
            Dim hypotenuseNumerator As Integer
            Dim decimalBase As Integer
            Dim decimalSide As Integer
            Dim decimalHypotenuse As Integer
            Dim baseWholeNumber As Integer
            Dim sideWholeNumber As Integer
            Dim hypotenuseWholeNumber As Integer

            Dim decimalAdjustment As Decimal = valueSet.ValuesAdjustment
            ' Width and height times the adjustment, rounded to an Integer by Convert.ToInt32 with
            ' ties going to even: 80 and 60 with 0.1 give 8 and 6.
            decimalBase = Convert.ToInt32(CType(Width, Decimal) * decimalAdjustment)
            decimalSide = Convert.ToInt32(CType(Height, Decimal) * decimalAdjustment)
            ' The Integer target rounds the root: 8 and 6 give 10 exactly, while 7 and 5 give √74
            ' ≈ 8.602, which is stored as 9.
            decimalHypotenuse = System.Math.Sqrt((decimalBase ^ 2) + (decimalSide ^ 2))

            Dim decimalResultBase As New Decimal(decimalBase)
            Dim decimalResultSide As New Decimal(decimalSide)
            Dim decimalResultHypotenuse As New Decimal(decimalHypotenuse)

            ' Only the missing side is recomputed, using the stored whole-number hypotenuse. For
            ' 7, 5 and 9 with the side missing, the side becomes √(81 − 49) ≈ 5.657; with the
            ' hypotenuse missing, it becomes √74 again.
            Select Case valueSet.MissingSide
                Case 0
                    decimalResultBase = System.Math.Sqrt((decimalHypotenuse ^ 2) - (decimalSide ^ 2))
                Case 1
                    decimalResultSide = System.Math.Sqrt((decimalHypotenuse ^ 2) - (decimalBase ^ 2))
                Case 2
                    decimalResultHypotenuse = System.Math.Sqrt((decimalBase ^ 2) + (decimalSide ^ 2))
            End Select

            ' Rounds to three places with halves away from zero: 5.6568… becomes 5.657 and 8.6023…
            ' becomes 8.602.
            decimalResultBase = System.Math.Round(decimalResultBase, 3, MidpointRounding.AwayFromZero)
            decimalResultSide = System.Math.Round(decimalResultSide, 3, MidpointRounding.AwayFromZero)
            decimalResultHypotenuse = System.Math.Round(decimalResultHypotenuse, 3, MidpointRounding.AwayFromZero)

            _fractionBase.SetValues(baseWholeNumber, baseNumerator, decimalResultBase)
            _fractionSide.SetValues(sideWholeNumber, sideNumerator, decimalResultSide)
            _fractionHypotenuse.SetValues(hypotenuseWholeNumber, hypotenuseNumerator, decimalResultHypotenuse)

            'Determine fraction to have a missing value, then remove the number
            Select Case valueSet.MissingSide
                ' The clone comes first, so the answer keeps the number; then the numerator and
                ' denominator show the number symbol and the whole number shows a question mark. A
                ' MissingSide outside 0–2 blanks nothing and leaves the answer as the freshly
                ' constructed XFraction.
                Case 0 'Base
                    _fractionMissingSide = _fractionBase.Clone
                    _fractionBase.Numerator.Text = My.Resources.SymbolNumber
                    _fractionBase.Denominator.Text = My.Resources.SymbolNumber
                    _fractionBase.WholeNumber.Text = My.Resources.SymbolQuestionMark
                Case 1 'Side
                    _fractionMissingSide = _fractionSide.Clone
                    _fractionSide.Numerator.Text = My.Resources.SymbolNumber
                    _fractionSide.Denominator.Text = My.Resources.SymbolNumber
                    _fractionSide.WholeNumber.Text = My.Resources.SymbolQuestionMark
                Case 2 'Hypotenuse
                    _fractionMissingSide = _fractionHypotenuse.Clone
                    _fractionHypotenuse.Numerator.Text = My.Resources.SymbolNumber
                    _fractionHypotenuse.Denominator.Text = My.Resources.SymbolNumber
                    _fractionHypotenuse.WholeNumber.Text = My.Resources.SymbolQuestionMark
            End Select
        End Sub

        Public Overrides Function AcquireValueForMissingSide() As XFraction
            ' Returns a copy on each call, so each caller restyles its own instance.
            Return _fractionMissingSide.Clone
        End Function

        Public Overrides Sub SetMeasurementUnit(ByVal measurementUnit As String)
            ' The unit text goes to every label, including the blanked one.
            _fractionBase.Unit.Text = measurementUnit
            _fractionSide.Unit.Text = measurementUnit
            _fractionHypotenuse.Unit.Text = measurementUnit
        End Sub

        Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            ' Only the main font gets a default; reducedFont passes through as given.
            If font Is Nothing Then font = Utilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)

            _lineBase.Color = color
            _lineSide.Color = color
            _lineHypotenuse.Color = color

            _fractionBase.Update(font, reducedFont, color, keyColor)
            _fractionSide.Update(font, reducedFont, color, keyColor)
            _fractionHypotenuse.Update(font, reducedFont, color, keyColor)

        End Sub

        ''' <summary>
        ''' Measuring must come before SetLocationLeft and SetLocationTop, which read the label
        ''' sizes.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _fractionBase.CalculateDimensions()
            _fractionSide.CalculateDimensions()
            _fractionHypotenuse.CalculateDimensions()
            CalculateWidth()
            CalculateHeight()
        End Sub

        Private Sub CalculateWidth()
            ' The outer size equals the drawn triangle; label sizes are not added.
            OuterWidth = Width
        End Sub

        Private Sub CalculateHeight()
            OuterHeight = Height
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
            'Lines
            _lineBase.X1 = left
            _lineBase.X2 = left + Width
            ' Both side endpoints sit on the right edge, forming the vertical edge there, while
            ' the base spans the full width.
            _lineSide.X1 = left + Width
            _lineSide.X2 = left + Width
            _lineHypotenuse.X1 = left
            _lineHypotenuse.X2 = left + Width
            'Fractions
            _fractionSide.SetHorizontalLeft(left + (Width - _fractionSide.Width))
            ' Centres the base label, the same way as in the upright layout.
            _fractionBase.SetHorizontalLeft(left + (Width \ 2 - _fractionBase.Width \ 2))
            ' The hypotenuse label ends at the horizontal midpoint: 60 − 30 = 30, which puts it to
            ' the left of the diagonal's midpoint.
            _fractionHypotenuse.SetHorizontalLeft(left + ((Width \ 2) - _fractionHypotenuse.Width))
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            '	lineHypotenuse__-(base)
            '			|	\
            '		lineSide|	 \ 
            '			|__-\/	
            'Lines
            _lineBase.Y1 = top + Height
            _lineBase.Y2 = top + Height
            _lineSide.Y1 = top
            _lineSide.Y2 = top + Height
            ' Pairing Y1 bottom with X1 left and Y2 top with X2 right gives the diagonal rising
            ' from the bottom-left corner to the top-right one.
            _lineHypotenuse.Y1 = top + Height
            _lineHypotenuse.Y2 = top
            'Fractions
            _fractionSide.SetLocationTop(top + (Height * 0.5))
            ' The base label's bottom rests on the base line: 90 − 20 = 70 below the top.
            _fractionBase.SetLocationTop(top + Height - _fractionBase.Height)
            ' The label ends at mid-height (45 − 20 = 25); with the horizontal placement above, it
            ' sits above and to the left of the diagonal, outside the triangle.
            _fractionHypotenuse.SetLocationTop(top + (Height \ 2 - _fractionHypotenuse.Height))
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Every part moves by the same delta, so a finished layout can be shifted without
            ' measuring it again.
            Left += leftAdjustment
            _lineBase.AdjustLocationLeft(leftAdjustment)
            _lineSide.AdjustLocationLeft(leftAdjustment)
            _lineHypotenuse.AdjustLocationLeft(leftAdjustment)
            _fractionSide.AdjustLocationLeft(leftAdjustment)
            _fractionBase.AdjustLocationLeft(leftAdjustment)
            _fractionHypotenuse.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            _lineBase.AdjustLocationTop(topAdjustment)
            _lineSide.AdjustLocationTop(topAdjustment)
            _lineHypotenuse.AdjustLocationTop(topAdjustment)
            _fractionSide.AdjustLocationTop(topAdjustment)
            _fractionBase.AdjustLocationTop(topAdjustment)
            _fractionHypotenuse.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Sub SetColor(ByVal color As System.Drawing.Color)
            ' Recolours the lines and labels with one colour; the fonts stay as
            ' RefreshStructureFormat set them.
            Me.Color = color
            _lineBase.Color = color
            _lineSide.Color = color
            _lineHypotenuse.Color = color
            _fractionSide.SetColor(color)
            _fractionBase.SetColor(color)
            _fractionHypotenuse.SetColor(color)
        End Sub

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

            ' The edges are painted first, so the labels overlay the lines.
            _lineBase.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineSide.Draw(graphics, offsetLeft, offsetTop, zoom)
            _lineHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom)
            _fractionSide.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionBase.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fractionHypotenuse.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

        End Sub

        Public Overrides Function Clone() As Object
            Dim result As ShapeTriangleRightFlip

            ' The shallow copy keeps the size, position and Name; each line and label is then
            ' copied, so the clone's edges and labels are its own.
            result = MyBase.MemberwiseClone
            result._lineBase = _lineBase.Clone
            result._lineSide = _lineSide.Clone
            result._lineHypotenuse = _lineHypotenuse.Clone
            result._fractionSide = _fractionSide.Clone
            result._fractionBase = _fractionBase.Clone
            result._fractionHypotenuse = _fractionHypotenuse.Clone
            Return result
        End Function

#End Region

    End Class
End Namespace
