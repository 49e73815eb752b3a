' Lays out and draws one exercise of the form "fraction operator fraction = solution" for mixed
' numbers. UpdateValues copies the values from a MixedOperationsValueSet into three fraction
' displays. CreateStructure builds the keyed labels and the answer line, and
' RefreshStructureFormat gives them text, font and colour. CalculateDimensions stores the widths
' and heights that the SetLocation methods then read to place each part before Draw. Edit opens
' MixedOperationsEditor, recomputes the solution and refreshes the displays, and Clone deep-copies
' the display items.
Namespace Fractions
Public Class MixedOperationsExercise
    Inherits ZallaLor.MathResourceStudio.Items.Exercise

#Region "Private Variables"

    ''' <summary>
    ''' Holds the labels keyed "operand" and "equals" once CreateStructure has run. Every later
    ''' method indexes them by these keys.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    ''' <summary>
    ''' Holds the single line keyed "answerLine".
    ''' </summary>
    Private _lines As New Components.XLineCollection

    ' these item displays are not collected into the collections
    Private Fraction1Display As New Components.XFraction
    Private Fraction2Display As New Components.XFraction
    ''' <summary>
    ''' Answer-key display, drawn only when drawKey is set and coloured with the key colour.
    ''' </summary>
    Private SolutionDisplay As New Components.XFraction
#End Region

#Region "Properties"
    Friend Property ValueSet() As MixedOperationsValueSet = New MixedOperationsValueSet
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Only stores the set and fills the displays. Structure, formatting and layout are left to
    ''' later calls.
    ''' </summary>
    Public Sub New(ByVal valueSet As MixedOperationsValueSet)
        Me.ValueSet = valueSet
        Me.UpdateValues(valueSet)
    End Sub
#End Region

#Region "UpdateValues"
    ''' <summary>
    ''' Fraction1, Fraction2 and Solution of the set must already be populated, which is why Edit
    ''' calls CalculateSolution before calling this.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As MixedOperationsValueSet)

        If valueSet Is Nothing Then
            Throw New ArgumentNullException("valueSet")
        End If

        Dim num As Integer
        Dim den As Integer
        Dim whl As Integer

        num = valueSet.Fraction1.Numerator
        den = valueSet.Fraction1.Denominator
        whl = valueSet.Fraction1.WholeNumber
        Me.Fraction1Display.SetValues(num, den, whl)

        num = valueSet.Fraction2.Numerator
        den = valueSet.Fraction2.Denominator
        whl = valueSet.Fraction2.WholeNumber
        Me.Fraction2Display.SetValues(num, den, whl)

        num = valueSet.Solution.Numerator
        den = valueSet.Solution.Denominator
        whl = valueSet.Solution.WholeNumber
        Me.SolutionDisplay.SetValues(num, den, whl)

    End Sub
#End Region

#Region "CreateStructure"
    ''' <summary>
    ''' Both collections are cleared first, so repeated calls rebuild the items instead of adding
    ''' duplicate keys. The items start empty and get their text, font and position later.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        Dim strKey As String
        Dim lblItem As Components.XLabel
        Dim lineItem As Components.XLine

        _lines.Clear()
        _labels.Clear()

        'operand
        lblItem = New Components.XLabel
        strKey = "operand"
        _labels.Add(lblItem, strKey)

        'equals
        lblItem = New Components.XLabel
        strKey = "equals"
        _labels.Add(lblItem, strKey)

        'answer line
        lineItem = New Components.XLine
        strKey = "answerLine"
        _lines.Add(lineItem, strKey)

    End Sub
#End Region

#Region "RefreshStructureFormat"
    ''' <summary>
    ''' The solution display takes keyColor for both of its colours, so the answer stands apart from
    ''' the question.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)

        Me.Fraction1Display.Update(font, reducedFont, color, keyColor)
        Me.Fraction2Display.Update(font, reducedFont, color, keyColor)
        Me.SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)


        Dim lineItem As Components.XLine

        ' The operation string must match exactly. Any other value leaves the operand label's text
        ' as it was.
        Select Case Me.ValueSet.Operation
            Case "addition"
                Me._labels("operand").Text = My.Resources.SymbolAddition
            Case "subtraction"
                Me._labels("operand").Text = My.Resources.SymbolSubtraction
            Case "multiplication"
                Me._labels("operand").Text = My.Resources.SymbolMultiplication
            Case "division"
                Me._labels("operand").Text = Math.Utilities.GetHorizontalDivisionFormat
        End Select

        Me._labels("operand").Font = font
        Me._labels("operand").Alignment = StringAlignment.Center
        Me._labels("operand").Color = color

        Me._labels("equals").Text = My.Resources.SymbolEquivalent
        Me._labels("equals").Font = font
        Me._labels("equals").Alignment = StringAlignment.Center
        Me._labels("equals").Color = color

        ' Lines get the normal colour, not the key colour.
        For Each lineItem In _lines
            lineItem.Color = color
        Next

    End Sub
#End Region

#Region "CalculateDimensions"
    ''' <summary>
    ''' Child items are measured first because the inner width and height are built from their
    ''' sizes.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Dim lblItem As Components.XLabel

        Me.Fraction1Display.CalculateDimensions()
        Me.Fraction2Display.CalculateDimensions()
        Me.SolutionDisplay.CalculateDimensions()

        For Each lblItem In _labels
            lblItem.CalculateDimensions()
        Next

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Sums 2 + fraction1 + 2 + operand + 2 + fraction2 + equals + solution. For example, widths
    ''' 30, 10, 30, 10 and 30 give 6 + 110 = 116, and the outer width adds the numbering area. The
    ''' 2-pixel gaps sit only around the operand, while the equals label and the solution abut their
    ''' neighbours.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim intInnerWidth As Integer

        'text expression: Fraction1Display operand Fraction2Display = SolutionDisplay
        'graphical expression: Fraction1Display operand Fraction2Display = SolutionDisplay

        intInnerWidth += 2
        intInnerWidth += Me.Fraction1Display.Width
        intInnerWidth += 2
        intInnerWidth += Me._labels("operand").Width
        intInnerWidth += 2
        intInnerWidth += Me.Fraction2Display.Width
        intInnerWidth += Me._labels("equals").Width
        intInnerWidth += Me.SolutionDisplay.Width

        Me.InnerWidth = intInnerWidth
        Me.OuterWidth = intInnerWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The height is taken from the first fraction display alone.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'standard fraction height is 1 + underlineHeight+numeratorHeight+denominatorHeight
        'for this 3-item display we ignore the underline and use item height

        Me.InnerHeight = Me.Fraction1Display.Height

    End Sub
#End Region

#Region "SetLocationLeft"
    ''' <summary>
    ''' Walks left to right with the same gaps that CalculateInnerWidthHorizontal adds, and the two
    ''' must stay in step for the measured width to match the placement. With left 100 and a
    ''' numbering width of 20, fraction1 starts at 122. The answer line runs from the solution's
    ''' left edge to the right edge of the column.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim intLeft As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        'text expression: Fraction1Display operand Fraction2Display equals SolutionDisplay
        'graphical expression: Fraction1Display operand Fraction2Display = SolutionDisplay

        intLeft = left
        intLeft += Me.ExerciseNumberingAreaWidth

        intLeft += 2
        Me.Fraction1Display.SetHorizontalLeft(intLeft)

        intLeft += Me.Fraction1Display.Width + 2
        Me._labels("operand").Left = intLeft

        intLeft += Me._labels("operand").Width + 2
        Me.Fraction2Display.SetHorizontalLeft(intLeft)

        intLeft += Me.Fraction2Display.Width
        Me._labels("equals").Left = intLeft

        intLeft += Me._labels("equals").Width
        Me.SolutionDisplay.SetHorizontalLeft(intLeft)

        Me._lines("answerLine").X1 = intLeft
        Me._lines("answerLine").X2 = left + columnWidth

    End Sub
#End Region

#Region "SetLocationTop"
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Me.Fraction1Display.SetLocationTop(top)
        Me.Fraction2Display.SetLocationTop(top)
        Me.SolutionDisplay.SetLocationTop(top)
        ' Centres the labels on the fraction height with integer halving. For example, top 50,
        ' fraction height 40 and label height 14 give 50 + 20 - 7 = 63.
        Dim intTop As Integer = top + (Me.Fraction1Display.Height \ 2) - (Me._labels("equals").Height \ 2) 'integer division
        Me._labels("equals").Top = intTop
        Me._labels("operand").Top = intTop
        ' The answer line is horizontal, just under the solution, so the solution's top must be
        ' set above before it is read here.
        Me._lines("answerLine").Y1 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height
        Me._lines("answerLine").Y2 = Me.SolutionDisplay.Top + Me.SolutionDisplay.Height

    End Sub
#End Region

#Region "AdjustLocationLeft"
    ''' <summary>
    ''' Every placed piece moves by the same amount, including both ends of each line, so the
    ''' relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Dim lbl As Components.XLabel
        Dim line As Components.XLine

        MyBase.AdjustLocationLeft(leftAdjustment)

        Me.Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Me.Fraction2Display.AdjustLocationLeft(leftAdjustment)
        Me.SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each lbl In _labels
            lbl.Left += leftAdjustment
        Next

        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub
#End Region

#Region "AdjustLocationTop"
    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, moving both line ends.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Dim lbl As Components.XLabel
        Dim line As Components.XLine

        MyBase.AdjustLocationTop(topAdjustment)

        Me.Fraction1Display.AdjustLocationTop(topAdjustment)
        Me.Fraction2Display.AdjustLocationTop(topAdjustment)
        Me.SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each lbl In _labels
            lbl.Top += topAdjustment
        Next

        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub
#End Region

#Region "ApplyFontColorChange"
    ''' <summary>
    ''' Colours come from the exercise's Color property. The solution display is left alone because
    ''' it carries the key colour.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.Fraction1Display.SetColor(Me.Color)
        Me.Fraction2Display.SetColor(Me.Color)

        Me._labels("operand").Color = Me.Color
        Me._labels("equals").Color = Me.Color

        Dim lineObj As Components.XLine
        For Each lineObj In _lines
            lineObj.Color = Me.Color
        Next
    End Sub
#End Region

#Region "SetAnswerLineVisibility"
    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        Me._lines("answerLine").Visible = visible
    End Sub
#End Region

#Region "ApplyKeyColorChange"
    ''' <summary>
    ''' Only the solution display uses the key colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.SolutionDisplay.SetColor(keyColor)
    End Sub
#End Region

#Region "Draw"
    ''' <summary>
    ''' The number, question fractions, labels and line are always drawn, but the solution only when
    ''' drawKey is set, which yields either a blank worksheet or an answer key. The answer line is
    ''' drawn in both cases unless it has been hidden.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Dim XLine As Components.XLine

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Me.Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Me.Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

        If drawKey Then
            Me.SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End If

        Me._labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Me._labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        For Each XLine In _lines
            XLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub
#End Region

#Region "AcquireFormattedSolution"
    ''' <summary>
    ''' Formatting is delegated entirely to the value set.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.AcquireFormattedSolution
    End Function
#End Region

#Region "Edit"
    ''' <summary>
    ''' On OK the edited fractions replace those in the value set, the solution is recomputed, the
    ''' displays are refreshed and True is returned. Otherwise the function reaches its end and
    ''' returns the default False. The Using block disposes the editor on both paths. Dimensions and
    ''' locations are not recalculated here.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New MixedOperationsEditor
        Dim editResult As DialogResult

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.ValueSet.Fraction1, Me.ValueSet.Fraction2)
        editResult = editor.ShowDialog()

        If editResult = Windows.Forms.DialogResult.OK Then
            Me.ValueSet.Fraction1 = editor.AcquireFraction1
            Me.ValueSet.Fraction2 = editor.AcquireFraction2
            Me.ValueSet.CalculateSolution()
            Me.UpdateValues(Me.ValueSet)
            Return True
        End If

        End Using
    End Function
#End Region

#Region "Clone"
    ''' <summary>
    ''' MemberwiseClone copies references, so each display, collection and the exercise number are
    ''' cloned separately to keep the copy from moving or recolouring the original's items. ValueSet
    ''' is not cloned, so the copy and the original share one value set.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim xe As MixedOperationsExercise

        xe = DirectCast(MemberwiseClone, MixedOperationsExercise)

        xe.Fraction1Display = DirectCast(Me.Fraction1Display.Clone, Components.XFraction)
        xe.Fraction2Display = DirectCast(Me.Fraction2Display.Clone, Components.XFraction)
        xe.SolutionDisplay = DirectCast(Me.SolutionDisplay.Clone, Components.XFraction)

        xe._labels = DirectCast(Me._labels.Clone, Components.XLabelCollection)
        xe._lines = DirectCast(Me._lines.Clone, Components.XLineCollection)

        'exercise number
        xe.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)

        Return xe

    End Function
#End Region

#Region "WriteXml"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
