' Lays out and draws one exercise that pairs a fraction with its decimal value, joined by an
' equivalence sign, with an answer line under whichever side is the answer. The value set's
' FractionToDecimal flag picks the direction: when true the fraction is the question and the
' decimal the answer, otherwise the reverse, and the coloring, placing and drawing code branches
' on it. The expected order is CreateStructure, RefreshStructureFormat, CalculateDimensions, then
' SetLocationLeft and SetLocationTop, with the Adjust methods shifting a layout already placed.
' The constructor only loads the fraction display, so the keyed labels and line exist only after
' CreateStructure.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Fractions
Imports System.Drawing.Drawing2D

Namespace Fractions
Public Class FractionsDecimalsExercise
    Inherits Items.Exercise

#Region "Private Data"
    ''' <summary>
    ''' Keyed collections: the other methods look parts up by the names "decimal", "equals" and
    ''' "answerLine" given in CreateStructure.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private FractionDisplay As New XFraction
    Private _valueSet As New FractionsDecimalsValueSet
#End Region

#Region "Public Properties"
    Friend Property ValueSet() As FractionsDecimalsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal Value As FractionsDecimalsValueSet)
            _valueSet = Value
        End Set
    End Property
#End Region

#Region "New Constructor"
    Public Sub New(ByVal valueSet As FractionsDecimalsValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
        UpdateValues(valueSet.Fraction)
    End Sub
#End Region

#Region "Public Functions"
    Public Overrides Sub CreateStructure()
        Dim newLabel As XLabel
        Dim newLine As XLine

        ' Clearing first lets CreateStructure run again without adding second entries under the
        ' same keys.
        _lines.Clear()
        _labels.Clear()

        'decimal
        'equals
        'answerLine

        newLabel = New XLabel
        _labels.Add(newLabel, "decimal")
        newLabel = New XLabel
        _labels.Add(newLabel, "equals")
        newLine = New XLine
        _lines.Add(newLine, "answerLine")

    End Sub

    ''' <summary>
    ''' The question side gets color and the answer side keyColor: with FractionToDecimal true the
    ''' fraction uses color and the decimal keyColor, otherwise the fraction gets keyColor for both
    ''' color arguments and the decimal gets color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        'colors characters differently from font color if the character string is the question or answer and we are in Key mode
        Dim line As XLine
        If Me.ValueSet.FractionToDecimal Then
            Me.FractionDisplay.Update(font, reducedFont, color, keyColor)
        Else
            Me.FractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        End If
        ' Decimal.Round rounds halves to even by default, so 1/16 = 0.0625 shows as 0.062 and 1/3
        ' as 0.333. Only this method sets the label's text, so after an edit the new value shows
        ' once this runs again.
        _labels("decimal").Text = NumberToCurrentCultureFormat(Decimal.Round(Me.ValueSet.DecimalValue, 3))
        _labels("decimal").Font = font
        _labels("decimal").Alignment = StringAlignment.Near
        If Me.ValueSet.FractionToDecimal Then
            _labels("decimal").Color = keyColor
        Else
            _labels("decimal").Color = color
        End If

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        For Each line In _lines
            line.Color = color
        Next
    End Sub

    Public Sub UpdateValues(ByVal fraction As Fraction)
        If fraction Is Nothing Then
            Throw New ArgumentNullException("fraction")
        End If


        Dim denominator As Integer
        Dim numerator As Integer
        Dim wholeNumber As Integer


        numerator = fraction.Numerator
        denominator = fraction.Denominator
        wholeNumber = fraction.WholeNumber

        Me.FractionDisplay.SetValues(numerator, denominator, wholeNumber)

    End Sub

    ''' <summary>
    ''' Each part is measured first because the width and height sums below read their Width and
    ''' Height; the label texts and fonts must already be set by RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        Me.FractionDisplay.CalculateDimensions()

        Dim label As XLabel
        For Each label In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Three parts and three gaps of 2: a fraction 20 wide, a sign 10 wide and a decimal 30 wide
    ''' give 2+20+2+10+2+30 = 66. Both SetLocationLeft orders use the same parts and gaps, so the
    ''' sum holds in either direction.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer
        Const padding As Integer = 2

        innerWidth += padding
        innerWidth += Me.FractionDisplay.Width
        innerWidth += padding
        innerWidth += _labels("equals").Width
        innerWidth += padding
        innerWidth += _labels("decimal").Width

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Me.FractionDisplay.Height()
    End Sub

    ''' <summary>
    ''' Starts past the numbering area plus the same gap of 2 counted in the width sum, then places
    ''' the parts in reading order for the current direction.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim incrementedLeft As Integer
        incrementedLeft = left
        incrementedLeft += Me.ExerciseNumberingAreaWidth
        incrementedLeft += 2

        If Me.ValueSet.FractionToDecimal Then
            Me.SetLocationLeftFractionToDecimal(incrementedLeft, columnWidth)
        Else
            Me.SetLocationLeftDecimalToFraction(incrementedLeft, columnWidth)
        End If

    End Sub

    Private Sub SetLocationLeftFractionToDecimal(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        'puts fraction, equals, decimal
        'answerline is under decimal
        Me.FractionDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += Me.FractionDisplay.Width + 2
        _labels("equals").Left = incrementedLeft
        incrementedLeft += _labels("equals").Width + 2
        _labels("decimal").Left = incrementedLeft
        ' The answer line runs from the answer's left edge to the end of the column; X2 comes from
        ' the exercise's Left property, not from the shifted start.
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth

    End Sub

    Private Sub SetLocationLeftDecimalToFraction(ByVal incrementedLeft As Integer, ByVal columnWidth As Integer)
        'puts decimal, equals, fraction
        'answerline is under fraction
        _labels("decimal").Left = incrementedLeft
        incrementedLeft += _labels("decimal").Width + 2
        _labels("equals").Left = incrementedLeft
        incrementedLeft += _labels("equals").Width + 2
        Me.FractionDisplay.SetHorizontalLeft(incrementedLeft)
        _lines("answerLine").X1 = incrementedLeft
        _lines("answerLine").X2 = Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim incrementedTop As Integer
        incrementedTop = top

        Me.FractionDisplay.SetLocationTop(incrementedTop)
        ' Centers the labels on the fraction with integer division: with top 100, a fraction 40
        ' high and a sign 14 high, both labels go at 100 + 20 - 7 = 113.
        incrementedTop = incrementedTop + (Me.FractionDisplay.Height \ 2) - (_labels("equals").Height \ 2)
        _labels("equals").Top = incrementedTop
        _labels("decimal").Top = incrementedTop
        ' Equal Y ends make the line horizontal, at the fraction's bottom in either direction.
        _lines("answerLine").Y1 = Me.FractionDisplay.Top + Me.FractionDisplay.Height
        _lines("answerLine").Y2 = Me.FractionDisplay.Top + Me.FractionDisplay.Height
    End Sub

    ''' <summary>
    ''' Shifts every placed part by the same amount without measuring again, keeping the relative
    ''' layout set by SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust left position only
        Me.FractionDisplay.AdjustLocationLeft(leftAdjustment)

        Dim label As XLabel
        For Each label In _labels
            label.Left = label.Left + leftAdjustment
        Next

        Dim line As XLine
        For Each line In _lines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next


    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'adjust Top position only
        Me.FractionDisplay.AdjustLocationTop(topAdjustment)

        Dim label As XLabel
        For Each label In _labels
            label.Top = label.Top + topAdjustment
        Next

        Dim line As XLine
        For Each line In _lines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next

    End Sub


    ''' <summary>
    ''' Recolors only the question side, the sign and the lines, from Me.Color; the answer side
    ''' keeps its key color.
    ''' </summary>
    Public Overrides Sub ApplyFontColorChange(ByVal newColor As Color)

        If Me.ValueSet.FractionToDecimal Then
            Me.FractionDisplay.SetColor(Me.Color)
        Else
            _labels("decimal").Color = Me.Color
        End If
        _labels("equals").Color = Me.Color
        Dim line As XLine
        For Each line In _lines
            line.Color = Me.Color
        Next

    End Sub

    Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
        _lines("answerLine").Visible = visible

    End Sub

    ''' <summary>
    ''' Recolors only the answer side: the decimal in fraction-to-decimal mode, the fraction
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        If Me.ValueSet.FractionToDecimal Then
            _labels("decimal").Color = keyColor
        Else
            Me.FractionDisplay.SetColor(keyColor)
        End If

    End Sub

    ''' <summary>
    ''' The question side is always drawn and the answer side only when drawKey is set, so a copy
    ''' without the key leaves the answer blank; the number, sign and line are drawn in both cases.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)


        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        If Me.ValueSet.FractionToDecimal Then

            Me.FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)

            If drawKey Then
                _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Else

            _labels("decimal").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            If drawKey Then
                Me.FractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            End If

        End If

        'EQUALS
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        Dim line As XLine
        For Each line In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.AcquireFormattedSolution
    End Function

    ''' <summary>
    ''' On OK the fraction is replaced, its decimal recomputed and the display reloaded, returning
    ''' True; any other result reaches the end and returns False. The direction is never changed
    ''' here, and Using disposes the editor on every path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New FractionsDecimalsEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.ValueSet.Fraction)
        Dim result As System.Windows.Forms.DialogResult
        result = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then

            Me.ValueSet.Fraction = editor.AcquireEditedValues()
            Me.ValueSet.CalculateSolution()
            UpdateValues(Me.ValueSet.Fraction)

            Return True
        End If
        End Using
    End Function

    ''' <summary>
    ''' Display parts are copied so moving or recoloring the clone leaves the original alone;
    ''' _valueSet is not copied, so both share one value set.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim _clone As FractionsDecimalsExercise
        _clone = CType(Me.MemberwiseClone(), FractionsDecimalsExercise)
        _clone.FractionDisplay = CType(Me.FractionDisplay.Clone(), XFraction)
        _clone._labels = CType(Me._labels.Clone(), XLabelCollection)
        _clone._lines = CType(Me._lines.Clone(), XLineCollection)
        _clone.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Return _clone
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function


#End Region

End Class
End Namespace
