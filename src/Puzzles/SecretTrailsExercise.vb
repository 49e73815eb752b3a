' Wraps a SecretTrailsTable as an exercise item. CreateStructure loads the value set into the
' table. CalculateDimensions then copies the table's size into the item's dimensions and reserves
' ExerciseNumberingAreaWidth for the exercise number. Positioning calls update the base item first
' and then move the table by matching amounts, so the table stays to the right of the numbering
' area. Color changes and drawing are passed on to the table.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Namespace Puzzles

    Public Class SecretTrailsExercise
        Inherits Items.Exercise

#Region " Private Data "

        ''' <summary>
        ''' Grid that holds the layout and does the drawing; its position follows the base item's.
        ''' </summary>
        Private _table As New SecretTrailsTable
        Private _valueSet As New SecretTrailsValueSet

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Only stores the value set; the table receives it in CreateStructure or
        ''' RefreshStructureFormat.
        ''' </summary>
        Public Sub New(ByVal valueSet As SecretTrailsValueSet)
            _valueSet = valueSet
        End Sub

        Public Overrides Sub CreateStructure()
            _table.ApplyValues(_valueSet)
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal Color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            _table.Refresh(font, Color, keyColor, cellSize, _valueSet)
        End Sub

        Public Overrides Sub CalculateDimensions()
            InnerHeight = _table.Height
            InnerWidth = _table.Width
            ' Only the outer width includes the numbering area, so InnerWidth matches the table
            ' alone.
            OuterWidth = _table.Width + ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' With left 100, the table starts at 100 plus ExerciseNumberingAreaWidth, beside the
            ' number.
            _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' Reads Me.Top after the base call, so the table uses whatever top the base item
            ' settled on.
            _table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Function Edit() As Boolean
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
        End Function

        Public Overrides Function AcquireFormattedSolution() As String
            Return String.Empty
        End Function

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            _table.ApplyFontColorChange(newColor)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            _table.ApplyKeyColorChange(keyColor)
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _table.AdjustLocationTop(topAdjustment)
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references, so the next lines give the copy its own value
            ' set, table and number label.
            Dim exercise As SecretTrailsExercise = DirectCast(MyBase.MemberwiseClone, SecretTrailsExercise)
            exercise._valueSet = DirectCast(_valueSet.Clone, SecretTrailsValueSet)
            exercise._table = DirectCast(_table.Clone, SecretTrailsTable)
            exercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)
            Return exercise
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            ' The number is drawn before the table, and only the table receives drawKey.
            _table.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
