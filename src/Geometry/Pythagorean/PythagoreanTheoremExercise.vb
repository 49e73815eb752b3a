' Builds one worksheet exercise that shows a right triangle with one side hidden and, in the
' answer key, the hidden length. The value set given to the constructor fixes the sizes, the
' adjustment factor, the unit and which side is missing. UpdateValues picks one of two triangle
' layouts at random, hands it the value set and keeps a copy of the hidden side's value as the
' answer. Layout runs in order: RefreshStructureFormat sets fonts and colours, CalculateDimensions
' measures, and SetLocationLeft and SetLocationTop place the triangle, the answer row beneath it
' and the answer line. Draw paints the numbering, the triangle, the answer only when the key is
' wanted, and the line when it is visible.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Namespace Geometry.Pythagorean
    Public Class PythagoreanTheoremExercise
        Inherits Items.Exercise

#Region " Member Variables "

        Private _valueSet As New PythagoreanTheoremValueSet
        ''' <summary>
        ''' Stays Nothing under the parameterless constructor, and the layout, font-colour and
        ''' drawing methods read it without a check.
        ''' </summary>
        Private _shape As Shape
        'Answer components
        Private _fractionAnswer As New XFraction
        Private _labelAnswer As New XLabel
        ''' <summary>
        ''' Rule under the answer, running from the end of the numbering area to the column's right
        ''' edge and toggled by SetAnswerLineVisibility.
        ''' </summary>
        Private _lineAnswer As New XLine

#End Region

#Region " Constructors "

        Public Sub New()

        End Sub
        ''' <summary>
        ''' The value set is stored before UpdateValues, because that call reads it to build the
        ''' shape and the answer.
        ''' </summary>
        Public Sub New(ByVal valueSet As PythagoreanTheoremValueSet)
            _valueSet = valueSet
            UpdateValues()
        End Sub

#End Region

#Region " Private Methods "

        Private Sub UpdateValues()
            ' 0 picks the layout with the right angle at the bottom left, 1 the mirrored layout
            ' with it at the bottom right.
            Dim choice As Integer = Math.Utilities.GetRandomInteger(0, 2)
            Select Case choice
                Case 0
                    _shape = New ShapeTriangleRight
                Case 1
                    _shape = New ShapeTriangleRightFlip
            End Select
            _shape.SetValues(_valueSet)
            ' Taken after SetValues has filled in the hidden side; the shape returns a copy, so
            ' restyling the answer leaves the shape's own label alone.
            _fractionAnswer = _shape.AcquireValueForMissingSide()
        End Sub

#End Region

#Region " Public Methods "

        Public Overrides Sub CreateStructure()
            _labelAnswer.Alignment = System.Drawing.StringAlignment.Center
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Only the main font gets a fallback; reducedFont is passed on as given.
            If font Is Nothing Then font = Utilities.GetSafeWorksheetFont("Arial", 12.0F, FontStyle.Regular)

            _shape.RefreshStructureFormat(font, reducedFont, color, keyColor)
            _shape.SetMeasurementUnit(_valueSet.MeasurementUnit)

            ' keyColor fills both colour arguments, so the answer fraction gets the key colour in
            ' both roles.
            _fractionAnswer.Update(font, reducedFont, keyColor, keyColor)
            _fractionAnswer.Unit.Text = _valueSet.MeasurementUnit

            _labelAnswer.Text = My.Resources.LabelSide
            _labelAnswer.Font = font
            _labelAnswer.Color = keyColor

            _lineAnswer.Color = color
        End Sub

        ''' <summary>
        ''' The children are measured first because CalculateInnerWidth and CalculateInnerHeight
        ''' read their sizes.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _shape.CalculateDimensions()
            _fractionAnswer.CalculateDimensions()
            _labelAnswer.CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        Private Sub CalculateInnerWidth()
            Dim innerWidth As Integer
            innerWidth = _shape.Width
            Me.InnerWidth = innerWidth
            ' The numbering column is added to the triangle width: a triangle 120 wide with
            ' numbering width 30 gives 150.
            Me.OuterWidth = innerWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeight()
            ' Stacks the triangle, the answer fraction and the answer line's Width, plus 2: for
            ' example 90 + 20 + 1 + 2 = 113.
            Me.InnerHeight = _shape.Height + _fractionAnswer.Height + _lineAnswer.Width + 2
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Content starts to the right of the numbering area: left 10 with numbering width 30
            ' puts the triangle and the label at 40.
            Dim realLeft As Integer = left + ExerciseNumberingAreaWidth
            _shape.SetLocationLeft(realLeft)
            _labelAnswer.Left = realLeft
            ' Reads the label's ExactWidth, so call this after CalculateDimensions has run on the
            ' label; the fraction starts 2 units after the label.
            _fractionAnswer.SetHorizontalLeft(realLeft + _labelAnswer.ExactWidth + 2)
            _lineAnswer.X1 = left + ExerciseNumberingAreaWidth
            ' The line ends at the column's right edge, not at the triangle's: with left 10 and
            ' column width 200 it ends at 210.
            _lineAnswer.X2 = left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            _shape.SetLocationTop(top)
            ' The answer row sits 4 below the triangle, and the label then copies the fraction's
            ' whole-number top, so the fraction has to be placed first.
            _fractionAnswer.SetLocationTop(top + _shape.Height + 4)
            _labelAnswer.Top = _fractionAnswer.WholeNumber.Top
            ' The line lies 4 below the label's bottom and stays horizontal because Y2 copies Y1.
            _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height + 4
            _lineAnswer.Y2 = _lineAnswer.Y1
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            ' The key colour goes only to the answer parts; ApplyFontColorChange recolours the
            ' triangle and the line.
            _fractionAnswer.SetColor(keyColor)
            _labelAnswer.Color = keyColor
        End Sub

        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            ' Prefixes the answer fraction's text with "S=".
            Return "S=" & _fractionAnswer.ToString
        End Function

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lineAnswer.Visible = visible
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            _shape.SetColor(newColor)
            _lineAnswer.Color = newColor
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _shape.AdjustLocationLeft(leftAdjustment)
            _fractionAnswer.AdjustLocationLeft(leftAdjustment)
            _labelAnswer.Left += leftAdjustment
            _lineAnswer.X1 += leftAdjustment
            _lineAnswer.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _shape.AdjustLocationTop(topAdjustment)
            _fractionAnswer.AdjustLocationTop(topAdjustment)
            _labelAnswer.Top += topAdjustment
            _lineAnswer.Y1 += topAdjustment
            _lineAnswer.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            Dim result As PythagoreanTheoremExercise
            ' MemberwiseClone shares reference fields, so each mutable part is replaced with its
            ' own copy below; without this, moving or recolouring the clone would also move or
            ' recolour the original.
            result = MyBase.MemberwiseClone
            result._valueSet = _valueSet.Clone
            result._shape = _shape.Clone
            result._fractionAnswer = _fractionAnswer.Clone
            result._labelAnswer = _labelAnswer.Clone
            result._lineAnswer = _lineAnswer.Clone
            result.ExerciseNumber = ExerciseNumber.Clone
            Return result
        End Function


        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _shape.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            ' The triangle always draws and gets drawKey itself; the label and the answer fraction
            ' appear only on the key.
            If drawKey Then
                _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                _fractionAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            End If
            ' The line depends only on its own visibility, so it shows whether or not the key is
            ' drawn.
            If _lineAnswer.Visible Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
