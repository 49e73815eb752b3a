' Lays out and draws one exercise of the form "percent of number = solution" as a row of five
' right-aligned labels whose values come from a PercentBasicValueSet. CreateStructure builds the
' labels, and RefreshStructureFormat fills in their text and font and measures them.
' CalculateDimensions then sums the widths, and SetLocationLeft and SetLocationTop place the
' labels, so the calls must come in that order. The value set's HiddenValue picks which label Draw
' renders as a hidden answer and which value AcquireFormattedSolution reports, and Edit changes
' the percent and number through a dialog.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Public Class PercentBasicExercise
    Inherits ZallaLor.MathResourceStudio.Items.Exercise

    ''' <summary>
    ''' Keyed labels in display order; every lookup by key below needs CreateStructure to have run
    ''' first.
    ''' </summary>
    Private _labels As New XLabelCollection
    ''' <summary>
    ''' The constructor replaces this with its argument, so the exercise works on the caller's value
    ''' set object rather than a copy.
    ''' </summary>
    Private _valueSet As New PercentBasicValueSet
    ''' <summary>
    ''' Color handed to DrawHiddenValue for the hidden label; RefreshStructureFormat and
    ''' ApplyFontColorChange keep it equal to the labels' font color.
    ''' </summary>
    Private m_lineColor As System.Drawing.Color

    Public Sub New(ByVal valueSet As PercentBasicValueSet)
        _valueSet = valueSet
    End Sub

#Region "Public Procedures"
    Public Overrides Sub CreateStructure()
        ' Clearing first lets this run again without piling up duplicate labels.
        _labels.Clear()
        Dim label As XLabel
        ' Percent
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        _labels.Add(label, "percent")

        ' "of"
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        _labels.Add(label, "operand")

        ' Number
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        _labels.Add(label, "number")

        ' "="
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        _labels.Add(label, "equals")

        ' Solution
        label = New XLabel
        label.Alignment = Drawing.StringAlignment.Far
        _labels.Add(label, "solution")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Me.m_lineColor = color
        For Each label As XLabel In _labels
            ' Each label's key picks its text; the order in which labels were added, not the order
            ' of these cases, decides the layout.
            Select Case label.Key
                Case "percent"
                    label.Text = _valueSet.FormattedPercent
                Case "operand"
                    ' A non-blank setting replaces the built-in word for "of"; whitespace-only
                    ' counts as blank, but a non-blank value is used untrimmed.
                    If ApplicationSettings.MultiplicationOfFormat.Trim() <> String.Empty Then
                        label.Text = ApplicationSettings.MultiplicationOfFormat
                    Else
                        label.Text = My.Resources.Resources.SymbolOf
                    End If
                Case "number"
                    label.Text = _valueSet.FormattedNumericValue
                Case "equals"
                    label.Text = My.Resources.Resources.SymbolEquivalent
                Case "solution"
                    label.Text = _valueSet.FormattedSolution
            End Select
            label.Font = font
            label.Color = color
            label.KeyColor = keyColor
            ' Measuring after text and font are set is what CalculateDimensions and the width
            ' getters read.
            label.CalculateDimensions()
        Next
    End Sub


    Public Function AcquireHiddenValue() As Integer
        Return _valueSet.HiddenValue
    End Function

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim index As Integer = 0
        Dim width As Integer = 0

        For index = 0 To _labels.Count - 1
            width += _labels(index).Width
            ' A 2-unit gap follows every label, the last included: widths 30, 10, 40, 10, 50 give
            ' an inner width of 150.
            width += 2
        Next
        Me.InnerWidth = width

        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the solution label's height is used; the other labels' heights are not consulted.
        Me.InnerHeight = _labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function PercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function
    Public Function NumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function

    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        ' These setters override measured widths, which changes both the total width and the
        ' positions of later labels, since both are computed from label.Width.
        _labels("solution").Width = width
    End Sub

    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub
    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels start after the numbering area and advance by width plus the same 2-unit gap used
        ' for InnerWidth, so the positions and the total agree.
        Dim cursorLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = cursorLeft
            cursorLeft += label.Width + 2
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            ' All labels share the exercise's top edge, read after the base class has updated it.
            label.Top = Me.Top
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        For Each label As XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        Using dialog As New PercentBasicEditor
        Dim result As Windows.Forms.DialogResult
        dialog.GroupBox1.Text = Me.ExerciseNumber.Text
        dialog.TextBox1.Text = _valueSet.Percent
        dialog.TextBox2.Text = _valueSet.NumericValue
        result = dialog.ShowDialog()
        ' Only the percent box is checked for emptiness, and CType parses the text with the
        ' current culture, throwing on text that is not a whole number; on Cancel the function
        ' returns False, the Boolean default.
        If result = Windows.Forms.DialogResult.OK AndAlso (dialog.TextBox1.Text <> String.Empty) Then
            _valueSet.Percent = CType(dialog.TextBox1.Text, Integer)
            _valueSet.NumericValue = CType(dialog.TextBox2.Text, Integer)
            ' Solution is only stored, so it must be recomputed after its inputs change.
            _valueSet.CalculateSolution()
            Return True
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        ' Codes 0, 1 and 2 match the labels Draw hides; any other value gives an empty string.
        Select Case Me._valueSet.HiddenValue
            Case 0
                Return _valueSet.FormattedPercent
            Case 1
                Return _valueSet.FormattedNumericValue
            Case 2
                Return _valueSet.FormattedSolution
            Case Else
                Return String.Empty
        End Select
    End Function

    Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
        Me.m_lineColor = newColor
        For Each label As XLabel In _labels
            label.Color = newColor
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set, labels and numbering are
        ' replaced with their own clones below.
        Dim cloned As PercentBasicExercise = Me.MemberwiseClone
        cloned._valueSet = _valueSet.Clone
        cloned._labels = _labels.Clone
        cloned.ExerciseNumber = Me.ExerciseNumber.Clone
        Return cloned
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

        ' Determine label to skip because it is hidden
        Dim hiddenValueKey As String = String.Empty
        ' With any other HiddenValue the key stays empty and matches no label, so every label is
        ' drawn normally.
        Select Case _valueSet.HiddenValue
            Case 0
                hiddenValueKey = "percent"
            Case 1
                hiddenValueKey = "number"
            Case 2
                hiddenValueKey = "solution"
        End Select

        ' Draw labels
        For Each label As XLabel In _labels
            If label.Key = hiddenValueKey Then
                ' The hidden label is drawn in the value set's hidden style using the line color,
                ' with drawKey passed through.
                label.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, stringFormat, _valueSet.HiddenValueStyle, drawKey, Me.m_lineColor)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
