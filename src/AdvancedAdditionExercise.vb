' Models an addition exercise over a NumberGroup and lays it out for drawing, either stacked
' vertically or on one line. CreateStructure builds keyed, unpositioned labels and lines.
' RefreshStructureFormat fills in their text, font and colour, CalculateDimensions measures the
' exercise, and SetLocationLeft and SetLocationTop then place each element. Each step reads what
' the one before it set, so they run in that order after the orientation or numbers change. Edit
' lets the user change the numbers in a dialog and recomputes the solution, and WriteXml saves the
' numbers.
Imports System.Xml

Public Class AdvancedAdditionExercise
    Inherits LabelLineExercise

    Public Sub New(ByVal numberGroup As Math.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Adds only the first two numbers; later entries are ignored. The solution takes its currency
    ''' flag from the first number and gets decimal padding only in vertical layout, before
    ''' SetFormatting is applied.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim n1 As Math.Number = Me.NumberGroup.Numbers(0)
        Dim n2 As Math.Number = Me.NumberGroup.Numbers(1)
        Me.NumberGroup.Solution.DecimalValue = n1.DecimalValue + n2.DecimalValue
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(Me.NumberGroup.Solution.DecimalValue)
        If Me.NumberGroup.VerticalOrientation = True Then
            Me.NumberGroup.Solution.DecimalPadding = True
        Else
            Me.NumberGroup.Solution.DecimalPadding = False
        End If
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

    ''' <summary>
    ''' Discards all existing elements so the layout matches the current orientation and number
    ''' count. The keys given here are what every later step looks up.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)

        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()

        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            Me.CreateNewStructureVertical()
        Else
            Me.CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' For two numbers the list is number, number, answer, operand, plus a divider and an answer
    ''' line. The single operand is later placed beside the last number.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim i As Integer = 0

        Dim lbl As Components.XLabel
        For i = 0 To Me.NumberGroup.Numbers.Count - 1
            lbl = New Components.XLabel()
            lbl.Alignment = StringAlignment.Far
            Me.Labels.Add(lbl, "number")
        Next

        lbl = New Components.XLabel()
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "answer")

        lbl = New Components.XLabel()
        Me.Labels.Add(lbl, "operand")

        Dim l As Components.XLine
        l = New Components.XLine()
        Me.Lines.Add(l, "divider")

        l = New Components.XLine()
        Me.Lines.Add(l, "answerLine")
    End Sub

    ''' <summary>
    ''' Interleaves symbols so that, for two numbers, the labels read number, operand, number,
    ''' equals, answer. SetLocationLeftHorizontal places them left to right in this list order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim i As Integer = 0

        Dim lbl As Components.XLabel
        For i = 0 To Me.NumberGroup.Numbers.Count - 1
            lbl = New Components.XLabel()
            lbl.Alignment = StringAlignment.Far
            Me.Labels.Add(lbl, "number")

            If i = Me.NumberGroup.Numbers.Count - 1 Then
                lbl = New Components.XLabel()
                lbl.Alignment = StringAlignment.Far
                Me.Labels.Add(lbl, "equals")
            Else
                lbl = New Components.XLabel()
                lbl.Alignment = StringAlignment.Far
                Me.Labels.Add(lbl, "operand")
            End If
        Next

        lbl = New Components.XLabel()
        lbl.Alignment = StringAlignment.Far
        Me.Labels.Add(lbl, "answer")

        Dim l As Components.XLine
        l = New Components.XLine()
        Me.Lines.Add(l, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        'Replace blank structure with numbers
        Dim i As Integer

        Dim lbl As Components.XLabel
        ' i counts number labels as they are met, so the nth number label shows Numbers(n); this
        ' relies on Labels enumerating in insertion order.
        For Each lbl In Me.Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Text = Me.NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    lbl.Font = font
                    lbl.CalculateDimensions()
                    lbl.Color = color
                Case "operand"
                    lbl.Text = My.Resources.Resources.SymbolAddition
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()
                Case "equals"
                    lbl.Text = My.Resources.Resources.SymbolEquivalent
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()
                ' Only the answer uses keyColor, which is the one label ApplyKeyColorChange
                ' updates later.
                Case "answer"
                    lbl.Text = Me.NumberGroup.Solution.FormattedValue
                    lbl.Font = font
                    lbl.Color = keyColor
                    lbl.CalculateDimensions()
            End Select
        Next

        Dim l As Components.XLine
        For Each l In Me.Lines
            l.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Orientation = Enums.OrientationEnumeration.Vertical Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Fits the widest number while letting each number after the first sit CurrencyAlignmentFactor
    ''' further left. With a factor of 6 and widths 40 then 50: 50 &gt; 34, so w = 56, and then the
    ''' operand width is added. OuterWidth also adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim id As Integer = 0
        Dim l As Components.XLabel
        Dim w As Integer = 0

        For Each l In Me.Labels
            If l.Key = "number" Then
                If id = 0 Then
                    w = l.Width
                ElseIf l.Width > w - CurrencyAlignmentFactor Then
                    w = l.Width + CurrencyAlignmentFactor
                End If
                id += 1
            End If
        Next
        w += Me.Labels("operand").Width
        Me.InnerWidth = w
        Me.OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Adds a gap of 2 after each label to match the spacing in SetLocationLeftHorizontal; widths
    ''' 30, 10, 30, 10 and 40 give 130.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim w As Integer = 0

        For i = 0 To Me.Labels.Count - 1
            w += Me.Labels.Item(i).Width
            w += 2
        Next

        Me.InnerWidth = w
        Me.OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the number heights, then adds the answer height plus the gap of 2 that
    ''' SetLocationTopVertical leaves above it, plus the answer line's Width.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer = 0
        Dim intHeight As Integer = 0

        For i = 0 To Me.Labels.Count - 1
            If Me.Labels.Item(i).Key = "number" Then
                intHeight += Me.Labels.Item(i).Height
            End If
        Next
        intHeight += Me.Labels.Item("answer").Height + 2
        intHeight += Me.Lines.Item("answerLine").Width

        Me.InnerHeight = intHeight
    End Sub

    ''' <summary>
    ''' All labels share one row, so the answer's height stands for the whole exercise.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim intHeight As Integer = 0

        intHeight = Me.Labels("answer").Height

        Me.InnerHeight = intHeight
    End Sub

    ''' <summary>
    ''' Base positioning runs first, then the placement for the current orientation. The vertical
    ''' placement reads InnerWidth, so CalculateDimensions must already have run.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            Me.SetLocationLeftVertical(left)
        Else
            Me.SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns the first number and the answer on the inner right edge, and later numbers end
    ''' CurrencyAlignmentFactor short of it, the same offset CalculateInnerWidthVertical reserved.
    ''' The operand sits at the inner left edge, and both lines span the inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Dim numberArea As Integer = ExerciseNumberingAreaWidth

        Me.Labels("operand").Left = left + numberArea
        Me.Labels("answer").Left = left + numberArea + Me.InnerWidth - Me.Labels("answer").Width

        Dim lbl As Components.XLabel
        Dim id As Integer = 0

        For Each lbl In Me.Labels
            If lbl.Key = "number" Then
                If id = 0 Then
                    lbl.Left = left + numberArea + Me.InnerWidth - lbl.Width
                Else
                    lbl.Left = left + numberArea + Me.InnerWidth - lbl.Width - CurrencyAlignmentFactor
                End If
                id += 1
            End If
        Next

        Me.Lines("divider").X1 = left + numberArea
        Me.Lines("divider").X2 = left + numberArea + Me.InnerWidth
        Me.Lines("answerLine").X1 = left + numberArea
        Me.Lines("answerLine").X2 = left + numberArea + Me.InnerWidth

    End Sub

    ''' <summary>
    ''' Places labels left to right in list order with a gap of 2. The answer line runs from the
    ''' answer's left edge to left + columnWidth, the column's right edge.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim numberArea As Integer = ExerciseNumberingAreaWidth
        Dim thisLeft As Integer = left + numberArea

        Dim lbl As Components.XLabel
        For Each lbl In Me.Labels
            lbl.Left = thisLeft
            thisLeft += lbl.Width + 2
        Next
        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            Me.SetLocationTopVertical(top)
        Else
            Me.SetLocationTopHorizontal(top)
        End If

    End Sub

    ''' <summary>
    ''' With top 100 and two numbers each 20 high: the numbers go at 100 and 120, and the operand at
    ''' 120 because it follows the last number. The answer goes at 142, the divider at 141 and the
    ''' answer line at 142 plus the answer's height.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim thisTop As Integer = top
        Dim operandTop As Integer = 0

        Dim lbl As Components.XLabel
        For Each lbl In Me.Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Top = thisTop
                    operandTop = thisTop
                    thisTop += lbl.Height
                Case "operand"
                    lbl.Top = operandTop
                Case "answer"
                    lbl.Top = thisTop + 2
            End Select
        Next

        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1

        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + _
            Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + _
            Me.Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Every label shares the given top, and the answer line runs along the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Dim lbl As Components.XLabel
        For Each lbl In Me.Labels
            lbl.Top = top
        Next

        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + _
            Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + _
            Me.Labels("answer").Height
    End Sub

    ''' <summary>
    ''' Writes one exercise element holding a number element for each entry. It uses the invariant
    ''' culture so the values do not depend on locale, and the solution is not written. When writer
    ''' is Nothing, nothing is written and Nothing is returned.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("exercise")
            Dim i As Integer = 0
            For i = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(i).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(i).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Returns True after OK, once the solution is updated. After Cancel the function reaches End
    ''' Using without a Return and yields the Boolean default, False. Using disposes the dialog in
    ''' both cases.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim i As Integer
        Dim n As Math.Number
        Dim numValue As Decimal

        Using myInteger As New AdvancedAdditionEditor
        myInteger.GroupBox1.Text = Me.ExerciseNumber.Text

        'Copy values from Exercise NumberGroup object to Editor's text boxes
        For Each n In Me.NumberGroup.Numbers
            ' Box i shows number i's DecimalValue, converted with the current culture so CDec can
            ' read it back below.
            myInteger.TextBoxArray(i).Text = CStr(n.DecimalValue)
            myInteger.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim r As DialogResult = myInteger.ShowDialog

        If r = DialogResult.OK Then
            'Copy from Editor's TextBoxes to Exercise NumberGroup object
            i = 0
            For Each n In Me.NumberGroup.Numbers
                If myInteger.TextBoxArray(i).Text <> String.Empty Then
                    ' The editor's OK check has already parsed this text. Currency values are
                    ' brought to two decimal places: 3.5 becomes 35 and 3 becomes 300, the digits
                    ' of 3.50 and 3.00, before DecimalPlaces is set to 2 and RemoveDecimals runs.
                    numValue = CDec(myInteger.TextBoxArray(i).Text)
                    n.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(numValue)
                    If n.Currency = True Then
                        If n.DecimalPlaces = 1 Then
                            numValue *= 10
                        End If
                        If n.DecimalPlaces = 0 Then
                            numValue *= 100
                        End If
                        n.DecimalPlaces = 2
                    End If
                    n.GeneratedValue = Math.Utilities.RemoveDecimals(numValue)

                Else
                    'value is blank so set number to 0
                    n.GeneratedValue = 0
                End If
                ' The edited value replaces any earlier modification, and decimal formatting is
                ' refreshed before CalculateSolution reads the numbers.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i += 1
            Next

            Me.CalculateSolution()

            Return True
        End If

        End Using
    End Function

    ''' <summary>
    ''' The shallow MemberwiseClone copy is passed to the base Clone overload, and that result is
    ''' returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim bc As AdvancedAdditionExercise = MyBase.MemberwiseClone()
        bc = MyBase.Clone(bc)
        Return bc
    End Function

End Class
