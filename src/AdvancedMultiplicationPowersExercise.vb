' Models a multiplication exercise of two numbers drawn as keyed labels and lines, either stacked
' in a column or laid out in a single row. CalculateSolution multiplies the first two numbers into
' the group's Solution. CreateStructure builds the labels and lines for the chosen orientation,
' and RefreshStructureFormat fills in their text, font and colour and measures each label.
' CalculateDimensions then derives InnerWidth and InnerHeight from those measurements, and
' SetLocationLeft and SetLocationTop use InnerWidth and the label sizes, so the calls depend on
' that order. Edit lets the user retype the numbers and recomputes the solution, and WriteXml
' saves both numbers.
Imports ZallaLor.MathResourceStudio.Math

Public Class AdvancedMultiplicationPowersExercise
    Inherits LabelLineExercise

#Region "Constructor"


    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Only items 0 and 1 of the group are multiplied, so the group must hold at least two numbers
    ''' and any further ones are ignored.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Dim firstMultiplicand As Number = NumberGroup.Numbers.Item(0)
        Dim secondMultiplicand As Number = NumberGroup.Numbers.Item(1)

        NumberGroup.Solution.DecimalValue = firstMultiplicand.DecimalValue * secondMultiplicand.DecimalValue

        ' The result takes its currency flag from the first number alone.
        NumberGroup.Solution.Currency = NumberGroup.Numbers.Item(0).Currency

        ' Padding is switched off and the decimal places are taken from the product itself, so the
        ' shown precision follows the result rather than a fixed count.
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Formatting runs last so it sees the value, currency and decimal settings assigned above.
        NumberGroup.Solution.SetFormatting()

    End Sub

    ''' <summary>
    ''' The stored Orientation is what CalculateDimensions and both SetLocation methods branch on
    ''' later. Clearing first stops a repeated call from adding to the old components.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)

        Me.Orientation = orientation

        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = Enums.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Labels are added in a fixed order (one "number" per operand, then "answer", then "operand"),
    ''' and later loops rely on that order. For two operands the order is number, number, answer,
    ''' operand.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        Dim loop1 As Integer = 0
        Dim loop2 As Integer = 0
        Dim label As Components.XLabel
        Dim line As Components.XLine

        ' loop2 is 0, so this adds exactly one label per number in the group.
        For loop1 = loop2 To NumberGroup.Numbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Far
            Labels.Add(label, "number")
        Next

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        ' The multiplication sign keeps default alignment and is placed at the column's left edge,
        ' on the last number's row.
        label = New Components.XLabel
        Labels.Add(label, "operand")

        ' The divider ends up 1 pixel above the answer and answerLine at its bottom edge (see
        ' SetLocationTopVertical).
        line = New Components.XLine
        Lines.Add(line, "divider")

        line = New Components.XLine
        Lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Produces one row of the form number, sign, number, ..., equals, answer; for two operands
    ''' that is number, operand, number, equals, answer. Only answerLine is created here, so
    ''' "divider" exists only in the vertical layout.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        Dim loop1 As Integer = 0
        Dim loop2 As Integer = 0
        Dim label As Components.XLabel
        Dim line As Components.XLine

        For loop1 = loop2 To NumberGroup.Numbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Far
            Labels.Add(label, "number")

            ' The last number is followed by the equals sign instead of another multiplication
            ' sign.
            If loop1 = NumberGroup.Numbers.Count - 1 Then

                label = New Components.XLabel
                label.Alignment = StringAlignment.Far
                Labels.Add(label, "equals")
            Else
                label = New Components.XLabel
                label.Alignment = StringAlignment.Far
                Labels.Add(label, "operand")
            End If

        Next

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        line = New Components.XLine
        Lines.Add(line, "answerLine")

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, _
                                                ByVal color As Color, _
                                                ByVal keyColor As Color)

        Dim label As Components.XLabel
        Dim line As Components.XLine

        ' arrayPosition starts at 0 and counts "number" labels as they are met, so the nth number
        ' label shows Numbers item n. This depends on CreateStructure having added one number
        ' label per number, in order.
        Dim arrayPosition As Integer

        For Each label In Labels

            Select Case label.Key

                Case "number"
                    label.Text = NumberGroup.Numbers.Item(arrayPosition).FormattedValue
                    arrayPosition += 1
                    label.Font = font
                    ' Each label is measured only after its text and font are set, so its Width
                    ' and Height reflect them for CalculateDimensions.
                    label.CalculateDimensions()
                    label.Color = color

                Case "operand"
                    label.Text = My.Resources.SymbolMultiplication
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()

                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()

                Case "answer"
                    label.Text = NumberGroup.Solution.FormattedValue
                    label.Font = font
                    ' The answer alone uses keyColor, which lets ApplyKeyColorChange recolour it
                    ' without rebuilding anything.
                    label.Color = keyColor
                    label.CalculateDimensions()

            End Select

        Next

        For Each line In Lines
            line.Color = color
        Next


    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels.Item("answer").Color = keyColor
    End Sub


    Public Overrides Sub CalculateDimensions()

        If Orientation = Enums.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If


    End Sub

    ''' <summary>
    ''' Numbers after the first are shifted left by CurrencyAlignmentFactor when placed, so they
    ''' need that much extra room. With a first width of 40, a factor of 5 and a second width of 38,
    ''' 38 &gt; 40 - 5 holds and the maximum becomes 43.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim loop1 As Integer = 0
        Dim label As Components.XLabel

        Dim maxNumberWidth As Integer = 0

        For Each label In Labels
            If label.Key = "number" Then

                If loop1 = 0 Then
                    maxNumberWidth = label.Width
                Else

                    If label.Width > maxNumberWidth - CurrencyAlignmentFactor Then
                        maxNumberWidth = label.Width + CurrencyAlignmentFactor
                    End If

                End If

                loop1 += 1

            End If
        Next

        ' This pass compares raw widths, so a first number wider than the adjusted maximum still
        ' sets the width. With the numbers above, 40 and 38 are both within 43 and nothing
        ' changes.
        For loop1 = 0 To Labels.Count - 1

            If Labels.Item(loop1).Key = "number" Then
                If Labels.Item(loop1).Width > maxNumberWidth Then

                    maxNumberWidth = Labels.Item(loop1).Width

                End If
            End If

        Next

        ' The sign shares the column with the numbers, at its left edge, so its width is added.
        maxNumberWidth += Labels.Item("operand").Width

        InnerWidth = maxNumberWidth
        OuterWidth = maxNumberWidth + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Adds every label's width plus a 2-pixel gap each, matching the spacing in
    ''' SetLocationLeftHorizontal. Widths 30, 10, 30, 10 and 40 give 120 + 10 = 130.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim loop1 As Integer = 0
        Dim labelAreaWidth As Integer = 0

        For loop1 = 0 To Labels.Count - 1

            labelAreaWidth += Labels.Item(loop1).Width
            labelAreaWidth += 2

        Next

        InnerWidth = labelAreaWidth

        OuterWidth = labelAreaWidth + ExerciseNumberingAreaWidth


    End Sub

    ''' <summary>
    ''' Sums the number heights, the answer's height plus the 2-pixel gap used in
    ''' SetLocationTopVertical, and the Width of answerLine for the rule under the answer.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()

        Dim loop1 As Integer = 0
        Dim exerciseHeight As Integer = 0

        For loop1 = 0 To Labels.Count - 1

            If Labels.Item(loop1).Key = "number" Then
                exerciseHeight += Labels.Item(loop1).Height
            End If

        Next

        exerciseHeight += Labels.Item("answer").Height + 2
        exerciseHeight += Lines.Item("answerLine").Width

        InnerHeight = exerciseHeight

    End Sub

    ''' <summary>
    ''' All labels share one row, so only the answer's height is used.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        Dim exerciseHeight As Integer = 0
        exerciseHeight = Labels.Item("answer").Height
        InnerHeight = exerciseHeight

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enums.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    ''' <summary>
    ''' Numbers are right-aligned to the inner right edge, with every number after the first moved a
    ''' further CurrencyAlignmentFactor to the left. Both lines span the full inner width.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Labels.Item("operand").Left = left + ExerciseNumberingAreaWidth

        Labels.Item("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("answer").Width

        Dim loop1 As Integer = 0
        Dim label As Components.XLabel

        For Each label In Labels
            If label.Key = "number" Then
                If loop1 = 0 Then
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width
                Else
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width - CurrencyAlignmentFactor
                End If

                loop1 += 1

            End If
        Next

        Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Lines.Item("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

    End Sub

    ''' <summary>
    ''' Labels are placed left to right in collection order with 2-pixel gaps. answerLine runs from
    ''' the answer's left edge to the right edge of the column, not just to InnerWidth.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)

        Dim columnLeft As Integer = left + ExerciseNumberingAreaWidth

        Dim label As Components.XLabel

        For Each label In Labels
            label.Left = columnLeft
            columnLeft += label.Width + 2
        Next

        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        Lines.Item("answerLine").X2 = left + columnwidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        If Orientation = Enums.OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If


    End Sub

    ''' <summary>
    ''' Numbers stack downward from Top. The operand label comes after them in the collection, so
    ''' outerTopOfNumbersRow then holds the last number's top, which puts the sign on that row. The
    ''' answer sits 2 pixels below the last number.
    ''' </summary>
    Private Sub SetLocationTopVertical()

        Dim currentTop As Integer = Top
        Dim outerTopOfNumbersRow As Integer = 0
        Dim label As Components.XLabel

        For Each label In Labels
            Select Case label.Key

                Case "number"
                    label.Top = currentTop
                    outerTopOfNumbersRow = currentTop
                    currentTop += label.Height

                Case "operand"
                    label.Top = outerTopOfNumbersRow

                Case "answer"
                    label.Top = currentTop + 2

            End Select
        Next

        ' The divider is drawn inside the 2-pixel gap, 1 pixel above the answer.
        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height

        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height


    End Sub

    Private Sub SetLocationTopHorizontal()

        Dim label As Components.XLabel

        For Each label In Labels

            ' Every label gets the same top, and the line is then drawn under the answer's bottom
            ' edge.
            label.Top = Top

        Next

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height

    End Sub

#End Region

#Region "Xml"


    ''' <summary>
    ''' A Nothing writer is returned unchanged and nothing is written. Otherwise the output is an
    ''' exercise element holding two number elements, each with value and decimalPlaces attributes.
    ''' The first value comes from GeneratedValue and the second from ModifiedValue, both in
    ''' invariant culture so the decimal separator does not vary by locale.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If Not writer Is Nothing Then

            Dim valueString As String = String.Empty
            Dim decimalPlacesString As String = String.Empty

            writer.WriteStartElement("exercise")

            writer.WriteStartElement("number")

            valueString = NumberGroup.Numbers.Item(0).GeneratedValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            decimalPlacesString = NumberGroup.Numbers.Item(0).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture)

            writer.WriteAttributeString("value", valueString)
            writer.WriteAttributeString("decimalPlaces", decimalPlacesString)
            writer.WriteEndElement()

            writer.WriteStartElement("number")

            valueString = NumberGroup.Numbers.Item(1).ModifiedValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            decimalPlacesString = NumberGroup.Numbers.Item(1).DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture)

            writer.WriteAttributeString("value", valueString)
            writer.WriteAttributeString("decimalPlaces", decimalPlacesString)
            writer.WriteEndElement()

            writer.WriteEndElement()

        End If

        Return writer

    End Function

#End Region

#Region "Open for Edit"

    Public Overrides Function Edit() As Boolean

        Dim numberCounter As Integer = 0
        Dim textboxValue As Decimal

        ' Each number's DecimalValue is loaded into the text box at the same index, so the editor
        ' needs at least as many boxes as numbers. The method returns True only when the dialog
        ' ends with OK.
        Using editor As New AdvancedMultiplicationEditor
        editor.GroupBox1.Text = ExerciseNumber.Text

        Dim number As Number
        For Each number In NumberGroup.Numbers
            editor.TextBoxArray(numberCounter).Text = number.DecimalValue
            editor.TextBoxArray(numberCounter).Enabled = True
            numberCounter += 1
        Next

        Dim dialogResult As Windows.Forms.DialogResult = editor.ShowDialog
        Dim changesAccepted As Boolean

        If dialogResult = Windows.Forms.DialogResult.OK Then
            numberCounter = 0
            For Each number In NumberGroup.Numbers
                ' An empty box sets that number to 0.
                If Not editor.TextBoxArray(numberCounter).Text = String.Empty Then
                    ' CType converts the text using the current culture and throws on text that is
                    ' not a number.
                    textboxValue = CType(editor.TextBoxArray(numberCounter).Text, Decimal)
                    number.DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(textboxValue)

                    ' Currency values are scaled to two decimal places before decimals are
                    ' removed. A whole 3 is multiplied by 100 and a one-place 2.5 by 10, and
                    ' DecimalPlaces is then forced to 2.
                    If number.Currency = True Then
                        If number.DecimalPlaces = 1 Then
                            textboxValue *= 10
                        End If

                        If number.DecimalPlaces = 0 Then
                            textboxValue *= 100
                        End If

                        number.DecimalPlaces = 2
                    End If

                    number.GeneratedValue = Math.Utilities.RemoveDecimals(textboxValue)
                Else
                    number.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new generated value, so any earlier modification
                ' is discarded.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                numberCounter += 1
            Next
            ' The solution is recomputed from the new values before reporting acceptance.
            CalculateSolution()
            Return True
        Else
            Return changesAccepted
        End If
        End Using

    End Function

#End Region

#Region "Clone"

    ''' <summary>
    ''' A member-wise copy is made first and then passed through the one-argument Clone overload,
    ''' whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newMultiplicationPowersExercise As AdvancedMultiplicationPowersExercise = _
            CType(Me.MemberwiseClone, AdvancedMultiplicationPowersExercise)

        newMultiplicationPowersExercise = CType(Clone(newMultiplicationPowersExercise), AdvancedMultiplicationPowersExercise)

        Return newMultiplicationPowersExercise

    End Function

#End Region

End Class
