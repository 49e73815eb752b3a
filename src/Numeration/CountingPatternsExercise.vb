' Shows a counting-pattern exercise: an instruction label with a table below it, both to the right
' of the exercise-number area. CreateStructure sizes the table from the value set.
' RefreshStructureFormat loads values, hints and instruction text into the table and label, and
' must run before CalculateDimensions or SetLocationTop, since both read the label height. Edit
' lets the user change the start, step and instructions, then recomputes the solution for the next
' refresh.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items

Namespace Numeration
Public Class CountingPatternsExercise
    Inherits Exercise

    Private _table As New CountingPatternsTable
    Private _label As New XLabel
    ''' <summary>
    ''' The constructor replaces this initial instance with the value set it is passed.
    ''' </summary>
    Private _valueSet As New CountingPatternsValueSet

    Sub New(ByVal valueSet As CountingPatternsValueSet)
        _valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' The table's row count comes from NumberOfCounts; hints are applied at once so the given
        ' cells are marked before any values are loaded.
        _table.Build(_valueSet.NumberOfCounts, 1)
        _table.ApplyHints(_valueSet.Hints)
        _label.Alignment = StringAlignment.Near
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        ' Values and hints are reapplied on each refresh, so a solution recomputed by Edit appears
        ' in the table here.
        _table.ApplyValues(_valueSet.Values)
        _table.ApplyHints(_valueSet.Hints)
        _table.Refresh(font, color, keyColor, cellSize)
        _label.Text = _valueSet.Instructions
        _label.Font = font
        _label.Color = color
        ' The label's height is set here and used for both the exercise height and the table's
        ' vertical offset.
        _label.CalculateDimensions()
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' A 2-unit gap separates label and table, matching SetLocationTop; a label 20 high over a
        ' table 100 high gives 122.
        InnerHeight = _table.Height + _label.Height + 2
        InnerWidth = _table.Width
        ' The outer width includes the numbering area; the inner width is only the table.
        OuterWidth = _table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

        ' The label and the table share the same left edge.
        _label.Left = left + ExerciseNumberingAreaWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _label.Top = top

        ' The table starts below the label plus the same 2-unit gap counted in
        ' CalculateDimensions.
        _table.SetLocationTop(top + _label.Height + 2)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _table.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the dialog on every exit, including the early Return True.
        Using form As New CountingPatternsEditor

        form.GroupBox1.Text = ExerciseNumber.Text
        form.TextBox1.Text = CStr(_valueSet.CountFrom)
        form.TextBox2.Text = CStr(_valueSet.CountBy)
        form.TextBox3.Text = _valueSet.Instructions

        Dim result As DialogResult = form.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            ' Only the start-value box is checked for empty. The result is True only when OK is
            ' pressed, that box has text and both the start and step boxes hold whole numbers.
            Dim countFrom As Integer
            Dim countBy As Integer
            If form.TextBox1.Text <> String.Empty AndAlso Integer.TryParse(form.TextBox1.Text.Trim, countFrom) AndAlso Integer.TryParse(form.TextBox2.Text.Trim, countBy) Then
                _valueSet.CountFrom = countFrom
                _valueSet.CountBy = countBy
                _valueSet.Instructions = form.TextBox3.Text.Trim
                ' Only the value set changes here; the table shows the new values at the next
                ' RefreshStructureFormat.
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using

        Return False
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        _table.ApplyFontColorChange(newColor)
        _label.Color = newColor
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _table.AdjustLocationLeft(leftAdjustment)
        _label.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _table.AdjustLocationTop(topAdjustment)
        _label.Top += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        Dim c As CountingPatternsExercise
        ' MemberwiseClone copies object references, so every reference field is then replaced with
        ' its own clone to keep the copy independent of the original.
        c = CType(Me.MemberwiseClone, CountingPatternsExercise)
        c._valueSet = CType(_valueSet.Clone, CountingPatternsValueSet)
        c._table = CType(_table.Clone, CountingPatternsTable)
        c._label = CType(_label.Clone, XLabel)
        c.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return c
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        ' All parts draw with the same offsets and zoom, so their relative layout is preserved.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        _label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Not implemented
        Return Nothing
    End Function

End Class
End Namespace
