' Represents one coordinate exercise: a grid with a marked point, an answer label holding the
' solution text and an answer line. The owning set calls CreateStructure, then
' RefreshStructureFormat, then CalculateDimensions. The SetLocation methods then place the label
' and line relative to the grid, and the Adjust methods shift all three by the same amount. Draw
' shows the answer label only when drawing the key.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
    Public Class RectangularCoordinatesExercise : Inherits Exercise
        Private _graph As New RectangularCoordinatesGrid
        ''' <summary>
        ''' Replaced by the constructor argument, so this object is shared with the owning set's
        ''' collection.
        ''' </summary>
        Private _valueSet As New RectangularCoordinatesValueSet
        Private _labelAnswer As New XLabel
        Private _lineAnswer As New XLine

#Region "New"
        Public Sub New(ByVal valueSet As RectangularCoordinatesValueSet)
            _valueSet = valueSet
        End Sub
#End Region

#Region "Structure"
        Public Overloads Sub CreateStructure(ByVal columns As Int32, ByVal rows As Int32)
            _graph.Build(columns, rows, _valueSet.XCoordinate, _valueSet.YCoordinate)
        End Sub

        ''' <summary>
        ''' A missing font falls back to a 12-point sans-serif font. With coordinates hidden, the
        ''' label gets a resource placeholder instead of the solution.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Int32, ByVal showAxes As Boolean, ByVal showCoordinates As Boolean)
            If font Is Nothing Then font = Utilities.GetFullStyleSansSerifFont(12)

            _graph.Refresh(font, color, keyColor, gridSize, showAxes, showCoordinates)

            If showCoordinates Then
                _labelAnswer.Text = _valueSet.Solution
            Else
                _labelAnswer.Text = My.Resources.LabelSpace
            End If

            _labelAnswer.Font = font
            _labelAnswer.Color = keyColor

            _lineAnswer.Color = color

        End Sub

        ''' <summary>
        ''' The 4 is the gap between the numbering area and the grid, matching SetLocationLeft. For
        ''' example, a grid 300 wide with a 20-wide numbering area gives OuterWidth 324. InnerHeight
        ''' stacks grid, label height and the line's Width value.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            _labelAnswer.CalculateDimensions()

            InnerWidth = _graph.Width
            OuterWidth = _graph.Width + 4 + ExerciseNumberingAreaWidth
            InnerHeight = _graph.Height + _labelAnswer.Height + _lineAnswer.Width
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Int32, ByVal columnWidth As Int32)
            MyBase.SetLocationLeft(left, columnWidth)

            ' Uses the same 4-unit gap counted in CalculateDimensions; the label and line start at
            ' the grid's left, and the line spans the grid's width.
            _graph.SetLocationLeft(left + ExerciseNumberingAreaWidth + 4)
            _labelAnswer.Left = _graph.Left
            _lineAnswer.X1 = _graph.Left
            _lineAnswer.X2 = _graph.Left + _graph.Width
        End Sub

        ''' <summary>
        ''' The label sits directly under the grid, and the line is horizontal at the label's bottom
        ''' edge.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Int32)
            MyBase.SetLocationTop(top)
            _graph.SetLocationTop(top)
            _labelAnswer.Top = top + _graph.Height
            _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height
            _lineAnswer.Y2 = _lineAnswer.Y1
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            _labelAnswer.Color = keyColor
        End Sub

        ''' <summary>
        ''' Only shows a message; the function yields False, so EditItem never updates the answer
        ''' bank for this type.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function
#End Region

#Region "Answer Bank / Answer Key"

        Public Overrides Function AcquireFormattedSolution() As String
            Return _valueSet.Solution
        End Function

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lineAnswer.Visible = visible
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            _lineAnswer.Color = newColor
        End Sub


#End Region

#Region "Adjust"
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
            MyBase.AdjustLocationLeft(leftAdjustment)

            _graph.AdjustLocationLeft(leftAdjustment)
            _labelAnswer.Left += leftAdjustment
            _lineAnswer.X1 += leftAdjustment
            _lineAnswer.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Int32)
            MyBase.AdjustLocationTop(topAdjustment)

            _graph.AdjustLocationTop(topAdjustment)
            _labelAnswer.Top += topAdjustment
            _lineAnswer.Y1 += topAdjustment
            _lineAnswer.Y2 += topAdjustment
        End Sub

#End Region

#Region "Clone"
        ''' <summary>
        ''' The number, grid, label and line are cloned, but _valueSet is not, so the copy still
        ''' refers to the original value set.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'copy structure
            Dim objNewExercise As RectangularCoordinatesExercise = DirectCast(MyBase.MemberwiseClone(), RectangularCoordinatesExercise)

            'copy base classes and local classes
            objNewExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)
            objNewExercise._graph = DirectCast(_graph.Clone(), RectangularCoordinatesGrid)

            'copy local classes

            objNewExercise._labelAnswer = DirectCast(_labelAnswer.Clone(), XLabel)
            objNewExercise._lineAnswer = DirectCast(_lineAnswer.Clone(), XLine)

            Return objNewExercise
        End Function
#End Region

#Region "Draw"
        ''' <summary>
        ''' The exercise number and grid are always drawn; the answer label appears only in the key,
        ''' and the line only when visible.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Int32, ByVal offsetTop As Int32, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _graph.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

            If drawKey Then
                _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If

            If _lineAnswer.Visible Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub

#End Region

#Region "Depreciated"

        ''' <summary>
        ''' Returns Nothing; the set stores its value sets instead of exercises.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
