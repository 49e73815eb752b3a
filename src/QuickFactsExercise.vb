' Builds, measures, positions and draws one quick-facts arithmetic problem as keyed labels and
' lines. CreateStructure picks the pieces for the orientation and operation,
' RefreshStructureFormat sets their text and font and measures them, CalculateDimensions turns
' those sizes into inner and outer size, and SetLocationLeft and SetLocationTop place them, each
' step reading what the previous one left. Key sets differ by layout: vertical division has no
' operand label and only a dividerLine, and horizontal adds an equals label with only an
' answerLine. Numbers and solution come from the QuickFactsValueSet handed to the constructor.
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components

Public Class QuickFactsExercise
    Inherits Exercise

#Region "Declarations"
    ''' <summary>
    ''' Labels looked up by key (value1, value2, operand, equals, answer); which keys exist depends
    ''' on the layout built by CreateStructure.
    ''' </summary>
    Private _labels As New XLabelCollection
    ''' <summary>
    ''' Lines keyed dividerLine and answerLine; each layout holds only the ones it uses.
    ''' </summary>
    Private _lines As New XLineCollection
    Private _valueSet As New QuickFactsValueSet
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Keeps the caller's value set itself rather than a copy, so changes made through Edit are
    ''' seen by whoever passed it in.
    ''' </summary>
    Public Sub New(ByVal valueSet As QuickFactsValueSet)
        _valueSet = valueSet
    End Sub
#End Region

#Region "Create"
    Public Overrides Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)
        ' Orientation is stored first because the builders and every later layout step branch on
        ' it; both collections are then emptied so a repeated call rebuilds rather than adding a
        ' second set under the same keys.
        Me.Orientation = orientation

        'Empty the structure
        _labels.Clear()
        _lines.Clear()

        'Set label and line collections
        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Values and answer use Far alignment and the operand Near, matching SetLocationLeftVertical,
    ''' which right-aligns the first three to one edge and puts the operand at the left.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        'Labels
        Dim qfLabel As New XLabel
        With qfLabel
            .Alignment = StringAlignment.Far        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "value1")
        qfLabel = New XLabel
        With qfLabel
            .Alignment = StringAlignment.Far        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "value2")
        ' Vertical division gets no operand label; RefreshStructureFormat and the layout methods
        ' never look one up for it.
        If _valueSet.Operation <> QuickFactsOperationEnumeration.Division Then
            qfLabel = New XLabel
            With qfLabel
                .Alignment = StringAlignment.Near        'Set alignment first time text is set
            End With
            _labels.Add(qfLabel, "operand")
        End If
        qfLabel = New XLabel
        qfLabel.Alignment = StringAlignment.Far        'Set alignment first time text is set
        _labels.Add(qfLabel, "answer")

        'Lines
        Dim line As XLine
        ' Division uses one line with the division style, whose arms are sized in
        ' SetLocationTopVerticalDivision; other operations get a divider above the answer and a
        ' line below it.
        If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
            line = New XLine
            With line
                .Style = "division"
            End With
            _lines.Add(line, "dividerLine")
        Else
            line = New XLine
            _lines.Add(line, "dividerLine")
            line = New XLine
            _lines.Add(line, "answerLine")
        End If
    End Sub

    ''' <summary>
    ''' Horizontal layout holds all five labels, each Near-aligned, and only an answer line;
    ''' SetLocationLeftHorizontal places them in the order value1, operand, value2, equals, answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        'Labels
        Dim qfLabel As New XLabel
        With qfLabel
            .Alignment = StringAlignment.Near        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "value1")
        qfLabel = New XLabel
        With qfLabel
            .Alignment = StringAlignment.Near        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "value2")
        qfLabel = New XLabel
        With qfLabel
            .Alignment = StringAlignment.Near        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "operand")
        qfLabel = New XLabel
        With qfLabel
            .Alignment = StringAlignment.Near        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "equals")
        qfLabel = New XLabel
        With qfLabel
            .Alignment = StringAlignment.Near        'Set alignment first time text is set
        End With
        _labels.Add(qfLabel, "answer")

        'Lines
        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub
#End Region

#Region "Text"
    ''' <summary>
    ''' Needs CreateStructure to have run; sets each label's text from the value set, then font and
    ''' color, then measures it so CalculateDimensions can use the sizes.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each qfLabel As XLabel In _labels
            Select Case qfLabel.Key
                Case "value1"
                    ' Integer values become the label text through implicit conversion.
                    qfLabel.Text = _valueSet.FirstValue
                Case "value2"
                    qfLabel.Text = _valueSet.SecondValue
                Case "operand"
                    ' The skip only affects the text; font, color and measurement below still run
                    ' for this label.
                    If _valueSet.Operation = QuickFactsOperationEnumeration.Division And _
                    Me.Orientation = Enums.OrientationEnumeration.Vertical Then
                        Exit Select
                    End If
                    qfLabel.Text = Operand()
                Case "equals"
                    If Me.Orientation = Enums.OrientationEnumeration.Horizontal Then
                        qfLabel.Text = My.Resources.SymbolEquivalent
                    End If
                Case "answer"
                    qfLabel.Text = _valueSet.Solution
            End Select

            qfLabel.Font = font
            ' Every label gets the plain color here, the answer included; the answer is then
            ' repainted with keyColor after the loop.
            qfLabel.Color = color
            qfLabel.CalculateDimensions()
        Next

        'Answer key color
        _labels("answer").Color = keyColor

        'Lines
        Dim line As XLine
        For Each line In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Symbol for the operand label; division uses the horizontal division format from
    ''' Math.Utilities, and an operation outside the four cases gives an empty string.
    ''' </summary>
    Private Function Operand() As String
        Select Case _valueSet.Operation
            Case QuickFactsOperationEnumeration.Addition
                Return My.Resources.SymbolAddition
            Case QuickFactsOperationEnumeration.Subtraction
                Return My.Resources.SymbolSubtraction
            Case QuickFactsOperationEnumeration.Multiplication
                Return My.Resources.SymbolMultiplication
            Case QuickFactsOperationEnumeration.Division
                Return Math.Utilities.GetHorizontalDivisionFormat
            Case Else
                Return String.Empty
        End Select
    End Function
#End Region

#Region "Dimensions"
    ''' <summary>
    ''' The vertical division width follows VerticalDivisionFormat, as SetLocationLeft does.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' Label sizes come from RefreshStructureFormat, so it must run first; the two calls in
        ' each branch don't depend on each other.
        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                CalculateInnerWidthVerticalDivision()
                CalculateInnerHeightVerticalDivision()
            Else
                CalculateInnerWidthVertical()
                CalculateInnerHeightVertical()
            End If

        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Wider of the two values plus the operand, which sits to their left. For value1 30, value2 24
    ''' and operand 10 the inner width is 40; OuterWidth adds ExerciseNumberingAreaWidth.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer
        If _labels("value1").Width > _labels("value2").Width Then
            width = _labels("value1").Width
        Else
            width = _labels("value2").Width
        End If
        width = width + _labels("operand").Width
        Me.InnerWidth = width                                                      'Set value
        Me.OuterWidth = width + ExerciseNumberingAreaWidth     'Outer width
    End Sub
    Private Sub CalculateInnerWidthVerticalDivision()
        Dim width As Integer = 0

        ' The answer stacks over value1 beside divisor value2 in the standard layout (MRS3), and
        ' under value2 beside value1 in the nonstandard one. The width is the wider of the stacked
        ' value and the answer, plus the value beside them and a gap of 4. With value1 20, answer 14
        ' and value2 12 in the standard layout, the width is 36.
        Dim stacked As String = "value2"
        Dim beside As String = "value1"
        If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
            stacked = "value1"
            beside = "value2"
        End If
        width = System.Math.Max(_labels(stacked).Width, _labels("answer").Width) + _labels(beside).Width + 4

        Me.InnerWidth = width                                              'Set value
        Me.OuterWidth = width + ExerciseNumberingAreaWidth     'Outer width
    End Sub

    ''' <summary>
    ''' Stacks value1, value2 and answer, adds the 2 gap SetLocationTopVertical leaves above the
    ''' answer, and adds the answer line's Width. Heights of 20 each and a line Width of 1 give 63.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer
        height += _labels("value1").Height
        height += _labels("value2").Height
        height += _labels("answer").Height + 2
        height += _lines("answerLine").Width
        Me.InnerHeight = height                                         'Set value
    End Sub
    ''' <summary>
    ''' The answer row above one row holding both values, plus 2; heights of 20 give 42.
    ''' </summary>
    Private Sub CalculateInnerHeightVerticalDivision()
        Dim height As Integer = _labels("answer").Height + _
        _labels("value2").Height + 2 'Set value
        Me.InnerHeight = height
    End Sub

    ''' <summary>
    ''' Every label width plus 2 each, the gap SetLocationLeftHorizontal puts between labels; the
    ''' last 2 trails the answer. Widths 10, 8, 10, 8 and 12 give 48 + 10 = 58.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer
        Dim qfLabel As XLabel
        For Each qfLabel In _labels
            width += qfLabel.Width()
            width += 2
        Next
        Me.InnerWidth = width                                            'Set value
        Me.OuterWidth = width + ExerciseNumberingAreaWidth              'Outer width
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = _labels("value1").Height               'Set value (first label is the tallest)
    End Sub

    ''' <summary>
    ''' Measured width, so it is only meaningful after RefreshStructureFormat.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

#End Region

#Region "Locations"
    ''' <summary>
    ''' Base runs first; the branches here mirror CalculateDimensions, whose InnerWidth the plain
    ''' vertical and standard division methods use to find the right edge.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then

                If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then      'Standard (MRS3)

                    SetLocationLeftVerticalDivision(left)

                Else                                                        'Nonstandard

                    SetLocationLeftVerticalDivisionNonStandard(left)

                End If
            Else
                SetLocationLeftVertical(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns both values and the answer at contentRight and puts the operand at contentLeft;
    ''' both lines span the full inner width. With left 100, numbering width 20 and InnerWidth 40,
    ''' contentRight is 160 and a value 30 wide starts at 130.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        'Position the top and bottom values and problem lines

        'Calculate right side
        Dim contentRight As Integer = left + ExerciseNumberingAreaWidth + Me.InnerWidth
        Dim contentLeft As Integer = left + ExerciseNumberingAreaWidth

        With _labels
            'Set right side
            .Item("value1").Left = contentRight - _labels("value1").Width
            .Item("value2").Left = contentRight - _labels("value2").Width
            .Item("answer").Left = contentRight - _labels("answer").Width

            'Operand
            .Item("operand").Left = contentLeft
        End With

        'Lines
        With _lines
            .Item("dividerLine").X1 = contentLeft
            .Item("dividerLine").X2 = contentRight

            .Item("answerLine").X1 = contentLeft
            .Item("answerLine").X2 = contentRight
        End With
    End Sub
    ''' <summary>
    ''' Right-aligns the wider of value1 and answer to the content's right edge; the narrower is
    ''' right-aligned under it when value1 is wider, otherwise value1 starts at the answer's left.
    ''' The divisor sits 4 to the left. With left 0, numbering width 20, InnerWidth 36, value1 20,
    ''' answer 14 and value2 12: value1 at 36, answer at 42, value2 at 20, and the line runs from 34
    ''' to 56.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivision(ByVal left As Integer)
        Dim l As XLabel
        'Position the top and bottom values and problem lines
        If _labels("value1").Width >= _labels("answer").Width Then
            l = _labels("value1")
            l.Left = left + ExerciseNumberingAreaWidth + _
            InnerWidth - l.Width
            l = _labels("answer")
            l.Left = _labels("value1").Left + _labels("value1").Width - _labels("answer").Width
        Else
            l = _labels("answer")
            l.Left = left + ExerciseNumberingAreaWidth + _
            InnerWidth - l.Width
            l = _labels("value1")
            l.Left = _labels("answer").Left
        End If
        l = _labels("value2")
        l.Left = _labels("value1").Left - l.Width - 4

        'Lines
        _lines("dividerLine").X1 = _labels("value1").Left - 2
        _lines("dividerLine").X2 = _labels("value1").Left + _labels("value1").Width
    End Sub
    ''' <summary>
    ''' Dividend at the content's left, divisor 2 to its right, answer starting at the divisor's
    ''' left; the line covers the divisor's column for the wider of divisor and answer.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivisionNonStandard(ByVal left As Integer)

        _labels("value1").Left = left + ExerciseNumberingAreaWidth
        _labels("value2").Left = _labels("value1").Left + _labels("value1").Width + 2
        _labels("answer").Left = _labels("value2").Left

        Dim width As Integer
        If _labels("answer").Width > _labels("value2").Width Then
            width = _labels("answer").Width
        Else
            width = _labels("value2").Width
        End If

        _lines("dividerLine").X1 = _labels("value2").Left
        _lines("dividerLine").X2 = _labels("value2").Left + width
    End Sub

    ''' <summary>
    ''' Places labels left to right as value1, operand, value2, equals, answer with gaps of 2; the
    ''' answer line runs from the answer's left to left + columnWidth, the end of the column. With
    ''' left 0, numbering 20 and widths 10, 8, 10, 8, the answer starts at 64.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth

        _labels("value1").Left = labelLeft
        labelLeft += _labels("value1").Width + 2

        _labels("operand").Left = labelLeft
        labelLeft += _labels("operand").Width + 2

        _labels("value2").Left = labelLeft
        labelLeft += _labels("value2").Width + 2

        _labels("equals").Left = labelLeft
        labelLeft += _labels("equals").Width + 2

        _labels("answer").Left = labelLeft

        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Same branching as SetLocationLeft, so both place the pieces for one layout.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then

                If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then      'Standard (MRS3)

                    SetLocationTopVerticalDivision(top)

                Else                                                        'Nonstandard

                    SetLocationTopVerticalDivisionNonStandard(top)

                End If
            Else
                SetLocationTopVertical(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' Stacks the values from top, leaving labelTop below the last one, and sets the answer 2 below
    ''' that. The operand takes top1, the top of the last value visited before it, so it depends on
    ''' the collection yielding labels in the order CreateNewStructureVertical added them, where it
    ''' lines up with value2. With top 100 and heights 20: value1 100, value2 120, answer 142,
    ''' divider at 141, answer line at 162.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim labelTop As Integer = top
        Dim top1 As Integer

        For Each qfLabel As XLabel In _labels
            Select Case qfLabel.Key
                Case "value1", "value2"
                    qfLabel.Top = labelTop
                    top1 = labelTop

                    labelTop += qfLabel.Height
                Case "operand"
                    qfLabel.Top = top1
                Case "answer"
                    qfLabel.Top = labelTop + 2
            End Select
        Next

        'Lines
        _lines("dividerLine").Y1 = _labels("answer").Top - 1
        _lines("dividerLine").Y2 = _labels("answer").Top - 1

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub
    ''' <summary>
    ''' Answer goes at Me.Top, and both values share the row below it at top plus the answer's
    ''' height. The bracket's arm height is 80% and depth 10% of value1's height, so 20 gives 16 and
    ''' 2.
    ''' </summary>
    Private Sub SetLocationTopVerticalDivision(ByVal top As Integer)
        Dim labelTop As Integer = top

        Dim label As XLabel
        'Move answer down to label top
        label = _labels("answer")
        label.Top = Me.Top
        labelTop += label.Height

        'Move other two up
        label = _labels("value2")
        label.Top = labelTop
        label = _labels("value1")
        label.Top = labelTop

        'Lines
        _lines("dividerLine").Y1 = _labels("value1").Top - 1
        _lines("dividerLine").Y2 = _labels("value1").Top - 1
        _lines("dividerLine").ArmHeight = CInt(_labels("value1").Height * 0.8)
        _lines("dividerLine").ArmDepth = CInt(_labels("value1").Height * 0.1)
    End Sub
    ''' <summary>
    ''' Values share the top row and the answer goes under the divisor; the line sits 1 above the
    ''' answer, and ArmDepth is not set here.
    ''' </summary>
    Private Sub SetLocationTopVerticalDivisionNonStandard(ByVal top As Integer)
        Dim label As XLabel

        _labels("value1").Top = top
        _labels("value2").Top = top
        label = _labels("answer")
        label.Top = top + _labels("value2").Height

        _lines("dividerLine").Y1 = _labels("answer").Top - 1
        _lines("dividerLine").Y2 = _labels("answer").Top - 1
        _lines("dividerLine").ArmHeight = CInt(_labels("value2").Height * 0.8)
    End Sub

    ''' <summary>
    ''' One row at top for every label, with the answer line under the answer.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each qfLabel As XLabel In _labels
            qfLabel.Top = top
        Next
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub
#End Region

#Region "Answers and Keys"
    ''' <summary>
    ''' Only the answer label changes; the lines keep the plain color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each qfLabel As XLabel In _labels
            If qfLabel.Key = "answer" Then
                qfLabel.Color = keyColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' The integer solution becomes a string by implicit conversion.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' Vertical division holds no answerLine, only the dividerLine, so the lookup is skipped
        ' there.
        If _valueSet.Operation = QuickFactsOperationEnumeration.Division And _
        Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            'Don't draw answer key because it is part of the info line key
        Else
            _lines("answerLine").Visible = visible
        End If
    End Sub
#End Region

#Region "Edit"
    ''' <summary>
    ''' Returns True only when OK is pressed, the first box is not empty and both boxes hold numbers.
    ''' Text that isn't a number is rejected. The labels keep their old text until RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim result As Boolean
        Dim editor As New QuickFactsEditor

        'Set initial values
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = _valueSet.FirstValue
        editor.TextBox2.Text = _valueSet.SecondValue

        'Show dialog and store result
        Dim dlgResult As Windows.Forms.DialogResult = editor.ShowDialog

        'Adjust exercise object
        If dlgResult = Windows.Forms.DialogResult.OK Then
            ' An empty first box leaves result False and the value set unchanged; the second box
            ' isn't checked here, so an empty second box fails at CInt.
            If editor.TextBox1.Text <> String.Empty Then
                Try
                    ' Both boxes are converted before anything is stored, so a bad second value
                    ' leaves the first unchanged too. CInt rounds to even, so 2.5 gives 2 and 3.5
                    ' gives 4.
                    Dim firstValue As Integer = CInt(editor.TextBox1.Text.Trim)
                    Dim secondValue As Integer = CInt(editor.TextBox2.Text.Trim)
                    _valueSet.FirstValue = firstValue
                    _valueSet.SecondValue = secondValue
                    'Recalculate solution
                    _valueSet.CalculateSolution()
                    result = True
                Catch ex As InvalidCastException
                    result = False
                End Try
            End If
        End If

        Return result
    End Function
#End Region

#Region "Apply"
    ''' <summary>
    ''' Recolors every label, the answer included, so the key color is lost until
    ''' ApplyKeyColorChange or RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Dim l As XLabel
        For Each l In _labels
            l.Color = newColor
        Next
        Dim ln As XLine
        For Each ln In _lines
            ln.Color = newColor
        Next
    End Sub
#End Region

#Region "Adjustments"
    ''' <summary>
    ''' Shifts every label and both ends of every line by the same amount, keeping the layout's
    ''' shape.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Dim l As XLabel
        For Each l In _labels
            l.Left += leftAdjustment
        Next
        Dim ln As XLine
        For Each ln In _lines
            ln.X1 += leftAdjustment
            ln.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Dim l As XLabel
        For Each l In _labels
            l.Top += topAdjustment
        Next
        Dim ln As XLine
        For Each ln In _lines
            ln.Y1 += topAdjustment
            ln.Y2 += topAdjustment
        Next
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' MemberwiseClone shares the value set, both collections and the exercise number with the
    ''' original, so each is swapped for the result of its own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exercise As QuickFactsExercise = CType(Me.MemberwiseClone, QuickFactsExercise)
        exercise._valueSet = CType(_valueSet.Clone, QuickFactsValueSet)
        exercise._labels = CType(_labels.Clone, XLabelCollection)
        exercise._lines = CType(_lines.Clone, XLineCollection)
        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return exercise
    End Function
#End Region

#Region "Draw"
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
    ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
    ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        ' The exercise number is always drawn and the answer label only when drawKey is set; lines
        ' follow their Visible flag, not drawKey.
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Dim qfLabel As XLabel
        For Each qfLabel In _labels
            If qfLabel.Key = "answer" Then
                If drawKey Then
                    qfLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                End If
            Else
                qfLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If

        Next
        Dim qfLine As XLine
        For Each qfLine In _lines
            If qfLine.Visible Then
                qfLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
#End Region

#Region "XML"

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region
End Class
