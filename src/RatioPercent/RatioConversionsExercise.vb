' Wraps one ratio conversion value set in an exercise that owns a table: the set's ratio values
' fill the table, and the exercise keeps the table's position, size and colors in step with its
' own. The containing set calls CreateStructure, then RefreshStructureFormat, then
' CalculateDimensions, so the table is built before it is formatted and measured. Moves of the
' exercise are passed on to the table, which sits right of the numbering area.
Namespace RatioPercent
Public Class RatioConversionsExercise
    Inherits ZallaLor.MathResourceStudio.Items.Exercise


    ''' <summary>
    ''' Keeps the given value set by reference, so changes made through the containing set's
    ''' ValueSets are seen here.
    ''' </summary>
    Sub New(ByVal valueSet As RatioConversionsValueSet)
        MyBase.New()

        Me._valueSet = valueSet

    End Sub

#Region "Variables"

    Private _table As New RatioConversionsTable
    Private _valueSet As New RatioConversionsValueSet

#End Region

#Region "Methods"

    Public Overrides Sub CreateStructure()
        ' The second size is one more than the ratio count, 11 for ten conversions; the first is
        ' fixed at 5.
        Me._table.Build(5, Me._valueSet.RatioValues.Count + 1)
        Me._table.ApplyItems(Me._valueSet.RatioValues)
    End Sub

    Public Sub RefreshStructureFormat( _
                    ByVal font As System.Drawing.Font, _
                    ByVal color As System.Drawing.Color, _
                    ByVal keyColor As System.Drawing.Color, _
                    ByVal tableWidth As Integer)
        ' A missing font falls back to a 12-point sans-serif one.
        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(CType(12, Single))
        End If

        'pass information on to the table objects
        Me._table.Refresh(font, color, keyColor, tableWidth)
    End Sub
    Public Overrides Sub CalculateDimensions()
        Me.InnerHeight = Me._table.Height
        Me.InnerWidth = Me._table.Width

        'set outer values
        Me.OuterWidth = Me._table.Width + Me.ExerciseNumberingAreaWidth
    End Sub
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts after the numbering area so the exercise number has room at the left.
        Me._table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me._table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me._table.RefreshKeyColor(keyColor)
    End Sub

    ''' <summary>
    ''' Shows a no-editor notice and returns False by default, so EditItem leaves the answer bank
    ''' unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)

    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me._table.ApplyFontColorChange(newColor)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me._table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me._table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function Clone() As Object
        Dim rcExercise As RatioConversionsExercise = _
                CType(MemberwiseClone(), RatioConversionsExercise)
        ' Value set, table and number label are cloned so the copy does not share these three
        ' objects with the original.
        rcExercise._valueSet = CType(Me._valueSet.Clone, RatioConversionsValueSet)
        rcExercise._table = CType(Me._table.Clone, RatioConversionsTable)
        rcExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, ZallaLor.MathResourceStudio.Components.XLabel)
        Return rcExercise
    End Function

    Public Overloads Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        'draw exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Me._table.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
