' Builds a long-division exercise and lays it out either as one row or under a division bracket.
' The dividend is reduced to an exact multiple of the divisor, so the quotient has no remainder.
' The steps run in order: CalculateSolution fixes the numbers, CreateStructure builds keyed labels
' and a line for the orientation, RefreshStructureFormat fills in text and fonts,
' CalculateDimensions measures, and SetLocationLeft and SetLocationTop place everything. Each
' later step looks labels up by the keys CreateStructure adds, so CreateStructure must run again
' after any orientation change. Edit reads and changes the numbers and then recomputes the
' solution, while WriteXml writes only the numbers.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports System.Globalization
Imports System.Xml


Public Class AdvancedDivisionNoRemaindersExercise
    Inherits LabelLineExercise


#Region "Constructor"

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region "Create Exercise"

    ''' <summary>
    ''' Truncates the quotient and rewrites the dividend's ModifiedValue as quotient times divisor,
    ''' so the division shown is exact. Example: 457 and 12 give 457 / 12 = 38.08…, truncated to 38,
    ''' and the dividend becomes 38 × 12 = 456, so the exercise reads 456 ÷ 12 = 38.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Dim dividend As Number = NumberGroup.Numbers(0)
        Dim divisor As Number = NumberGroup.Numbers(1)

        ' Divisor cannot be zero
        If divisor.DecimalValue = 0 Then
            ' A zero divisor gives a solution of 0 instead of the divide-by-zero exception Decimal
            ' division would throw, and this also makes the rewritten dividend 0 below.
            NumberGroup.Solution.DecimalValue = 0
        Else
            ' Decimal.Truncate drops the fraction toward zero, so negative quotients move toward
            ' zero too: -457 / 12 gives -38 and a dividend of -456.
            NumberGroup.Solution.DecimalValue = Decimal.Truncate(dividend.DecimalValue / divisor.DecimalValue)
        End If

        ' Round the dividend down to the nearest value
        NumberGroup.Numbers.Item(0).ModifiedValue = NumberGroup.Solution.DecimalValue * NumberGroup.Numbers.Item(1).DecimalValue
        ' The dividend is forced to non-currency with decimal padding, and both numbers have their
        ' formatting refreshed after their values change; RefreshStructureFormat later reads their
        ' FormattedValue.
        NumberGroup.Numbers(0).DecimalPadding = True
        NumberGroup.Numbers(0).Currency = False
        NumberGroup.Numbers(0).SetDecimalFormatting()
        NumberGroup.Solution.SetFormatting()

    End Sub

    ''' <summary>
    ''' Discards all existing labels and lines before rebuilding, so calling it again with another
    ''' orientation leaves nothing stale; the keys added here are the ones every later layout method
    ''' looks up.
    ''' </summary>
    Public Overloads Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)

        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Standard long-division pieces: right-aligned divisor, dividend and answer labels, plus one
    ''' line styled as the division bracket; no operand or equals labels exist in this layout.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        '+ Create Components

        ' Divisor
        Dim label As XLabel = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "divisor", "number")

        ' Dividend
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "dividend", "number")

        ' Answer
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "answer")
        '- Create Components

        ' Add the division symbol to the exercise
        Dim line1 As XLine = New XLine()
        line1.Style = "division"
        Lines.Add(line1, "divider")

    End Sub

    ''' <summary>
    ''' One row whose labels are added in the same left-to-right order SetLocationLeftHorizontal
    ''' places them; the unstyled line later underlines the answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        '+ Create Components

        ' Dividend
        Dim label As XLabel = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "dividend", "number")

        ' Division Operand
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "operand")

        ' Divisor
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "divisor", "number")

        ' Equals
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "equals")

        ' Answer
        label = New XLabel()
        label.Alignment = System.Drawing.StringAlignment.Far
        Labels.Add(label, "answer")
        '- Create Components

        ' Add the answer line to the exercise
        Dim line As XLine = New XLine()
        Lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Sets each label's text, font and colour and measures it, so it must run before this class's
    ''' CalculateDimensions, which reads the label widths and heights. Only the answer takes
    ''' keyColor.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

        Dim label As XLabel = Labels.Item("divisor")
        label.Text = NumberGroup.Numbers(1).FormattedValue
        Dim myCounter As Integer = 0
        myCounter += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        label = Labels.Item("dividend")
        label.Text = NumberGroup.Numbers(0).FormattedValue
        myCounter += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        ' The operand and equals labels exist only in the horizontal structure, so they are looked
        ' up only in that orientation.
        If Orientation = OrientationEnumeration.Horizontal Then
            label = Labels.Item("operand")
            label.Text = Utilities.GetHorizontalDivisionFormat
            label.Font = font
            label.Color = color
            label.CalculateDimensions()

            label = Labels.Item("equals")
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
        End If

        label = Labels.Item("answer")
        label.Text = NumberGroup.Solution.FormattedValue
        label.Font = font
        label.Color = keyColor
        label.CalculateDimensions()

        Dim line As XLine
        ' Lines only get their colour here; their coordinates are set by SetLocationLeft and
        ' SetLocationTop.
        For Each line In Lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Only the colour changes, so the answer is not re-measured.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        Labels.Item("answer").Color = keyColor

    End Sub

#End Region

#Region "Calculate Dimensions"

    ''' <summary>
    ''' Sets InnerWidth, OuterWidth and InnerHeight from the measured labels;
    ''' SetLocationLeftVertical depends on InnerWidth being current.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    Private Sub CalculateInnerWidthVertical()

        ' This is a little stupid, but if we need different spacing, this is the place
        ' We add 4 pixels of space between the divisor and the division arm
        Dim newInnerWidth As Integer = 0

        ' Get the dividend width, unless the answer is wider (which shouldn't happen)
        If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
            newInnerWidth = Labels.Item("dividend").Width
        Else
            newInnerWidth = Labels.Item("answer").Width
        End If

        ' The divisor sits left of the wider of dividend and answer with a 4-pixel gap. Example:
        ' dividend 40, answer 25 and divisor 20 pixels wide give 40 + 20 + 4 = 64.
        newInnerWidth += Labels.Item("divisor").Width + 4

        InnerWidth = newInnerWidth
        ' OuterWidth adds the numbering area that the positioning methods skip at the left edge.
        OuterWidth = newInnerWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim thisWidth As Integer = 0
        Dim myCounter As Integer = 0
        ' Sums every label plus 2 pixels each, matching the 2-pixel steps in
        ' SetLocationLeftHorizontal; five labels add 10 pixels, including a trailing gap after the
        ' answer.
        For myCounter = 0 To Labels.Count - 1
            thisWidth += Labels.Item(myCounter).Width
            thisWidth += 2
        Next
        ' Set the new width
        InnerWidth = thisWidth
        OuterWidth = thisWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightVertical()

        Dim newInnerHeight As Integer = 0
        ' Answer row above the dividend and divisor row, plus 2 pixels for the bracket.
        newInnerHeight = Labels.Item("answer").Height + Labels.Item("dividend").Height + 2  ' 2 pixels above the arm
        InnerHeight = newInnerHeight

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim newInnerHeight As Integer = 0
        ' All labels in the single row get the same font in RefreshStructureFormat, so the
        ' answer's height stands for the row.
        newInnerHeight = Labels.Item("answer").Height
        InnerHeight = newInnerHeight

    End Sub

#End Region

#Region "Set Locations"

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        ' SetLocationTop reads the same VerticalDivisionFormat setting on its own, so the setting
        ' must not change between the two calls or the horizontal and vertical placements will
        ' follow different layouts.
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    ''' <summary>
    ''' Right-aligns the wider of dividend and answer to the inner right edge and gives the other
    ''' the same Left, then puts the divisor before the dividend.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        ' Get longest, then set positions
        ' Get the dividend and answer width
        If Labels.Item("dividend").Width >= Labels.Item("answer").Width Then
            Dim dividendLabel As XLabel = Labels.Item("dividend")
            ' With the widths above, left = 0 and a numbering width of 30: dividend Left = 0 + 30
            ' + 64 - 40 = 54, and the divisor gets 54 - 20 - 4 = 30, back at the inner left edge.
            dividendLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - dividendLabel.Width
            ' Set the Answer equal to the wider Dividend
            Dim answerLabel As XLabel = Labels.Item("answer")
            answerLabel.Left = Labels.Item("dividend").Left
        Else
            Dim answerLabel As XLabel = Labels.Item("answer")
            answerLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - answerLabel.Width
            ' Set the Dividend equal to the wider Answer
            Dim dividendLabel As XLabel = Labels.Item("dividend")
            dividendLabel.Left = Labels.Item("answer").Left
        End If

        Dim divisorLabel As XLabel = Labels.Item("divisor")
        ' The 4-pixel gap matches the one added in CalculateInnerWidthVertical.
        divisorLabel.Left = Labels.Item("dividend").Left - divisorLabel.Width - 4

        ' Set the Line left
        Lines.Item("divider").X1 = Labels.Item("dividend").Left - 2 ' 2 pixels before we begin
        ' The bracket's horizontal stroke starts 2 pixels left of the dividend and ends at its
        ' right edge.
        Lines.Item("divider").X2 = Labels.Item("dividend").Left + Labels.Item("dividend").Width

    End Sub

    ''' <summary>
    ''' Alternate layout: dividend at the left, divisor 2 pixels to its right, answer under the
    ''' divisor, and the line between divisor and answer spanning whichever of the two is wider.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)

        ' Dividend
        Dim label As XLabel = Labels.Item("dividend")
        label.Left = left + ExerciseNumberingAreaWidth

        label = Labels.Item("divisor")
        label.Left = Me.Labels.Item("dividend").Left + Labels.Item("dividend").Width + 2  ' 2 pixels before the divisor

        ' Get the width of the divisor and the answer for the cutoff 
        Dim longestLabelWidth As Integer
        label = Labels.Item("answer")
        label.Left = Labels.Item("divisor").Left

        If label.Width > Labels.Item("divisor").Width Then
            longestLabelWidth = label.Width
        Else
            longestLabelWidth = Labels.Item("divisor").Width
        End If

        Lines.Item("divider").X1 = Labels.Item("divisor").Left
        Lines.Item("divider").X2 = Labels.Item("divisor").Left + longestLabelWidth

    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

        ' Each label starts 2 pixels after the previous one ends, the spacing
        ' CalculateInnerWidthHorizontal counted.
        Dim myLeft As Integer = left + ExerciseNumberingAreaWidth
        ' Set the Dividend
        Dim tempLabel As XLabel = Labels.Item("dividend")
        tempLabel.Left = myLeft
        myLeft += tempLabel.Width + 2 ' 2 pixels next

        tempLabel = Labels.Item("operand")
        tempLabel.Left = myLeft
        myLeft += tempLabel.Width + 2

        tempLabel = Labels.Item("divisor")
        tempLabel.Left = myLeft
        myLeft += tempLabel.Width + 2 ' 2 pixels next

        tempLabel = Labels.Item("equals")
        tempLabel.Left = myLeft
        myLeft += tempLabel.Width + 2 ' 2 pixels next

        tempLabel = Labels.Item("answer")
        tempLabel.Left = myLeft
        myLeft += tempLabel.Width + 2

        ' Set the Line left
        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        ' The underline runs from the answer's left edge to the right edge of the column, not just
        ' across the answer's width.
        Lines.Item("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        If Orientation = OrientationEnumeration.Vertical Then
            If ApplicationSettings.VerticalDivisionFormat = Enums.VerticalDivisionFormatEnumeration.Standard Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If

    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)

        Dim myTop As Integer = top
        ' Set the Answer
        ' Answerkey is printed above the exercise... yes.
        Dim label As XLabel = Labels.Item("answer")
        ' The answer takes Me.Top as it stands after MyBase.SetLocationTop, while divisor and
        ' dividend go one answer-height below the top argument.
        label.Top = Me.Top
        myTop += label.Height

        ' Set the Divisor
        label = Labels.Item("divisor")
        label.Top = myTop

        ' Set the Dividend
        label = Labels.Item("dividend")
        label.Top = myTop

        ' Set the Line left
        Lines.Item("divider").Y1 = Labels.Item("dividend").Top - 1   ' 1 pixels before the first number
        Lines.Item("divider").Y2 = Labels.Item("dividend").Top - 1   ' 1 pixels before the first number
        ' Bracket size scales with the dividend's height: 20 pixels gives ArmHeight 16 and
        ' ArmDepth 2. CInt rounds halves to even, so 0.1 × 25 = 2.5 gives 2.
        Lines.Item("divider").ArmHeight = CInt(Labels.Item("dividend").Height * 0.8)  ' 80% of the number height
        Lines.Item("divider").ArmDepth = CInt(Labels.Item("dividend").Height * 0.1)   ' 10% of the number height

    End Sub

    ''' <summary>
    ''' Dividend and divisor share the top row, the answer goes one divisor-height below, and the
    ''' line sits 1 pixel above the answer.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)

        ' Set the Dividend
        Labels.Item("dividend").Top = top

        ' Set the Divisor
        Labels.Item("divisor").Top = top

        ' Add the ANSWER
        Labels.Item("answer").Top = top + Labels.Item("divisor").Height

        ' Set the Line left
        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1   ' 1 pixels before the first number
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1   ' 1 pixels before the first number
        ' Only ArmHeight is set here; ArmDepth keeps whatever value the line already holds.
        Lines.Item("divider").ArmHeight = CInt(Labels.Item("divisor").Height * 0.8)  ' 80% of the number height

    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)

        ' Every label shares the row's top, and the underline sits at the answer's bottom edge.
        Me.Top = top
        Dim label As XLabel
        For Each label In Labels
            label.Top = top
        Next

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height

    End Sub

#End Region

#Region "Write Xml"

    ''' <summary>
    ''' Writes each number's generated value and decimal places in invariant culture, so the text
    ''' does not depend on the user's locale. The solution and the rounded dividend are not written;
    ''' they follow from these numbers through CalculateSolution. A null writer is returned without
    ''' writing anything.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("exercise")

            Dim myCounter As Integer = 0
            For myCounter = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers.Item(myCounter).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers.Item(myCounter).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement() ' number
            Next
            writer.WriteEndElement() ' exercise

        End If

        Return writer

    End Function

#End Region

#Region "Run the Editor"

    ''' <summary>
    ''' Fills one text box per number by index, so the editor must have at least as many text boxes
    ''' as the group has numbers. Returns True after OK; otherwise the Nothing at the end converts
    ''' to False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Dim myCounter As Integer
        Dim i As Decimal

        Using myEditor As New AdvancedDivisionEditor()
        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text

        For Each number As Number In NumberGroup.Numbers
            myEditor.TextBoxArray(myCounter).Text = CStr(number.DecimalValue)
            myEditor.TextBoxArray(myCounter).Enabled = True
            myCounter += 1
        Next

        Dim dr As DialogResult = myEditor.ShowDialog()

        If dr = Windows.Forms.DialogResult.OK Then

            myCounter = 0
            For Each number As Number In NumberGroup.Numbers
                ' Save decimal precision, and update to remove decimal place for editing
                If Not myEditor.TextBoxArray(myCounter).Text = String.Empty Then
                    ' CDec parses with the current culture and throws InvalidCastException on text
                    ' it cannot convert.
                    i = CDec(myEditor.TextBoxArray(myCounter).Text)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(i)
                    ' Currency values are scaled to carry two decimal places: one place multiplies
                    ' by 10 (3.5 becomes 35), none by 100 (3 becomes 300).
                    If number.Currency Then
                        If number.DecimalPlaces = 1 Then
                            i *= 10
                        End If
                        If number.DecimalPlaces = 0 Then
                            i *= 100
                        End If
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = Utilities.RemoveDecimals(i)
                Else
                    ' An empty box sets the number to 0; for the divisor this leads to the
                    ' zero-divisor branch of CalculateSolution.
                    number.GeneratedValue = 0
                End If
                ' ModifiedValue is reset from the generated value before CalculateSolution
                ' replaces the dividend's with the rounded product.
                number.ModifiedValue = CDec(number.GeneratedValue)
                number.SetDecimalFormatting()
                myCounter += 1
            Next

            ' Calculate the solution
            CalculateSolution()

            ' It worked, so return true if you want to redraw
            Return True

        End If
        End Using

        Return Nothing

    End Function

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object

        ' MemberwiseClone makes a shallow copy, which is then passed to the base class's Clone
        ' overload, and that overload's result is returned.
        Dim exercise As AdvancedDivisionNoRemaindersExercise = CType(MyBase.MemberwiseClone, AdvancedDivisionNoRemaindersExercise)
        exercise = CType(MyBase.Clone(exercise), AdvancedDivisionNoRemaindersExercise)

        Return exercise

    End Function

#End Region

End Class
