' Lays out and draws one metric conversion exercise from a MetricMeasureValueSet: a row of
' question, equals sign, answer and unit-symbol labels, with an underline below the answer.
' Callers work in stages, each reading what the one before produced. CreateStructure builds the
' keyed labels and line, RefreshStructureFormat sets text, font and colours and measures each
' label, CalculateDimensions sums those sizes, and SetLocationLeft and SetLocationTop place the
' parts. The answer label carries the key colour and is drawn only on request. Edit changes the
' original value through MetricMeasureEditor and recomputes the solution.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Public Class MetricMeasureExercise
    Inherits Items.Exercise
#Region "Members"
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Private _valueSet As New MetricMeasureValueSet
#End Region

    Friend Property ValueSet() As MetricMeasureValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As MetricMeasureValueSet)
            _valueSet = Value
        End Set
    End Property

    Public Sub New(ByVal valueSet As MetricMeasureValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first lets the structure be rebuilt without keeping old parts. All four labels are
    ''' right-aligned, and each is reached later by its key.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        'Labels
        Dim label As Components.XLabel

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "question")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "symbol")

        'Lines
        Dim line As Components.XLine

        line = New Components.XLine
        _lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' A missing font falls back to a 12-point sans-serif font. Each label is measured after its
    ''' text and font are set, so the size matches what is drawn. The answer takes keyColor, while
    ''' the other labels and the line take color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        If font Is Nothing Then
            font = Utilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color

        'Labels
        Dim label As Components.XLabel
        For Each label In _labels
            Select Case label.Key
                Case "question"
                    label.Text = _valueSet.FormattedQuestion
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "symbol"
                    label.Text = ValueSet.ConvertedUnit.Abbreviation
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = _valueSet.FormattedSolution
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        'Lines
        Dim line As Components.XLine
        For Each line In _lines
            line.Color = color
        Next
    End Sub

    Public Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Adds 2 units of padding after every label, the last included. Widths 50, 10, 30 and 15 give
    ''' an inner width of 105 + 8 = 113, and the outer width adds the numbering area on the left.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim labelsTotalWidth As Integer = 0
        Dim i As Integer
        For i = 0 To _labels.Count - 1
            labelsTotalWidth += _labels(i).Width
            labelsTotalWidth += 2 'Pad between labels
        Next
        Me.InnerWidth = labelsTotalWidth
        Me.OuterWidth = labelsTotalWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The row is one line high, so the question label's height stands for the whole exercise.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = _labels("question").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    ''' <summary>
    ''' Labels start after the numbering area and follow one another in collection order with the
    ''' same 2-unit gap used in the width sum. The symbol is then moved flush to the column's right
    ''' edge, and the answer line runs from the answer's left to that edge. Example: left 10,
    ''' numbering width 20, widths 50, 10, 30, 15 and column width 200 put the question at 30,
    ''' equals at 82, answer at 94 and the symbol at 10 + 200 - 15 = 195, with the line from 94 to
    ''' 210.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth
        Dim label As Components.XLabel
        For Each label In _labels
            label.Left = labelLeft
            labelLeft += (label.Width + 2)
        Next

        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width

        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Every label shares the top set by the base class. The answer line is horizontal, along the
    ''' bottom edge of the answer label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim label As Components.XLabel
        For Each label In _labels
            label.Top = Me.Top
        Next

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    ''' <summary>
    ''' Only the answer label changes, so the key colour stays separate from the font colour applied
    ''' by ApplyFontColorChange.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Only an OK result with non-empty text stores the new original value, recomputes the solution
    ''' through CalculateSolution and returns True. Every other path reaches End Function and
    ''' returns the default False. The Using block disposes the dialog on each path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New MetricMeasureEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.OriginalUnit.Value)

        Dim result As DialogResult = editor.ShowDialog()
        If result = DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ValueSet.OriginalUnit.Value = CDec(editor.TextBox1.Text)

                'Calculate the solution
                ValueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Math.Utilities.NumberToCurrentCultureFormat(ValueSet.ConvertedUnit.Value)
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Dim line As Components.XLine
        For Each line In _lines
            line.Visible = visible
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Dim label As Components.XLabel
        For Each label In _labels
            If label.Key <> "answer" Then label.Color = newColor
        Next
        Dim line As Components.XLine
        For Each line In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim label As Components.XLabel
        For Each label In _labels
            label.Left += leftAdjustment
        Next
        Dim line As Components.XLine
        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim label As Components.XLabel
        For Each label In _labels
            label.Top += topAdjustment
        Next
        Dim line As Components.XLine
        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references. The value set, the label and line collections and the
    ''' exercise number are therefore replaced with clones, so the copy does not share them with the
    ''' original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim c As MetricMeasureExercise = CType(Me.MemberwiseClone, MetricMeasureExercise)
        c.ValueSet = CType(Me.ValueSet.Clone, MetricMeasureValueSet)
        c._labels = CType(_labels.Clone, Components.XLabelCollection)
        c._lines = CType(_lines.Clone, Components.XLineCollection)
        c.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return c
    End Function

    ''' <summary>
    ''' The exercise number is drawn first. The answer label appears only when drawKey is True, and
    ''' hidden lines are skipped.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Dim label As Components.XLabel
        For Each label In _labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next

        Dim line As Components.XLine
        For Each line In _lines
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
