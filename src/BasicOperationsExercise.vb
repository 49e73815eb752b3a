' Lays out and draws a two-operand arithmetic exercise as labels and lines looked up by string
' key, either stacked in a column with a divider line or in one row ending in an equals sign and
' the answer. Callers run CreateStructure to build the keyed labels for the orientation, then
' RefreshStructureFormat to fill in and measure their texts. CalculateDimensions then derives the
' inner and outer sizes, and SetLocationLeft and SetLocationTop place each label using those
' sizes. The Adjust methods shift items that are already placed. Draw renders them with one value
' hidden according to HiddenValue and HiddenValueStyle, while WriteXml and Clone copy the data
' out.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports System.Drawing
Imports System.Globalization
Imports System.Xml
Imports Utilities = ZallaLor.MathResourceStudio.Math.Utilities

Public MustInherit Class BasicOperationsExercise
    Inherits Exercise

#Region " Attributes "

    ''' <summary>
    ''' Colour handed to DrawHiddenValue when a hidden value is drawn; RefreshStructureFormat and
    ''' ApplyFontColorChange set it to the text colour.
    ''' </summary>
    Private m_lineColor As Color

#End Region

#Region " Properties "

    ''' <summary>
    ''' Stored as Integer but compared with HiddenValueEnumeration members to pick the label that
    ''' Draw hides; horizontal alignment in CreateStructure also reads it, so set it first.
    ''' </summary>
    Public Property HiddenValue() As Integer
    ''' <summary>
    ''' Compared with HiddenStyleEnumeration members and passed to DrawHiddenValue; Line style also
    ''' widens a hidden answer in vertical layout.
    ''' </summary>
    Public Property HiddenValueStyle() As Integer
    ''' <summary>
    ''' Compared with OperationsEnumeration members; it picks the operand symbol, the draw path and
    ''' the width rule.
    ''' </summary>
    Public Property Operation() As Integer

    ''' <summary>
    ''' Numbers(0) and Numbers(1) feed value1 and value2 and Solution feeds the answer. It stays
    ''' Nothing after the parameterless constructor until AddNumberGroup is called.
    ''' </summary>
    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property
    Private _numberGroup As NumberGroup

    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property
    ''' <summary>
    ''' The collections are created with the instance and replaced only on the target of Clone.
    ''' </summary>
    Private _lines As XLineCollection = New XLineCollection

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property
    Private _labels As XLabelCollection = New XLabelCollection

#End Region

#Region " Constructors "

    Protected Sub New()
    End Sub

    Protected Sub New(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

#End Region

#Region " Custom Methods "

    ''' <summary>
    ''' Label texts keep the old numbers until RefreshStructureFormat runs again.
    ''' </summary>
    Public Sub AddNumberGroup(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Both collections are cleared first, so rebuilding with the other orientation leaves no keys
    ''' from the previous layout; the new labels have no text or size until RefreshStructureFormat
    ''' runs.
    ''' </summary>
    Public Overrides Sub CreateStructure(orientation As OrientationEnumeration)
        Me.Orientation = orientation

        Me.Labels.Clear()
        Me.Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            Me.CreateNewStructureVertical()
        Else
            Me.CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The two values and the answer are right-aligned so their last digits line up in the column;
    ''' the operand sits left of value2, and the divider line separates value2 from the answer. This
    ''' layout has no equals label.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim label As XLabel

        label = New XLabel()
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "value1")

        label = New XLabel()
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "value2")

        label = New XLabel()
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        label = New XLabel()
        Me.Labels.Add(label, "operand")

        Dim line As XLine = New XLine()
        Me.Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' Creates five labels in reading order and no lines; only a value that is hidden gets centred
    ''' alignment. The answer label is always marked HiddenValue Answer, which AdjustLocationLeft
    ''' relies on to move its hidden span.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim label As XLabel

        label = New XLabel()
        If Me.HiddenValue = HiddenValueEnumeration.Value1 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Me.Labels.Add(label, "value1")

        label = New XLabel()
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "operand")

        label = New XLabel()
        If Me.HiddenValue = HiddenValueEnumeration.Value2 Then
            label.Alignment = StringAlignment.Center
        Else
            label.Alignment = StringAlignment.Near
        End If
        Me.Labels.Add(label, "value2")

        label = New XLabel()
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "equals")

        label = New XLabel()
        label.Alignment = StringAlignment.Near
        label.HiddenValue = HiddenValueEnumeration.Answer
        Me.Labels.Add(label, "answer")
    End Sub

    ''' <summary>
    ''' Applies font and colours, sets each label's text from its key, then measures it so the
    ''' widths CalculateDimensions reads are current. An Operation outside the four cases leaves the
    ''' operand text as it was. Because the member is Shadows, calls made through an Exercise-typed
    ''' reference bind to the base member instead.
    ''' </summary>
    Public Overridable Shadows Sub RefreshStructureFormat(ByVal font As Font,
                                                          ByVal color As Color,
                                                          ByVal keyColor As Color)
        For Each label As XLabel In Me.Labels
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            m_lineColor = color

            Select Case label.Key
                Case "value1"
                    label.Text = Me.NumberGroup.Numbers(0).FormattedValue
                Case "value2"
                    label.Text = Me.NumberGroup.Numbers(1).FormattedValue
                Case "operand"
                    Select Case Me.Operation
                        Case OperationsEnumeration.Addition
                            label.Text = My.Resources.SymbolAddition
                        Case OperationsEnumeration.Subtraction
                            label.Text = My.Resources.SymbolSubtraction
                        Case OperationsEnumeration.Multiplication
                            label.Text = My.Resources.SymbolMultiplication
                        Case OperationsEnumeration.Division
                            ' Division takes its symbol from Utilities rather than from the
                            ' resources used by the other operations.
                            label.Text = Utilities.GetHorizontalDivisionFormat()
                    End Select
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = Me.NumberGroup.Solution.FormattedValue
            End Select

            ' Measuring must follow the text assignment, since the size depends on the text.
            label.CalculateDimensions()
        Next

        For Each line As XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only labels take the key colour; lines keep the text colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As XLabel In Me._labels
            label.KeyColor = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Needs measured labels, and must run before SetLocationLeft, which reads InnerWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Takes the wider value, adds the operand width because the operand sits left of value2, then
    ''' lets a wider answer win. Example: value1 30, value2 24 and operand 8 give 38; an answer of
    ''' 45 makes it 45.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer = 0

        If Me.Labels("value1").Width > Me.Labels("value2").Width Then
            width = Me.Labels("value1").Width
        Else
            width = Me.Labels("value2").Width
        End If

        width += Me.Labels("operand").Width

        If Me.Labels("answer").Width > width Then
            width = Me.Labels("answer").Width
        End If

        'Adjust for huge answer
        If Not Me.Operation = OperationsEnumeration.Division Then
            ' A hidden answer in Line style, outside division, is stretched to the full inner
            ' width, so an answer of 20 against a width of 38 becomes 38.
            If Me.HiddenValue = HiddenValueEnumeration.Answer AndAlso Me.HiddenValueStyle = HiddenStyleEnumeration.Line Then
                If Me.Labels("answer").Width < width Then
                    Me.Labels("answer").Width = width
                End If
            End If
        End If

        Me.InnerWidth = width
        ' The outer width adds the numbering area to the left of the exercise.
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim widthLabel, widthRunningTotal As Integer

        ' Every label but the answer adds its width plus a 2-unit gap. Example: widths
        ' 20, 10, 20 and 10 give 68 without the answer. With an answer of 30, InnerWidth is
        ' then 100, and OuterWidth is 100 plus the numbering area.
        For index As Integer = 0 To Me.Labels.Count - 1
            If Me.Labels(index).Key <> "answer" Then
                widthLabel = Me.Labels(index).Width
                widthRunningTotal += widthLabel
                widthRunningTotal += 2
            End If
        Next

        ' This total already includes the 2-unit gap after the equals label.
        Me.InnerWidthSansAnswer = widthRunningTotal
        Me.InnerWidth = widthRunningTotal + 2 + Me.Labels("answer").Width
        Me.OuterWidth = Me.InnerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Adds the three stacked rows plus the 2-unit gap that holds the divider; the operand shares
    ''' value2's row. Example: rows of 15 give 47.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer

        height = Me.Labels("value1").Height + Me.Labels("value2").Height
        height = height + Me.Labels("answer").Height + 2

        Me.InnerHeight = height
    End Sub

    ''' <summary>
    ''' Every label shares one row, so only the answer's height is taken as the row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        height = Me.Labels("answer").Height

        Me.InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        ' The base placement runs first, then the labels are placed from the same left edge.
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            Me.SetLocationLeftVertical(left)
        Else
            Me.SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns value1, value2 and the answer on the edge at left plus numbering plus
    ''' InnerWidth, puts the operand on the left edge, and stretches the divider across the inner
    ''' width. Example: left 100, numbering 20, InnerWidth 38 and value2 width 24 give value2.Left
    ''' 134.
    ''' </summary>
    Private Sub SetLocationLeftVertical(left As Integer)
        Me.Labels("operand").Left = left + Me.ExerciseNumberingAreaWidth
        Me.Labels("answer").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("answer").Width
        Me.Labels("value1").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("value1").Width
        Me.Labels("value2").Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - Me.Labels("value2").Width
        Me.Lines("divider").X1 = left + Me.ExerciseNumberingAreaWidth
        Me.Lines("divider").X2 = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth
    End Sub

    ''' <summary>
    ''' Places labels left to right with 2-unit gaps after the numbering area. Example: left 0,
    ''' numbering 20 and widths 20, 10, 20, 10 put the answer at 88.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(left As Integer, columnWidth As Integer)
        Dim startLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        Me.Labels("value1").Left = startLeft
        startLeft += Me.Labels("value1").Width + 2

        Me.Labels("operand").Left = startLeft
        startLeft += Me.Labels("operand").Width + 2

        Me.Labels("value2").Left = startLeft
        startLeft += Me.Labels("value2").Width + 2

        Me.Labels("equals").Left = startLeft
        startLeft += Me.Labels("equals").Width + 2

        ' A hidden answer also gets a hidden span from its left edge to the column's right edge at
        ' left plus columnWidth.
        If Me.HiddenValue = HiddenValueEnumeration.Answer Then
            Me.Labels("answer").Left = startLeft
            Me.Labels("answer").HiddenValueX1 = startLeft
            Me.Labels("answer").HiddenValueX2 = left + columnWidth
        Else
            Me.Labels("answer").Left = startLeft
        End If
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            Me.SetLocationTopVertical(top)
        Else
            Me.SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' value2 and the operand share the second row, and the answer follows after a 2-unit gap with
    ''' the divider one unit above it. Example: top 0 and heights 15 give value2 at 15, the answer
    ''' at 32 and the divider at 31.
    ''' </summary>
    Private Sub SetLocationTopVertical(top As Integer)
        Dim startTop As Integer = top

        Me.Labels("value1").Top = startTop
        startTop += Me.Labels("value1").Height

        Me.Labels("value2").Top = startTop
        Me.Labels("operand").Top = startTop
        startTop += Me.Labels("value2").Height + 2

        Me.Labels("answer").Top = startTop
        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1
    End Sub

    Private Sub SetLocationTopHorizontal(top As Integer)
        For Each label As XLabel In Me.Labels
            label.Top = top
        Next
    End Sub

    Public Function AcquireHiddenValue() As Integer
        Return Me.HiddenValue
    End Function

    ''' <summary>
    ''' Returns the largest width among all labels, including the operand and equals labels, or 0
    ''' when there are none.
    ''' </summary>
    Public Function WidestLabel() As Integer
        Dim width As Integer = 0

        For Each label As XLabel In Me.Labels
            If label.Width > width Then
                width = label.Width
            End If
        Next

        Return width
    End Function

    ''' <summary>
    ''' Overwrites a measured width; the layout reflects it only after CalculateDimensions and the
    ''' SetLocation methods run again.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(width As Integer)
        _labels.Item("answer").Width = width
    End Sub

    Public Sub SetValue1LabelWidth(width As Integer)
        _labels.Item("value1").Width = width
    End Sub

    Public Sub SetValue2LabelWidth(width As Integer)
        _labels.Item("value2").Width = width
    End Sub

    ''' <summary>
    ''' Unlike ApplyKeyColorChange, this recolours lines too and updates the colour used for hidden
    ''' values.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
        m_lineColor = newColor
        For Each label As XLabel In _labels
            label.Color = newColor
        Next
        For Each line As XLine In Lines
            line.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' After the base shift, every label and line moves by the same amount so the layout keeps its
    ''' shape.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label In Me.Labels
            label.Left += leftAdjustment
            ' Only the horizontal answer label has HiddenValue Answer, so only its hidden span is
            ' moved with it.
            If label.HiddenValue = HiddenValueEnumeration.Answer Then
                label.HiddenValueX1 += leftAdjustment
                label.HiddenValueX2 += leftAdjustment
            End If
        Next
        For Each line In Me.Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Moves labels and both line ends down by the same amount as the base.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label In Me.Labels
            label.Top += topAdjustment
        Next
        For Each line In Me.Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Draws the exercise number first, then the labels through the path for the operation, then
    ''' only the visible lines. An Operation outside the four cases draws no labels.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, _
                              ByVal offsetLeft As Integer, _
                              ByVal offsetTop As Integer, _
                              ByVal zoom As Single, _
                              ByVal stringFormat As StringFormat, _
                              ByVal drawKey As Boolean)
        Dim line As XLine

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Select Case Me.Operation
            Case OperationsEnumeration.Addition, OperationsEnumeration.Subtraction, OperationsEnumeration.Multiplication
                Me.DrawNonDivision(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Case OperationsEnumeration.Division
                Me.DrawDivision(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Select

        For Each line In Me.Lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps HiddenValue to a label key, hides that label and draws the rest normally. A vertical
    ''' hidden value2 in Line style is drawn Blank instead, because the divider already lies under
    ''' it. Any other HiddenValue leaves the key empty, so every label is drawn.
    ''' </summary>
    Private Sub DrawNonDivision(ByVal graphics As Graphics, _
                                ByVal offsetLeft As Integer, _
                                ByVal offsetTop As Integer, _
                                ByVal zoom As Single, _
                                ByVal stringFormat As StringFormat, _
                                ByVal drawKey As Boolean)
        Dim hiddenKey As String = String.Empty
        Dim label As XLabel

        Select Case Me.HiddenValue
            Case HiddenValueEnumeration.Value1
                hiddenKey = "value1"
            Case HiddenValueEnumeration.Value2
                hiddenKey = "value2"
            Case HiddenValueEnumeration.Answer
                hiddenKey = "answer"
        End Select

        For Each label In Me._labels
            If label.Key = hiddenKey Then
                If Me.Orientation = OrientationEnumeration.Vertical And _
                    hiddenKey = "value2" And _
                    Me.HiddenValueStyle = HiddenStyleEnumeration.Line Then

                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, stringFormat, HiddenStyleEnumeration.Blank, drawKey, m_lineColor)
                Else
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, stringFormat, Me.HiddenValueStyle, drawKey, m_lineColor)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same hiding rule as for the other operations, except that the case switched to Blank is a
    ''' vertical hidden answer in Line style rather than value2.
    ''' </summary>
    Private Sub DrawDivision(ByVal graphics As Graphics, _
                             ByVal offsetLeft As Integer, _
                             ByVal offsetTop As Integer, _
                             ByVal zoom As Single, _
                             ByVal stringFormat As StringFormat, _
                             ByVal drawKey As Boolean)
        Dim hiddenKey As String = String.Empty
        Dim label As XLabel

        Select Case Me.HiddenValue
            Case HiddenValueEnumeration.Value1
                hiddenKey = "value1"
            Case HiddenValueEnumeration.Value2
                hiddenKey = "value2"
            Case HiddenValueEnumeration.Answer
                hiddenKey = "answer"
        End Select

        For Each label In Me._labels
            If label.Key = hiddenKey Then
                If Me.Orientation = OrientationEnumeration.Vertical And _
                    hiddenKey = "answer" And _
                    Me.HiddenValueStyle = HiddenStyleEnumeration.Line Then

                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, stringFormat, HiddenStyleEnumeration.Blank, drawKey, m_lineColor)
                Else
                    label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, stringFormat, Me.HiddenValueStyle, drawKey, m_lineColor)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the number group directly, so it does not depend on label texts having been refreshed.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.NumberGroup.Solution.FormattedValue
    End Function

    ''' <summary>
    ''' A null writer returns Nothing without writing. Otherwise writes one exercise element with a
    ''' number child per number, formatting the value and decimal places in the invariant culture so
    ''' the output does not depend on the machine's locale. Operation, hidden value and layout are
    ''' not written.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Return Nothing
        End If

        writer.WriteStartElement("exercise")

        For index As Integer = 0 To Me.NumberGroup.Numbers.Count - 1
            writer.WriteStartElement("number")
            writer.WriteAttributeString("value", Me.NumberGroup.Numbers(index).GeneratedValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(index).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Fills the caller-supplied instance with cloned labels, lines, number group and exercise
    ''' number, and returns that same instance; HiddenValue, HiddenValueStyle, Operation and the
    ''' line colour are not copied here. A null target throws ArgumentNullException.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As BasicOperationsExercise) As BasicOperationsExercise
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If

        clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(_lines.Clone, XLineCollection)
        clonedExercise._numberGroup = CType(Me.NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

#End Region

End Class
