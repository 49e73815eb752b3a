''' <summary>
''' Lays out and draws one unit-conversion exercise as a row: question, equivalence sign, answer and
''' unit abbreviation, with a line under the answer. CreateStructure builds the keyed labels and
''' line first. RefreshStructureFormat then fills text, font and colour from ValueSet, and
''' CalculateDimensions sizes the row from label widths. SetLocationLeft and SetLocationTop place
''' the pieces, and the Adjust methods shift them afterwards. Edit changes the original value
''' through USMeasureEditor, and Draw shows the answer only when the key is requested.
''' </summary>
Public Class USMeasureExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Labels are looked up by the keys "question", "equals", "answer" and "symbol", and insertion
    ''' order sets their left-to-right order in SetLocationLeft.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Friend Property ValueSet() As New USMeasureValueSet

    Public Sub New(ByVal valueSet As USMeasureValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        _labels.Clear()
        _lines.Clear()

        Dim label As Components.XLabel
        Dim line As Components.XLine

        'labels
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
        ' Added last, so the running layout would place it after the answer, but SetLocationLeft
        ' then pins it to the column's right edge.
        _labels.Add(label, "symbol")

        'lines
        line = New Components.XLine
        _lines.Add(line, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' A missing font falls back to a 12-point sans-serif font from Utilities.
        If font Is Nothing Then font = Utilities.GetFullStyleSansSerifFont(12)
        Me.Color = color

        'labels
        For Each label As Components.XLabel In _labels
            Select Case label.Key
                Case "question"
                    label.Text = Me.ValueSet.FormattedQuestion
                    label.Font = font
                    ' Dimensions are recalculated after text and font change because
                    ' CalculateInnerWidthHorizontal sums the resulting widths.
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "symbol"
                    label.Text = Me.ValueSet.ConvertedUnit.Abbreviation
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = Me.ValueSet.FormattedSolution
                    label.Font = font
                    ' Only the answer takes keyColor, so the key can differ in colour from the
                    ' rest; ApplyFontColorChange skips it for the same reason.
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        'lines
        For Each line As Components.XLine In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Both passes read label sizes, so this must follow RefreshStructureFormat.
    ''' </summary>
    Public Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim innerWidth As Integer = 0
        For i As Integer = 0 To _labels.Count - 1
            innerWidth += _labels(i).Width
            ' Each label gets a 2-unit gap after it, plus one final 2-unit margin; widths 80, 10,
            ' 30 and 20 give 140 + 8 + 2 = 150.
            innerWidth += 2
        Next
        innerWidth += 2

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' All labels share one top, and the row height is taken from the question label alone.
        Me.InnerHeight = _labels("question").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels start after the numbering area and are packed left to right with 2-unit gaps in
        ' collection order.
        Dim runningLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        For Each label As Components.XLabel In _labels
            label.Left = runningLeft
            runningLeft += label.Width + 2
        Next
        ' The symbol ends flush with the column's right edge: left 100, column width 300 and
        ' symbol width 20 give Left 380. The answer line spans from the answer's left to that same
        ' edge, under both answer and symbol.
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        ' Labels align to Me.Top as left by the base call.
        For Each label As Components.XLabel In _labels
            label.Top = Me.Top
        Next
        ' The line sits at the answer's bottom edge, so the answer's height must already be
        ' calculated.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The dialog is disposed on leaving the Using block, including through the early Return.
        Using MyEditor As New USMeasureEditor

        MyEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        MyEditor.TextBox1.Text = CStr(Me.ValueSet.OriginalUnit.Value)

        Dim dr As Windows.Forms.DialogResult
        dr = MyEditor.ShowDialog()

        If dr = Windows.Forms.DialogResult.OK Then
            ' The editor's close check already guarantees a non-negative decimal on OK, and this
            ' test guards CDec. A cancelled dialog reaches the end without Return and yields
            ' False.
            If MyEditor.TextBox1.Text <> String.Empty Then
                Me.ValueSet.OriginalUnit.Value = CDec(MyEditor.TextBox1.Text)
                ' FormattedSolution now reflects the new value, but the labels keep their old text
                ' until RefreshStructureFormat runs again.
                ValueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.FormattedSolution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        For Each line As Components.XLine In _lines
            line.Visible = visible
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)

        For Each label As Components.XLabel In _labels
            If label.Key <> "answer" Then label.Color = newColor
        Next

        For Each line As Components.XLine In _lines
            line.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As Components.XLine In _lines
            ' Both endpoints move so the line stays aligned with the shifted labels.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone shares references, so ValueSet, both collections and the number label
        ' are replaced by their Clone results, and the copy does not hold the same objects.
        Dim o As USMeasureExercise = DirectCast(MyBase.MemberwiseClone, USMeasureExercise)
        o.ValueSet = DirectCast(Me.ValueSet.Clone, USMeasureValueSet)
        o._labels = DirectCast(_labels.Clone, Components.XLabelCollection)
        o._lines = DirectCast(_lines.Clone, Components.XLineCollection)
        o.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)

        Return o
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        'exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        'labels
        For Each label As Components.XLabel In _labels

            ' Drawing the answer only with drawKey yields either an exercise sheet or an answer
            ' key from one layout; the line follows its own Visible flag.
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If

        Next

        'lines
        For Each line As Components.XLine In _lines
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
