' Builds one worksheet exercise that shows a geometric shape and, in the answer key, the shape's
' perimeter, its area, or both, as fractions with a unit. The value set carries the shape's
' parameters. Construction picks a concrete Shape subclass from the value set's shape type, hands
' it the values and takes the perimeter and area fractions back from it. The layout methods then
' run in a fixed order: formatting, then CalculateDimensions, then SetLocationLeft and
' SetLocationTop, and finally Draw; the Adjust methods move everything already placed. The value
' set is saved as attributes of one element and read back by position, so the two XML methods must
' keep the same attribute order.
Imports System.Xml
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items

Namespace Geometry

    ''' <summary>
    ''' Places the shape at the top of the exercise and a row of solution labels and fractions below
    ''' it, followed by an answer line. Which results appear depends on the value set's Task.
    ''' </summary>
    Public Class PerimeterAreaExercise
        Inherits Exercise

        Private mValueSet As New PerimeterAreaValueSet
        ''' <summary>
        ''' Stays Nothing until UpdateValues runs, so every method that uses it needs the exercise
        ''' to have been built with the value set constructor.
        ''' </summary>
        Private mShape As Shape
        ''' <summary>
        ''' UpdateValues replaces both fractions with the ones the shape returns, so these initial
        ''' instances only fill the gap until then.
        ''' </summary>
        Private mFractionPerimeter As New XFraction
        Private mFractionArea As New XFraction
        Private mLabelPerimeter As New XLabel
        Private mLabelArea As New XLabel
        ''' <summary>
        ''' A horizontal line under the solution row, running from the right edge of the numbering
        ''' area to the right edge of the column.
        ''' </summary>
        Private mLineAnswer As New XLine

#Region "Constructors"

        ''' <summary>
        ''' Leaves the default empty value set in place and creates no shape.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal valueSet As PerimeterAreaValueSet)

            MyBase.New()

            mValueSet = valueSet
            ' Must come after the assignment, because UpdateValues reads the shape type and values
            ' from mValueSet.
            UpdateValues()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Maps the value set's ShapeType string to a concrete shape, loads the values into it and
        ''' stores the perimeter and area it computes. ShapeType must be one of the six strings
        ''' below; if it matches none, mShape keeps whatever value it already had.
        ''' </summary>
        Private Sub UpdateValues()

            Select Case mValueSet.ShapeType
                Case "rectangle"
                    mShape = New ShapeRectangle()
                Case "triangleRight"
                    mShape = New ShapeTriangleRight()
                Case "triangleRightFlip"
                    mShape = New ShapeTriangleRightFlip()
                Case "triangleIsosceles"
                    mShape = New ShapeTriangleIsosceles()
                Case "shapeLA"
                    mShape = New ShapeLA()
                Case "shapeLB"
                    mShape = New ShapeLB()
            End Select

            ' The values have to be loaded before AcquirePerimeter and AcquireArea are called,
            ' since the shape derives both results from them.
            mShape.SetValues(mValueSet)
            mFractionPerimeter = mShape.AcquirePerimeter()
            mFractionArea = mShape.AcquireArea()
        End Sub

        ''' <summary>
        ''' Only sets the text alignment of the two labels; fonts and text are applied later in
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub CreateStructure()

            ' Set alignment for structure.
            mLabelPerimeter.Alignment = StringAlignment.Center
            mLabelArea.Alignment = StringAlignment.Center
        End Sub

        ''' <summary>
        ''' Applies fonts, colors, units and label texts to the shape and the solution row. It has
        ''' to run before CalculateDimensions, because the sizes measured there depend on these
        ''' settings.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

            ' A missing font is replaced with 12 point regular Arial from
            ' Utilities.GetSafeWorksheetFont; reducedFont gets no such fallback and is passed on
            ' as given.
            If font Is Nothing Then font = Utilities.GetSafeWorksheetFont("Arial", 12, FontStyle.Regular)

            ' Format shape.
            mShape.RefreshStructureFormat(font, reducedFont, color, keyColor)
            mShape.SetMeasurementUnit(mValueSet.MeasurementUnit)

            ' Format fractions.
            mFractionPerimeter.Update(font, reducedFont, keyColor, keyColor)
            mFractionArea.Update(font, reducedFont, keyColor, keyColor)
            mFractionPerimeter.Unit.Text = mValueSet.MeasurementUnit
            ' Chr(178) is the superscript two in the Windows-1252 and Latin-1 code pages, so a
            ' unit of "cm" becomes "cm²" for the area.
            mFractionArea.Unit.Text = mValueSet.MeasurementUnit & Chr(178)

            ' Format solution labels.
            mLabelPerimeter.Text = My.Resources.LabelPerimeter
            mLabelPerimeter.Font = font
            mLabelPerimeter.Color = keyColor

            mLabelArea.Text = My.Resources.LabelArea
            mLabelArea.Font = font
            mLabelArea.Color = keyColor

            ' Format answer line.
            mLineAnswer.Color = color
        End Sub

        ''' <summary>
        ''' Measures the shape, the fractions and the labels before computing this exercise's own
        ''' size from them. SetLocationLeft and SetLocationTop later read these widths and heights,
        ''' so this call must come first.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()

            mShape.CalculateDimensions()

            mFractionPerimeter.CalculateDimensions()
            mFractionArea.CalculateDimensions()

            mLabelPerimeter.CalculateDimensions()
            mLabelArea.CalculateDimensions()

            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        ''' <summary>
        ''' The width comes from the shape alone; the solution row is not measured. For example, a
        ''' shape 150 wide with a numbering area 30 wide gives an InnerWidth of 150 and an
        ''' OuterWidth of 180.
        ''' </summary>
        Private Sub CalculateInnerWidth()
            Dim shapeWidth As Integer = mShape.Width
            Me.InnerWidth = shapeWidth
            Me.OuterWidth = shapeWidth + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Stacks the shape's height, the perimeter fraction's height, the answer line's Width
        ''' value and a 2-pixel gap. The gap matches the 2 pixels SetLocationTop leaves between the
        ''' shape and the fractions. Only the perimeter fraction's height is counted, even when the
        ''' Area task is chosen.
        ''' </summary>
        Private Sub CalculateInnerHeight()
            Me.InnerHeight = mShape.Height _
                + mFractionPerimeter.Height _
                + mLineAnswer.Width _
                + 2
        End Sub

        ''' <summary>
        ''' Starts everything just right of the numbering area and lays out only the label and
        ''' fraction pairs the task needs. For PerimeterArea with left 10, a numbering area of 30, a
        ''' perimeter label 40 wide, a fraction 50 wide and an area label 35 wide, the items land at
        ''' 40, 80, 138 and 173.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth

            mShape.SetLocationLeft(currentLeft)
            Select Case mValueSet.Task
                Case PerimeterAreaTaskEnumeration.Perimeter
                    mLabelPerimeter.Left = currentLeft
                    mFractionPerimeter.SetHorizontalLeft(currentLeft + mLabelPerimeter.Width)
                Case PerimeterAreaTaskEnumeration.Area
                    mLabelArea.Left = currentLeft
                    mFractionArea.SetHorizontalLeft(currentLeft + mLabelArea.Width)
                Case PerimeterAreaTaskEnumeration.PerimeterArea
                    mLabelPerimeter.Left = currentLeft
                    currentLeft += mLabelPerimeter.Width
                    mFractionPerimeter.SetHorizontalLeft(currentLeft)
                    ' Leaves an 8-pixel gap between the perimeter fraction and the area label.
                    currentLeft += mFractionPerimeter.Width + 4 + 4
                    mLabelArea.Left = currentLeft
                    currentLeft += mLabelArea.Width
                    mFractionArea.SetHorizontalLeft(currentLeft)
            End Select

            ' The answer line ignores the task and always spans from the numbering area to the
            ' column edge at left + columnWidth.
            mLineAnswer.X1 = left + ExerciseNumberingAreaWidth
            mLineAnswer.X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' Puts the shape at the given top and the fractions 2 pixels below it. The fractions must
        ''' be placed first, because each label is then aligned with its fraction's whole-number
        ''' part.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            mShape.SetLocationTop(top)
            mFractionPerimeter.SetLocationTop(top + mShape.Height + 2)
            mFractionArea.SetLocationTop(top + mShape.Height + 2)
            mLabelPerimeter.Top = mFractionPerimeter.WholeNumber.Top
            mLabelArea.Top = mFractionArea.WholeNumber.Top

            ' Sits 4 pixels below the perimeter label. That label's Top is set for every task, so
            ' the line's position is valid even when only the area is shown.
            mLineAnswer.Y1 = mLabelPerimeter.Top + mLabelPerimeter.Height + 4
            mLineAnswer.Y2 = mLineAnswer.Y1
        End Sub

        ''' <summary>
        ''' Recolors only the solution labels and fractions; the shape and the answer line keep
        ''' their color.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

            mFractionPerimeter.SetColor(keyColor)
            mFractionArea.SetColor(keyColor)
            mLabelPerimeter.Color = keyColor
            mLabelArea.Color = keyColor
        End Sub

        ''' <summary>
        ''' This exercise type has no editor, so the method only shows an information message.
        ''' </summary>
        Public Overrides Function Edit() As Boolean

            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, _
                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions())
        End Function

        ''' <summary>
        ''' Builds the plain-text key, for example "P=" followed by the perimeter fraction's text,
        ''' with two spaces before "A=" when both results are asked for. It stays empty if Task
        ''' matches none of the three cases.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            Dim solution As String = String.Empty

            Select Case mValueSet.Task
                Case PerimeterAreaTaskEnumeration.Perimeter
                    solution = "P=" & mFractionPerimeter.ToString()
                Case PerimeterAreaTaskEnumeration.Area
                    solution = "A=" & mFractionArea.ToString()
                Case PerimeterAreaTaskEnumeration.PerimeterArea
                    solution = "P=" & mFractionPerimeter.ToString() & "  " & "A=" & mFractionArea.ToString()
            End Select

            Return solution
        End Function

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            mLineAnswer.Visible = visible
        End Sub

        ''' <summary>
        ''' Recolors the parts drawn in the font color, the shape and the answer line, and leaves
        ''' the key colors unchanged.
        ''' </summary>
        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

            mShape.SetColor(newColor)
            mLineAnswer.Color = newColor
        End Sub

        ''' <summary>
        ''' Moves every child by the same amount, so the layout built by SetLocationLeft keeps its
        ''' relative spacing; AdjustLocationTop below does the same vertically.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            mShape.AdjustLocationLeft(leftAdjustment)
            mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
            mFractionArea.AdjustLocationLeft(leftAdjustment)

            mLabelPerimeter.Left += leftAdjustment
            mLabelArea.Left += leftAdjustment

            mLineAnswer.X1 += leftAdjustment
            mLineAnswer.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            mShape.AdjustLocationTop(topAdjustment)
            mFractionPerimeter.AdjustLocationTop(topAdjustment)
            mFractionArea.AdjustLocationTop(topAdjustment)

            mLabelPerimeter.Top += topAdjustment
            mLabelArea.Top += topAdjustment

            mLineAnswer.Y1 += topAdjustment
            mLineAnswer.Y2 += topAdjustment
        End Sub

#End Region

#Region "Implements IDisplayable, ICloneable"

        ''' <summary>
        ''' MemberwiseClone copies the references, so each mutable child, including the base class's
        ''' ExerciseNumber label, is cloned again. Without this the copy would share them with the
        ''' original, and moving or recoloring one would change the other.
        ''' </summary>
        Public Overloads Overrides Function Clone() As Object
            Dim copy As PerimeterAreaExercise = CType(Me.MemberwiseClone, PerimeterAreaExercise)
            copy.mValueSet = CType(mValueSet.Clone, PerimeterAreaValueSet)
            copy.mShape = CType(mShape.Clone, Shape)
            copy.mFractionPerimeter = CType(mFractionPerimeter.Clone, XFraction)
            copy.mFractionArea = CType(mFractionArea.Clone, XFraction)
            copy.mLabelPerimeter = CType(mLabelPerimeter.Clone, XLabel)
            copy.mLabelArea = CType(mLabelArea.Clone, XLabel)
            copy.mLineAnswer = CType(mLineAnswer.Clone, XLine)
            copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

            Return copy
        End Function

        ''' <summary>
        ''' The number and the shape are always drawn. A label and its fraction are drawn only when
        ''' drawKey is set and the task includes that result, and the answer line only when it is
        ''' visible.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

            mShape.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

            If drawKey Then
                If mValueSet.Task = PerimeterAreaTaskEnumeration.Perimeter Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                    mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
                End If
                If mValueSet.Task = PerimeterAreaTaskEnumeration.Area Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                    mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
                End If
            End If

            If mLineAnswer.Visible Then mLineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

#End Region

#Region "Implements IWriteXml"

        Public Overloads Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds the inputs for one exercise: the shape type and size, value adjustment, cut positions,
    ''' four numerator and denominator pairs, the task and the unit. Shapes read these values in
    ''' SetValues.
    ''' </summary>
    Public Class PerimeterAreaValueSet
        Implements ICloneable

        Private _shapeType As String
        Private _shapeWidth As Integer
        Private _shapeHeight As Integer
        Private _valuesAdjustment As Decimal
        Private _cutVertical As Decimal
        Private _cutHorizontal As Decimal
        Private _fractionalValues As PerimeterAreaFractionalEnumeration
        ''' <summary>
        ''' The four numerator and denominator pairs are stored separately and written as num1/den1
        ''' through num4/den4.
        ''' </summary>
        Private _den1 As Integer
        Private _num1 As Integer
        Private _den2 As Integer
        Private _num2 As Integer
        Private _den3 As Integer
        Private _num3 As Integer
        Private _den4 As Integer
        Private _num4 As Integer
        Private _task As PerimeterAreaTaskEnumeration
        Private _measurementUnit As String = String.Empty

#Region "Properties"

        Public Property ShapeType() As String
            Get
                Return _shapeType
            End Get
            Set(ByVal value As String)
                _shapeType = value
            End Set
        End Property

        Public Property ShapeWidth() As Integer
            Get
                Return _shapeWidth
            End Get
            Set(ByVal value As Integer)
                _shapeWidth = value
            End Set
        End Property

        Public Property ShapeHeight() As Integer
            Get
                Return _shapeHeight
            End Get
            Set(ByVal value As Integer)
                _shapeHeight = value
            End Set
        End Property

        Public Property ValuesAdjustment() As Decimal
            Get
                Return _valuesAdjustment
            End Get
            Set(ByVal value As Decimal)
                _valuesAdjustment = value
            End Set
        End Property

        Public Property CutVertical() As Decimal
            Get
                Return _cutVertical
            End Get
            Set(ByVal value As Decimal)
                _cutVertical = value
            End Set
        End Property

        Public Property CutHorizontal() As Decimal
            Get
                Return _cutHorizontal
            End Get
            Set(ByVal value As Decimal)
                _cutHorizontal = value
            End Set
        End Property

        Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
            Get
                Return _fractionalValues
            End Get
            Set(ByVal value As PerimeterAreaFractionalEnumeration)
                _fractionalValues = value
            End Set
        End Property

        Public Property Denominator1() As Integer
            Get
                Return _den1
            End Get
            Set(ByVal value As Integer)
                _den1 = value
            End Set
        End Property

        Public Property Numerator1() As Integer
            Get
                Return _num1
            End Get
            Set(ByVal value As Integer)
                _num1 = value
            End Set
        End Property

        Public Property Denominator2() As Integer
            Get
                Return _den2
            End Get
            Set(ByVal value As Integer)
                _den2 = value
            End Set
        End Property

        Public Property Numerator2() As Integer
            Get
                Return _num2
            End Get
            Set(ByVal value As Integer)
                _num2 = value
            End Set
        End Property

        Public Property Denominator3() As Integer
            Get
                Return _den3
            End Get
            Set(ByVal value As Integer)
                _den3 = value
            End Set
        End Property

        Public Property Numerator3() As Integer
            Get
                Return _num3
            End Get
            Set(ByVal value As Integer)
                _num3 = value
            End Set
        End Property

        Public Property Denominator4() As Integer
            Get
                Return _den4
            End Get
            Set(ByVal value As Integer)
                _den4 = value
            End Set
        End Property

        Public Property Numerator4() As Integer
            Get
                Return _num4
            End Get
            Set(ByVal value As Integer)
                _num4 = value
            End Set
        End Property

        Public Property Task() As PerimeterAreaTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As PerimeterAreaTaskEnumeration)
                _task = value
            End Set
        End Property

        Public Property MeasurementUnit() As String
            Get
                Return _measurementUnit
            End Get
            Set(ByVal value As String)
                _measurementUnit = value
            End Set
        End Property

#End Region

#Region "IWriteXml"

        ''' <summary>
        ''' Writes every value as an attribute of a single valueSet element. If the writer is
        ''' Nothing, nothing is written and it is returned unchanged. Numbers use the invariant
        ''' culture so that decimal separators don't depend on the machine. The enums are converted
        ''' implicitly to their numeric strings, which ReadXml reads back with CInt.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")

                writer.WriteAttributeString("shapeType", Me.ShapeType)
                writer.WriteAttributeString("shapeWidth", Me.ShapeWidth.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("shapeHeight", Me.ShapeHeight.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("valuesAdjustment", Me.ValuesAdjustment.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("fractionalValues", Me.FractionalValues)
                writer.WriteAttributeString("task", Me.Task)
                writer.WriteAttributeString("measurementUnit", Me.MeasurementUnit)

                writer.WriteAttributeString("num1", Me.Numerator1.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("den1", Me.Denominator1.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("num2", Me.Numerator2.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("den2", Me.Denominator2.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("num3", Me.Numerator3.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("den3", Me.Denominator3.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("num4", Me.Numerator4.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("den4", Me.Denominator4.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("cutVertical", Me.CutVertical.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("cutHorizontal", Me.CutHorizontal.ToString(CultureInfo.InvariantCulture))

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads the attributes by position, not by name, starting from the element the iterator's
        ''' current node is on. Any change to the attribute order in WriteXml must be made here too,
        ''' or values end up in the wrong properties. If the iterator is Nothing, the object is left
        ''' unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.ShapeType = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.ShapeWidth = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.ShapeHeight = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.ValuesAdjustment = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.FractionalValues = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Task = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.MeasurementUnit = iterator.Current.Value

                iterator.Current.MoveToNextAttribute()
                Me.Numerator1 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Denominator1 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Numerator2 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Denominator2 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Numerator3 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Denominator3 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Numerator4 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Denominator4 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                Me.CutVertical = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.CutHorizontal = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            End If
        End Sub

#End Region

#Region "ICloneable"

        ''' <summary>
        ''' Every field is a value type, an enum or an immutable string, so a memberwise copy shares
        ''' no mutable state with the original.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            Return CType(Me.MemberwiseClone, PerimeterAreaValueSet)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Defines the contract each concrete shape fulfils for PerimeterAreaExercise. The exercise
    ''' calls SetValues before AcquirePerimeter and AcquireArea, and formats the shape before
    ''' CalculateDimensions. It then reads Width and Height to size the exercise and to place the
    ''' solution row below the shape, before positioning and drawing it.
    ''' </summary>
    Public MustInherit Class Shape
        Implements ICloneable

        Private _name As String
        Private _outerWidth As Integer
        Private _outerHeight As Integer
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _color As Color = Color.Black
        Private _fractionalValues As PerimeterAreaFractionalEnumeration

#Region "Properties"

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property OuterWidth() As Integer
            Get
                Return _outerWidth
            End Get
            Set(ByVal value As Integer)
                _outerWidth = value
            End Set
        End Property

        Public Property OuterHeight() As Integer
            Get
                Return _outerHeight
            End Get
            Set(ByVal value As Integer)
                _outerHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Read by the exercise after CalculateDimensions: Width becomes its inner width, and
        ''' Height sets where the solution row starts.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal value As System.Drawing.Color)
                _color = value
            End Set
        End Property

        Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
            Get
                Return _fractionalValues
            End Get
            Set(ByVal value As PerimeterAreaFractionalEnumeration)
                _fractionalValues = value
            End Set
        End Property

#End Region

#Region "Methods"

        Public MustOverride Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)

        Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)

        Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Public MustOverride Sub CalculateDimensions()

        ''' <summary>
        ''' The returned fraction becomes the exercise's own perimeter fraction, which the exercise
        ''' then formats, measures and positions itself; AcquireArea is used the same way.
        ''' </summary>
        Public MustOverride Function AcquirePerimeter() As XFraction

        Public MustOverride Function AcquireArea() As XFraction

        Public MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

        Public MustOverride Overloads Function Clone() As Object Implements System.ICloneable.Clone

        ''' <summary>
        ''' Takes only the left edge; unlike the exercise method, it gets no column width.
        ''' </summary>
        Public MustOverride Sub SetLocationLeft(ByVal left As Integer)

        Public MustOverride Sub SetLocationTop(ByVal top As Integer)

        Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Public MustOverride Sub SetColor(ByVal color As Color)

#End Region

    End Class

End Namespace
