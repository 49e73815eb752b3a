' Lays out and draws one exercise made of a fraction, an operand symbol, a whole number, an equals
' sign and the solution, taken from a MultiplicationXWholeNumbersValueSet. The value set's three
' fractions are copied into three XFraction displays. CreateStructure builds the keyed operand and
' equals labels and the answer line that the other methods look up by name. CalculateDimensions
' measures the parts and totals the exercise size. SetLocationLeft and SetLocationTop place the
' parts in a single row using those sizes, and the Adjust methods shift everything afterwards.
' Edit passes the values through MultiplicationXWholeNumbersEditor, recomputes the solution and
' refreshes the displays.
Imports ZallaLor.MathResourceStudio.Components

Namespace Fractions
''' <summary>
''' Represents exercises that are fraction X whole number.
''' </summary>
Public Class MultiplicationXWholeNumbersExercise
    Inherits Items.Exercise

    Sub New(ByVal valueSet As MultiplicationXWholeNumbersValueSet)
        ' The property initializer runs before this body, so the default value set is replaced
        ' here. A Nothing argument then throws from UpdateValues.
        Me.ValueSet = valueSet
        Call UpdateValues(valueSet)
    End Sub

    Private _labels As New XLabelCollection()
    Private _lines As New XLineCollection()

    Private Fraction1Display As New XFraction
    Private Fraction2Display As New XFraction
    Private SolutionDisplay As New XFraction 'solution 

    Friend Property ValueSet As MultiplicationXWholeNumbersValueSet = New MultiplicationXWholeNumbersValueSet()

    ''' <summary>
    ''' Only pushes numerator, denominator and whole number into each display. No sizes or positions
    ''' are recomputed here.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MultiplicationXWholeNumbersValueSet)
        If valueSet Is Nothing Then
            Throw New ArgumentNullException("valueSet")
        Else
            Dim numerator As Integer
            Dim denominator As Integer
            Dim wholeNumber As Integer

            numerator = valueSet.Fraction1.Numerator
            denominator = valueSet.Fraction1.Denominator
            wholeNumber = valueSet.Fraction1.WholeNumber
            Me.Fraction1Display.SetValues(numerator, denominator, wholeNumber)

            numerator = valueSet.Fraction2.Numerator
            denominator = valueSet.Fraction2.Denominator
            wholeNumber = valueSet.Fraction2.WholeNumber
            Me.Fraction2Display.SetValues(numerator, denominator, wholeNumber)

            numerator = valueSet.Solution.Numerator
            denominator = valueSet.Solution.Denominator
            wholeNumber = valueSet.Solution.WholeNumber
            Me.SolutionDisplay.SetValues(numerator, denominator, wholeNumber)
        End If
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first lets this run again without duplicate keys. The names "operand", "equals"
        ' and "answerLine" are the keys the other methods look up.
        _lines.Clear()
        _labels.Clear()

        Dim label As XLabel
        label = New XLabel() : Me._labels.Add(label, "operand")
        label = New XLabel() : Me._labels.Add(label, "equals")

        Dim line As XLine
        line = New XLine : Me._lines.Add(line, "answerLine")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Fraction1Display.Update(font, reducedFont, color, keyColor)
        Me.Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution gets keyColor for both of its colors, so the whole answer appears in the
        ' key color.
        Me.SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)
        ' For the FractionsOfWholeNumbers task the operand shows the MultiplicationOfFormat
        ' setting, or SymbolOf when that setting is blank or whitespace. Other tasks show the
        ' multiplication symbol.
        If Me.ValueSet.Task = MultiplicationTaskEnumeration.FractionsOfWholeNumbers Then
            If ApplicationSettings.MultiplicationOfFormat.Trim <> String.Empty Then
                Me._labels.Item("operand").Text = ApplicationSettings.MultiplicationOfFormat
            Else : Me._labels.Item("operand").Text = My.Resources.SymbolOf
            End If
        Else : Me._labels.Item("operand").Text = My.Resources.SymbolMultiplication
        End If
        Me._labels.Item("operand").Font = font
        Me._labels.Item("operand").Alignment = StringAlignment.Center
        Me._labels.Item("operand").Color = color

        Me._labels.Item("equals").Text = My.Resources.SymbolEquivalent
        Me._labels.Item("equals").Font = font
        Me._labels.Item("equals").Alignment = StringAlignment.Center
        Me._labels.Item("equals").Color = color

        Dim line As XLine
        For Each line In Me._lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Child sizes are computed first because the width and height totals below read them.
        Me.Fraction1Display.CalculateDimensions()
        Me.Fraction2Display.CalculateDimensions()
        Me.SolutionDisplay.CalculateDimensions()
        Dim label As XLabel
        For Each label In Me._labels : label.CalculateDimensions() : Next
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        ' Width is 2 + Fraction1 + 2 + operand + 2 + Fraction2 + equals + solution. For example,
        ' widths 30, 10, 20, 10 and 30 give 106, and OuterWidth adds the numbering area on top.
        ' SetLocationLeft uses the same sequence and spacers, so the two must change together.
        totalWidth += 2
        totalWidth += Me.Fraction1Display.Width
        totalWidth += 2
        totalWidth += Me._labels("operand").Width
        totalWidth += 2
        totalWidth += Me.Fraction2Display.Width
        totalWidth += Me._labels("equals").Width
        totalWidth += Me.SolutionDisplay.Width
        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the tallest of the three displays.
        Me.InnerHeight = System.Math.Max(Me.Fraction1Display.Height, System.Math.Max(Me.Fraction2Display.Height, Me.SolutionDisplay.Height))
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Placement starts after the numbering area and steps through the parts with the same
        ' 2-pixel spacers as the width sum.
        Dim nextLeft As Integer = left
        nextLeft += Me.ExerciseNumberingAreaWidth
        nextLeft += 2 'spacer
        Me.Fraction1Display.SetHorizontalLeft(nextLeft)
        nextLeft += Me.Fraction1Display.Width + 2 '2 is spacer
        Me._labels("operand").Left = nextLeft
        nextLeft += Me._labels("operand").Width + 2 '2 is spacer
        Me.Fraction2Display.SetHorizontalLeft(nextLeft)
        nextLeft += Me.Fraction2Display.Width

        Me._labels("equals").Left = nextLeft
        nextLeft += Me._labels("equals").Width
        Me.SolutionDisplay.SetHorizontalLeft(nextLeft)

        ' The answer line runs from the solution's left edge to the right edge of the column, not
        ' just the solution's width.
        Me._lines("answerLine").X1 = nextLeft
        Me._lines("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.Fraction1Display.SetLocationTop(top)
        Me.Fraction2Display.SetLocationTop(top)
        Me.SolutionDisplay.SetLocationTop(top)

        ' Both labels are centred on Fraction1 using the equals label's height. With top 100,
        ' Fraction1 height 40 and label height 12, nextTop = 100 + 20 - 6 = 114.
        Dim nextTop As Integer = top + (Me.Fraction1Display.Height \ 2) - (Me._labels("equals").Height \ 2)
        Me._labels("equals").Top = nextTop
        Me._labels("operand").Top = nextTop
        ' The answer line lies along the bottom edge of the solution display.
        Me._lines("answerLine").Y1 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height
        Me._lines("answerLine").Y2 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height
    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Every part shifts by the same amount, so the relative spacing set by SetLocationLeft is
        ' kept.
        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2Display.AdjustLocationLeft(leftAdjustment)
        Me.SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In Me._labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In Me._lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Vertical counterpart of AdjustLocationLeft; the labels and both ends of each line move
        ' together.
        MyBase.AdjustLocationTop(topAdjustment)

        Me.Fraction1Display.AdjustLocationTop(topAdjustment)
        Me.Fraction2Display.AdjustLocationTop(topAdjustment)
        Me.SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In Me._labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In Me._lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        ' Only the operand displays, labels and lines are recoloured here. The solution keeps the
        ' color set by ApplyKeyColorChange.
        Me.Fraction1Display.SetColor(Me.Color)
        Me.Fraction2Display.SetColor(Me.Color)
        Me._labels.Item("operand").Color = Me.Color
        Me._labels.Item("equals").Color = Me.Color

        For Each line As XLine In Me._lines
            line.Color = Me.Color
        Next
    End Sub
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        ' This controls only the line. Whether the solution itself appears is decided by drawKey
        ' in Draw.
        Me._lines("answerLine").Visible = visible
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.SolutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Me.Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me.Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        ' The solution display is skipped entirely unless drawKey is set. The labels and lines are
        ' drawn either way.
        If drawKey Then Me.SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

        Me._labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Me._labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each line As XLine In Me._lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub
    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.AcquireFormattedSolution()
    End Function
    Public Overrides Function Edit() As Boolean
        Using editor As MultiplicationXWholeNumbersEditor = New MultiplicationXWholeNumbersEditor()
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' In the FractionsOfWholeNumbers task, Fraction1 is the fraction and Fraction2 holds the
        ' whole number. In the other task the roles are swapped, so the editor is filled and read
        ' back with the same swap.
        If Me.ValueSet.Task = MultiplicationTaskEnumeration.FractionsOfWholeNumbers Then
            editor.Setup(Me.ValueSet.Fraction1, Me.ValueSet.Fraction2.WholeNumber)
        Else : editor.Setup(Me.ValueSet.Fraction2, Me.ValueSet.Fraction1.WholeNumber)
        End If
        ' The editor's FormClosing handler blocks an OK close until IsValidEdit passes, so an OK
        ' result means the boxes were accepted.
        Dim result As Windows.Forms.DialogResult = editor.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            If Me.ValueSet.Task = MultiplicationTaskEnumeration.FractionsOfWholeNumbers Then
                Me.ValueSet.Fraction1 = editor.AcquireFraction1()
                Me.ValueSet.Fraction2 = editor.AcquireFraction2()
            Else
                Me.ValueSet.Fraction1 = editor.AcquireFraction2()
                Me.ValueSet.Fraction2 = editor.AcquireFraction1()
            End If
            ' The solution is recomputed from the new operands and copied into the displays. No
            ' layout method is called here.
            Me.ValueSet.CalculateSolution()
            Me.UpdateValues(Me.ValueSet)
            Return True
        End If
        ' Any result other than OK leaves the value set untouched.
        Return False
        End Using
    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so the displays, collections and exercise number
        ' label are cloned explicitly to let the copy be laid out independently. ValueSet isn't
        ' cloned, so the copy shares it with the original.
        Dim copy As MultiplicationXWholeNumbersExercise = CType(Me.MemberwiseClone(), MultiplicationXWholeNumbersExercise)
        copy.Fraction1Display = CType(Me.Fraction1Display.Clone(), XFraction)
        copy.Fraction2Display = CType(Me.Fraction2Display.Clone(), XFraction)
        copy.SolutionDisplay = CType(Me.SolutionDisplay.Clone(), XFraction)
        copy._labels = CType(Me._labels.Clone(), XLabelCollection)
        copy._lines = CType(Me._lines.Clone(), XLineCollection)
        copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        Return copy
    End Function
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
