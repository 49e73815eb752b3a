' Addition exercise that sums a group of numbers and lays the sum out either as a vertical column
' or as one horizontal row such as "a + b = c". CreateStructure builds keyed labels and lines.
' CalculateSolution sets the answer. RefreshStructureFormat fills in text and measures each label,
' and CalculateDimensions turns those sizes into InnerWidth, OuterWidth and InnerHeight.
' SetLocationLeft and SetLocationTop then place everything. Each step reads results of the one
' before it, so they need that order. Edit round-trips the numbers through MultipleAddendsEditor,
' WriteXml saves them, and Clone copies the exercise.
Imports System.Globalization

Public Class MultipleAddendsExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As Math.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    '************************************************************************
    '	Summary:
    '		Calculates the Solution Values (Decimal,Text)
    '************************************************************************
    Public Overrides Sub CalculateSolution()
        ' Resetting the sum first keeps repeated calls from adding onto an old total. For example,
        ' addends 1.5 and 2.25 give 3.75.
        Me.NumberGroup.Solution.DecimalValue = 0D
        Dim number As Math.Number
        For Each number In Me.NumberGroup.Numbers
            Me.NumberGroup.Solution.DecimalValue += number.DecimalValue
        Next
        ' Currency is copied from the first number only, so the group must hold at least one
        ' number.
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        ' Decimal places come from the sum itself, not from the individual addends.
        Me.NumberGroup.Solution.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)
        ' The vertical layout turns decimal padding on and the horizontal layout turns it off.
        ' Solution.FormattedValue later becomes the answer label's text.
        If (Me.NumberGroup.VerticalOrientation = True) Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)

        Me.Orientation = orientation
        ' Clearing both collections lets a layout be rebuilt, for example after an orientation
        ' change, without duplicate keyed items.
        Me.Labels.Clear()
        Me.Lines.Clear()
        If (Me.Orientation = Enums.OrientationEnumeration.Vertical) Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Builds one right-aligned "addend" label per number in order, then "answer", then a single
    ''' "operand", plus a "divider" line above the answer and an "answerLine" line below it. The
    ''' operand comes after the addends so that SetLocationTopVertical puts it on the last addend's
    ''' row.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim index As Integer = 0
        For index = 0 To Me.NumberGroup.Numbers.Count - 1
            Dim NewLabel As Components.XLabel = New Components.XLabel
            NewLabel.Alignment = Drawing.StringAlignment.Far
            Me.Labels.Add(NewLabel, "addend")
        Next

        Dim AnswerLabel As Components.XLabel = New Components.XLabel
        AnswerLabel.Alignment = Drawing.StringAlignment.Far
        Me.Labels.Add(AnswerLabel, "answer")

        Dim OperandLabel As Components.XLabel = New Components.XLabel
        Me.Labels.Add(OperandLabel, "operand")

        Dim dividerLine As New Components.XLine
        Me.Lines.Add(dividerLine, "divider")

        Dim answerLine As New Components.XLine
        Me.Lines.Add(answerLine, "answerLine")
    End Sub

    ''' <summary>
    ''' The collection order here is the left-to-right screen order. Each addend is followed by an
    ''' "operand" label, except the last, which is followed by "equals"; "answer" comes at the end.
    ''' For example, three numbers give seven labels: a + b + c = answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        Dim index As Integer = 0
        For index = 0 To Me.NumberGroup.Numbers.Count - 1
            Dim NewLabel As Components.XLabel = New Components.XLabel
            NewLabel.Alignment = Drawing.StringAlignment.Far
            Me.Labels.Add(NewLabel, "addend")

            If (index = Me.NumberGroup.Numbers.Count - 1) Then
                Dim EqualsLabel As Components.XLabel = New Components.XLabel
                EqualsLabel.Alignment = Drawing.StringAlignment.Far
                Me.Labels.Add(EqualsLabel, "equals")
            Else
                Dim OperandLabel As Components.XLabel = New Components.XLabel
                OperandLabel.Alignment = Drawing.StringAlignment.Far
                Me.Labels.Add(OperandLabel, "operand")
            End If
        Next

        Dim AnswerLabel As Components.XLabel = New Components.XLabel
        AnswerLabel.Alignment = Drawing.StringAlignment.Far
        Me.Labels.Add(AnswerLabel, "answer")

        Dim answerLine As New Components.XLine
        Me.Lines.Add(answerLine, "answerLine")

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)

        ' addendIndex walks Numbers in the same order that the addend labels were added, so each
        ' label gets its own number.
        Dim addendIndex As Integer
        For Each label As Components.XLabel In Me.Labels
            Select Case label.Key
                Case "addend"
                    label.Text = Me.NumberGroup.Numbers(addendIndex).FormattedValue
                    addendIndex += 1
                    label.Font = font
                    ' Each label is measured after its text and font are set, because the later
                    ' width and height calculations read those sizes.
                    label.CalculateDimensions()
                    label.Color = color
                Case "operand"
                    label.Text = My.Resources.SymbolAddition
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = Me.NumberGroup.Solution.FormattedValue
                    label.Font = font
                    ' Only the answer uses keyColor, which lets ApplyKeyColorChange recolor it
                    ' alone.
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        For Each line As Components.XLine In Me.Lines
            line.Color = color
        Next

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)
        Me.Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Relies on the label sizes measured in RefreshStructureFormat, and must run before
    ''' SetLocationLeft, which reads InnerWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        If (Me.Orientation = Enums.OrientationEnumeration.Vertical) Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    Private Sub CalculateInnerWidthVertical()

        Dim index As Integer = 0
        Dim addendMaxWidth As Integer = 0

        ' The first addend sets the width. Every later addend reserves CurrencyAlignmentFactor
        ' more, because SetLocationLeftVertical shifts those addends left by that amount. For
        ' example, with a factor of 4, widths 30 then 28 give 32, since 28 > 26. The maximum never
        ' shrinks, because the test is the same as width + factor > max.
        For Each label As Components.XLabel In Me.Labels
            If (label.Key = "addend") Then
                If (index = 0) Then
                    addendMaxWidth = label.Width
                ElseIf (label.Width > addendMaxWidth - CurrencyAlignmentFactor) Then
                    addendMaxWidth = label.Width + CurrencyAlignmentFactor
                End If
                index += 1
            End If
        Next

        ' The operand's width is added so the plus sign fits to the left of the widest addend.
        addendMaxWidth += Me.Labels("operand").Width

        Me.InnerWidth = addendMaxWidth
        Me.OuterWidth = addendMaxWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim index As Integer = 0
        Dim addendSumWidth As Integer = 0

        ' Sums every label plus a 2-pixel gap after each, which matches the step in
        ' SetLocationLeftHorizontal. For example, widths 20, 10, 20, 10 and 30 give 100.
        For index = 0 To Me.Labels.Count - 1
            addendSumWidth += Me.Labels(index).Width
            addendSumWidth += 2
        Next

        Me.InnerWidth = addendSumWidth
        Me.OuterWidth = addendSumWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightVertical()

        Dim index As Integer = 0
        Dim totalHeight As Integer = 0

        ' The vertical height is the stacked addends, plus the answer with a 2-pixel gap above it,
        ' plus the answer line's Width. The divider sits inside that gap, so it adds nothing.
        For index = 0 To Me.Labels.Count - 1
            If (Me.Labels(index).Key = "addend") Then
                totalHeight += Me.Labels(index).Height
            End If
        Next

        totalHeight += (Me.Labels("answer").Height + 2)
        totalHeight += Me.Lines("answerLine").Width

        Me.InnerHeight = totalHeight

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim totalHeight As Integer = 0

        ' In the horizontal layout every label shares one row and one font, so the answer's height
        ' stands for the row.
        totalHeight = Me.Labels("answer").Height

        Me.InnerHeight = totalHeight

    End Sub

    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        ' The base call runs first, then the orientation-specific placement.
        MyBase.SetLocationLeft(left, columnWidth)

        If (Me.Orientation = Enums.OrientationEnumeration.Vertical) Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Me.Labels("operand").Left = left + Me.ExerciseNumberingAreaWidth
        ' The answer is right-aligned to the inner width's right edge, just past the numbering
        ' area.
        Me.Labels("answer").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("answer").Width

        Dim addendIndex As Integer = 0
        For Each label As Components.XLabel In Me.Labels
            If (label.Key = "addend") Then
                If (addendIndex = 0) Then
                    label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width
                Else  '  Always right justify the addends.
                    ' Later addends sit CurrencyAlignmentFactor further left than the first, which
                    ' matches the extra width reserved in CalculateInnerWidthVertical.
                    label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width - Me.CurrencyAlignmentFactor
                End If
                addendIndex += 1
            End If
        Next

        ' Both lines span the full inner width, from the numbering area's edge.
        Me.Lines("divider").X1 = left + Me.ExerciseNumberingAreaWidth
        Me.Lines("divider").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth
        Me.Lines("answerLine").X1 = left + Me.ExerciseNumberingAreaWidth
        Me.Lines("answerLine").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth

    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim currentLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        ' Labels are placed in collection order, each 2 pixels after the previous one, which
        ' matches CalculateInnerWidthHorizontal.
        For Each label As Components.XLabel In Me.Labels
            label.Left = currentLeft
            currentLeft += label.Width + 2
        Next

        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        ' The answer line runs from the answer's left edge to the column's right edge, not just
        ' under the answer label.
        Me.Lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        ' The base call sets Me.Top, which the vertical and horizontal helpers read.
        MyBase.SetLocationTop(top)

        If (Me.Orientation = Enums.OrientationEnumeration.Vertical) Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If

    End Sub

    Private Sub SetLocationTopVertical()

        Dim currentTop As Integer = Me.Top
        Dim commonTop As Integer = 0
        ' currentTop moves down one addend at a time. commonTop remembers the last addend's top
        ' for the operand, which is added after the addends. The answer sits 2 pixels below the
        ' stack.
        For Each label As Components.XLabel In Me.Labels
            Select Case label.Key
                Case "addend"
                    label.Top = currentTop
                    commonTop = currentTop
                    currentTop += label.Height
                Case "operand"
                    label.Top = commonTop
                Case "answer"
                    label.Top = currentTop + 2
            End Select
        Next

        ' The divider sits 1 pixel above the answer, inside the 2-pixel gap, and the answer line
        ' sits at the answer's bottom edge.
        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height

    End Sub

    Private Sub SetLocationTopHorizontal()

        For Each label As Components.XLabel In Me.Labels
            label.Top = Me.Top
        Next label

        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' A Nothing writer writes nothing. The same writer is returned either way so calls can be
        ' chained.
        If (writer Is Nothing = False) Then
            writer.WriteStartElement("exercise")

            Dim number As Integer
            For number = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                ' Each number is saved as its GeneratedValue and DecimalPlaces pair. Using the
                ' invariant culture keeps the output the same whatever the current locale.
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(number).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(number).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        Return writer

    End Function

    Public Overrides Function Edit() As Boolean
        Dim result As Boolean

        Dim index As Integer

        Dim editor As MultipleAddendsEditor = New MultipleAddendsEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        '  Transfer all NumberGroup values to the TextBox array.
        Dim number As Math.Number
        ' Only as many boxes as there are numbers get text and are enabled. The editor validates
        ' only enabled boxes.
        For Each number In Me.NumberGroup.Numbers
            editor.TextBoxArray(index).Text = number.DecimalValue
            editor.TextBoxArray(index).Enabled = True
            index += 1
        Next

        ' With an OK result, the editor's FormClosing has already checked that every enabled box
        ' parses.
        Dim editResult As DialogResult = editor.ShowDialog()
        If editResult = Windows.Forms.DialogResult.OK Then

            '  Transfer all values from the TextBox array to the NumberGroup.
            Dim inputValue As Decimal
            index = 0
            For Each number In Me.NumberGroup.Numbers
                '  Check for an empty value.
                If (editor.TextBoxArray(index).Text <> String.Empty) Then
                    inputValue = editor.TextBoxArray(index).Text
                    number.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(inputValue)
                    '  Handle all possible currency decimal input values (.1,1,1.2).
                    If (number.Currency = True) Then
                        If (number.DecimalPlaces = 1) Then
                            inputValue *= 10D
                        End If
                        If (number.DecimalPlaces = 0) Then
                            inputValue *= 100D
                        End If
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = Math.Utilities.RemoveDecimals(inputValue)
                Else
                    number.GeneratedValue = 0
                End If
                '  Set the modified value.
                number.ModifiedValue = CDec(number.GeneratedValue)
                '  Set the number format text and decimal places.
                number.SetDecimalFormatting()
                index += 1
            Next

            ' The sum is recalculated because the addends changed. The editor is disposed on both
            ' branches.
            Me.CalculateSolution()
            editor.Dispose()
            Return True
        Else
            editor.Dispose()
            ' result is still False here, so a cancelled edit reports no change.
            Return result
        End If

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone makes a shallow copy, and the base Clone overload then receives that
        ' copy; the value it returns is the one handed back.
        Dim exercise As MultipleAddendsExercise = CType(Me.MemberwiseClone(), MultipleAddendsExercise)
        exercise = CType(MyBase.Clone(exercise), MultipleAddendsExercise)
        Return exercise

    End Function

End Class
