' Lays out and draws one division exercise in a single row: first fraction, division sign, second
' fraction, equals sign and solution fraction, with an answer line that runs from the solution to
' the column's right edge. UpdateValues copies the operands and solution from a
' DivisionWholeNumbersValueSet into three XFraction displays. Layout runs in a fixed order:
' CreateStructure adds the keyed labels and line, RefreshStructureFormat styles them,
' CalculateDimensions measures everything, and SetLocationLeft and SetLocationTop place it. The
' Adjust methods then shift parts that are already placed. Edit changes the value set through a
' modal dialog and recomputes the solution.
Imports System.Drawing

Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Items

Namespace Fractions

    Public Class DivisionWholeNumbersExercise
        Inherits Exercise

#Region "Variables"

        ''' <summary>
        ''' Labels and lines are looked up by the keys "operand", "equals" and "answerLine", which
        ''' exist only after CreateStructure has run.
        ''' </summary>
        Private _labels As New XLabelCollection
        Private _lines As New XLineCollection

        Private _fraction1Display As New XFraction
        Private _fraction2Display As New XFraction
        Private _solutionDisplay As New XFraction

        ''' <summary>
        ''' The constructor replaces this with its argument, and Edit writes back into that same
        ''' instance, so any other holder of it sees the edits.
        ''' </summary>
        Private _valueSet As New DivisionWholeNumbersValueSet

#End Region ' Variables

#Region "Construction, Initialization, Set-up"

        Public Sub New(ByVal valueSet As DivisionWholeNumbersValueSet)
            MyBase.New()
            _valueSet = valueSet
            UpdateValues(valueSet)


        End Sub 'New

        ''' <summary>
        ''' Copies the whole part, numerator and denominator of each of the three fractions into its
        ''' display. A null value set raises ArgumentNullException before any display is touched.
        ''' </summary>
        Public Sub UpdateValues(ByVal valueSet As DivisionWholeNumbersValueSet)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If
            Dim n, d, w As Integer
            n = valueSet.Fraction1.Numerator
            d = valueSet.Fraction1.Denominator
            w = valueSet.Fraction1.WholeNumber
            _fraction1Display.SetValues(n, d, w)
            n = valueSet.Fraction2.Numerator
            d = valueSet.Fraction2.Denominator
            w = valueSet.Fraction2.WholeNumber
            _fraction2Display.SetValues(n, d, w)
            n = valueSet.Solution.Numerator
            d = valueSet.Solution.Denominator
            w = valueSet.Solution.WholeNumber
            _solutionDisplay.SetValues(n, d, w)

        End Sub 'UpdateValues

        Public Overrides Sub CreateStructure()
            ' Clearing first means a repeated call starts from empty collections instead of adding
            ' the same keys twice.
            _lines.Clear()
            _labels.Clear()

            Dim lbl As New XLabel
            _labels.Add(lbl, "operand")

            lbl = New XLabel
            _labels.Add(lbl, "equals")

            Dim ln As New XLine
            _lines.Add(ln, "answerLine")

        End Sub 'CreateStructure

        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, _
        ByVal color As Color, ByVal keyColor As Color)
            _fraction1Display.Update(font, reducedFont, color, keyColor)
            _fraction2Display.Update(font, reducedFont, color, keyColor)
            ' The solution takes keyColor in both colour slots, which matches ApplyKeyColorChange,
            ' where only the solution is recoloured.
            _solutionDisplay.Update(font, reducedFont, keyColor, keyColor)

            _labels("operand").Text = Math.Utilities.GetHorizontalDivisionFormat
            _labels("operand").Font = font
            _labels("operand").Alignment = StringAlignment.Center
            _labels("operand").Color = color

            _labels("equals").Text = My.Resources.SymbolEquivalent
            _labels("equals").Font = font
            _labels("equals").Alignment = StringAlignment.Center
            _labels("equals").Color = color

            Dim ln As XLine
            For Each ln In _lines
                ln.Color = color
            Next

        End Sub 'RefreshStructureFormat

        Public Overrides Sub CalculateDimensions()
            _fraction1Display.CalculateDimensions()
            _fraction2Display.CalculateDimensions()
            _solutionDisplay.CalculateDimensions()
            Dim lbl As XLabel
            For Each lbl In _labels
                lbl.CalculateDimensions()
            Next
            ' Width and height are derived only after every part has been measured, because both
            ' read the parts' Width and Height.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()

        End Sub 'CalculateDimensions

        ''' <summary>
        ''' Sums the parts from left to right. It puts 2-unit gaps before the first fraction, after
        ''' it and after the division sign, and none around the equals sign, which is the spacing
        ''' SetLocationLeft uses. Widths 30, 10, 30, 12 and 25 give 2+30+2+10+2+30+12+25 = 113 for
        ''' InnerWidth, and OuterWidth adds the numbering area width to that.
        ''' </summary>
        Private Overloads Sub CalculateInnerWidthHorizontal()
            Dim width As Integer
            width += 2
            width += _fraction1Display.Width
            width += 2
            width += _labels("operand").Width
            width += 2
            width += _fraction2Display.Width
            width += _labels("equals").Width
            width += _solutionDisplay.Width

            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth

        End Sub 'CalculateInnerWidthHorizontal

        ''' <summary>
        ''' The height follows the tallest of the two operands and the solution; every part is placed from the same top.
        ''' </summary>
        Private Overloads Sub CalculateInnerHeightHorizontal()
            InnerHeight = Global.System.Math.Max(_fraction1Display.Height, Global.System.Math.Max(_fraction2Display.Height, _solutionDisplay.Height))

        End Sub 'CalculateInnerHeightHorizontal


#End Region ' Construction, Initialization, Set-up

#Region "Interaction with Exercise components"


        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            ' Placement starts after the numbering area plus the 2-unit lead gap. Each step then
            ' advances by a part's width and the same gaps counted in
            ' CalculateInnerWidthHorizontal, so the row fills exactly the computed InnerWidth.
            Dim curLeft As Integer = left
            curLeft += ExerciseNumberingAreaWidth
            curLeft += 2

            _fraction1Display.SetHorizontalLeft(curLeft)
            curLeft += _fraction1Display.Width + 2

            _labels("operand").Left = curLeft
            curLeft += _labels("operand").Width + 2

            _fraction2Display.SetHorizontalLeft(curLeft)
            curLeft += _fraction2Display.Width

            _labels("equals").Left = curLeft
            curLeft += _labels("equals").Width
            _solutionDisplay.SetHorizontalLeft(curLeft)

            ' The answer line starts at the solution's left edge and ends at left + columnWidth,
            ' the column's right edge, so it can reach past the solution's own width.
            _lines("answerLine").X1 = curLeft
            _lines("answerLine").X2 = left + columnWidth

        End Sub 'SetLocationLeft

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            _fraction1Display.SetLocationTop(top)
            _fraction2Display.SetLocationTop(top)
            _solutionDisplay.SetLocationTop(top)

            ' Centres both labels on the first fraction's vertical middle using integer division.
            ' With top 100, fraction height 40 and label height 14 this gives 100 + 20 - 7 = 113.
            ' The operand label reuses the equals label's height.
            Dim newTop As Integer = (top + _fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
            _labels("equals").Top = newTop
            _labels("operand").Top = newTop
            ' The answer line sits level with the solution's bottom edge, so it has to be set
            ' after the solution display has been moved to the new top.
            _lines("answerLine").Y1 = _solutionDisplay.Top + _solutionDisplay.Height
            _lines("answerLine").Y2 = _solutionDisplay.Top + _solutionDisplay.Height

        End Sub 'SetLocationTop

        ''' <summary>
        ''' Shifts every placed part, including both ends of each line, by the same amount, so the
        ''' spacing set by SetLocationLeft is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _fraction1Display.AdjustLocationLeft(leftAdjustment)
            _fraction2Display.AdjustLocationLeft(leftAdjustment)
            _solutionDisplay.AdjustLocationLeft(leftAdjustment)
            Dim lbl As XLabel
            For Each lbl In _labels
                lbl.Left += leftAdjustment
            Next
            Dim ln As XLine
            For Each ln In _lines
                ln.X1 += leftAdjustment
                ln.X2 += leftAdjustment
            Next

        End Sub

        ''' <summary>
        ''' Moves every part and both ends of each line vertically by the same amount, which keeps
        ''' the label centring and the answer line position relative to the fractions.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _fraction1Display.AdjustLocationTop(topAdjustment)
            _fraction2Display.AdjustLocationTop(topAdjustment)
            _solutionDisplay.AdjustLocationTop(topAdjustment)
            Dim lbl As XLabel
            For Each lbl In _labels
                lbl.Top += topAdjustment
            Next
            Dim ln As XLine
            For Each ln In _lines
                ln.Y1 += topAdjustment
                ln.Y2 += topAdjustment
            Next

        End Sub

#End Region ' Interaction with Exercise components

#Region "Modifiers (properties - stuff you might call 'attributes')"

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)
            _fraction1Display.SetColor(Color)
            _fraction2Display.SetColor(Color)
            _labels("operand").Color = Color
            _labels("equals").Color = Color
            Dim ln As XLine
            For Each ln In _lines
                ln.Color = Color
            Next
        End Sub

        Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _lines("answerLine").Visible = visible

        End Sub

        ''' <summary>
        ''' Only the solution display is recoloured here, because it alone is drawn in the key
        ''' colour.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _solutionDisplay.SetColor(keyColor)

        End Sub

#End Region ' Modifiers (properties - stuff you might call 'attributes')

#Region "Render Exercise (in GDI+)"

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
            ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, _
            ByVal drawKey As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            _fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            ' The solution is drawn only for the key, while the operands, signs and lines are
            ' drawn either way.
            If drawKey Then
                _solutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            End If
            _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

            Dim ln As XLine
            For Each ln In _lines
                ln.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

        End Sub 'Draw

#End Region ' Render Exercise (in GDI+)

#Region "Misc."

        Public Overrides Function AcquireFormattedSolution() As String
            Return _valueSet.AcquireFormattedSolution()

        End Function

#End Region

#Region "Edit Exercise"

        ''' <summary>
        ''' Shows the editor as a modal dialog and returns True once it is confirmed. For any other
        ''' dialog result the function falls through and returns the default False, leaving the
        ''' value set unchanged.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As New DivisionWholeNumbersEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            ' For WholeNumbersByFractions the editor receives the second operand as its fraction
            ' together with the first operand's whole number. For any other task it receives the
            ' first operand and the second operand's whole number.
            If _valueSet.Task = TaskEnumeration.WholeNumbersByFractions Then
                editor.Setup(_valueSet.Fraction2, _valueSet.Fraction1.WholeNumber)
            Else
                editor.Setup(_valueSet.Fraction1, _valueSet.Fraction2.WholeNumber)
            End If
            Dim res As DialogResult = editor.ShowDialog()

            If res = DialogResult.OK Then
                ' Confirmed values are mapped back with the same swap used in Setup, so each
                ' operand returns to the position it came from.
                If _valueSet.Task = TaskEnumeration.WholeNumbersByFractions Then
                    _valueSet.Fraction1 = editor.AcquireFraction2
                    _valueSet.Fraction2 = editor.AcquireFraction1
                Else
                    _valueSet.Fraction1 = editor.AcquireFraction1
                    _valueSet.Fraction2 = editor.AcquireFraction2
                End If
                ' The solution is recomputed and copied into the displays, but no layout method is
                ' called here.
                _valueSet.CalculateSolution()
                UpdateValues(_valueSet)
                Return True
            End If
            End Using

        End Function

#End Region ' Edit Exercise

#Region "Disposable, Cloning"

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references only. Each display, the label and line collections
            ' and the exercise number are therefore cloned, so moving or recolouring the copy
            ' leaves the original alone. _valueSet is not cloned and stays shared by both.
            Dim cln As DivisionWholeNumbersExercise = MyBase.MemberwiseClone()
            cln._fraction1Display = _fraction1Display.Clone
            cln._fraction2Display = _fraction2Display.Clone
            cln._solutionDisplay = _solutionDisplay.Clone
            cln._labels = _labels.Clone
            cln._lines = _lines.Clone
            cln.ExerciseNumber = ExerciseNumber.Clone
            Return cln

        End Function

#End Region ' Disposable/cloning

#Region "Schema sharing (XML Serialization)"

        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing

        End Function

#End Region ' Schema sharing (XML Serialization)

    End Class

End Namespace
