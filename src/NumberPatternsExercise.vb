' Lays out one number-pattern exercise as a row after the numbering area: a pattern label, a
' solution label drawn only as the key, and an answer line under the solution. Calls go in order:
' CreateStructure builds the keyed labels and line, RefreshStructureFormat fills text from
' ValueSet and measures it, CalculateDimensions sums widths, then SetLocationLeft and
' SetLocationTop place everything. The label and line collections, looked up by string keys, are
' the state all these methods share. Edit changes ValueSet through a NumberPatternsEditor dialog,
' and the layout steps use the new text only after they run again.
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing

Public Class NumberPatternsExercise
	Inherits Items.Exercise

#Region " Private Class Fields "
	''' <summary>
	''' Labels are keyed "pattern" and "solution"; their order of insertion is the left-to-right
	''' order used in SetLocationLeft and in the width sum.
	''' </summary>
	Private _labels As New XLabelCollection
	Private _lines As New XLineCollection
#End Region

#Region " Properties "
	Friend Property ValueSet() As New NumberPatternsValueSet
#End Region

#Region " Constructor "
	Public Sub New(ByVal valueSet As NumberPatternsValueSet)
		MyBase.new()
		Me.ValueSet = valueSet
	End Sub
#End Region

#Region " Methods "
	Public Overrides Sub CreateStructure()
		' Clearing first lets the structure be rebuilt without adding duplicate keys.
		_labels.Clear()
		_lines.Clear()

		Dim label As New XLabel
		label.Alignment = System.Drawing.StringAlignment.Near
		_labels.Add(label, "pattern")

		label = New XLabel
		label.Alignment = System.Drawing.StringAlignment.Near
		_labels.Add(label, "solution")

		Dim line As New XLine
		_lines.Add(line, "solutionLine")
	End Sub

	''' <summary>
	''' Each label is measured only after its text and font are set, so later width and height
	''' calculations depend on this call.
	''' </summary>
	Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
		Dim label As XLabel
		For Each label In _labels
			Select Case label.Key
				Case "pattern"
					label.Text = ValueSet.Pattern
					label.Font = font
					label.CalculateDimensions()
					label.Color = color
				Case "solution"
					label.Text = ValueSet.Solution
					label.Font = font
					label.Color = keyColor
					label.CalculateDimensions()
			End Select
		Next

		Dim line As XLine
		For Each line In _lines
			line.Color = color
		Next
	End Sub

	Public Sub CalculateDimensions()
		CalculateInnerWidthHorizontal()
		CalculateInnerHeightHorizontal()
	End Sub

	''' <summary>
	''' Each label adds its width plus a 2-pixel gap, e.g. pattern 40 and solution 30 give 40+2+30+2
	''' = 74, and the outer width adds the numbering area to that.
	''' </summary>
	Private Sub CalculateInnerWidthHorizontal()
		Dim tmpInnerWidth As Integer

		Dim label As XLabel
		For Each label In _labels
			tmpInnerWidth += label.Width
			tmpInnerWidth += 2
		Next

		InnerWidth = tmpInnerWidth
		OuterWidth = tmpInnerWidth + ExerciseNumberingAreaWidth
	End Sub	'CalculateInnerWidthHorizontal

	Private Sub CalculateInnerHeightHorizontal()
		' Only the pattern label's height is used; the solution label's height does not enter this
		' value.
		InnerHeight = _labels("pattern").Height
	End Sub

	Public Overrides Function AcquireAnswerLabelWidth() As Integer
		Return _labels("solution").Width
	End Function

	Public Function AcquireNumberLabelWidth() As Integer
		Return _labels("pattern").Width
	End Function

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)

		' Example: left 100, numbering area 20 and pattern width 40 place the pattern at 120 and
		' the solution at 120+40+2 = 162.
		Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth

		Dim label As XLabel
		For Each label In _labels
			label.Left = labelLeft
			labelLeft += label.Width + 2
		Next

		_lines("solutionLine").X1 = _labels("solution").Left
		' The answer line runs from the solution's left edge to the right edge of the column.
		_lines("solutionLine").X2 = left + columnWidth
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)

		Dim label As XLabel
		For Each label In _labels
			' Every label shares the exercise top set by the base call.
			label.Top = Me.Top
		Next

		' Y1 and Y2 are equal, so the line is horizontal along the bottom of the solution label.
		_lines("solutionLine").Y1 = _labels("solution").Top + _labels("solution").Height
		_lines("solutionLine").Y2 = _labels("solution").Top + _labels("solution").Height
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
		' Only the solution label uses the key color; ApplyFontColorChange skips it for the same
		' reason.
		_labels("solution").Color = keyColor
	End Sub

	Public Overrides Function Edit() As Boolean
		Dim edited As Boolean

		Dim editor As New NumberPatternsEditor
		editor.GroupBox1.Text = ExerciseNumber.Text
		editor.TextBox1.Text = ValueSet.Pattern
		editor.TextBox2.Text = ValueSet.Solution

		Dim dr As DialogResult = editor.ShowDialog()

		' Changes are kept only on OK with a non-empty pattern box, and both values are trimmed
		' before storing.
		If (dr = Windows.Forms.DialogResult.OK) AndAlso (editor.TextBox1.Text <> String.Empty) Then
			ValueSet.Pattern = editor.TextBox1.Text.Trim
			ValueSet.Solution = editor.TextBox2.Text.Trim
			edited = True
		End If

		' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
		editor.Dispose()
		Return edited
	End Function

	Public Overrides Function AcquireFormattedSolution() As String
		Return ValueSet.Solution
	End Function

	Public Overrides Sub SetAnswerLineVisibility(ByVal visible As Boolean)
		Dim line As XLine
		For Each line In _lines
			line.Visible = visible
		Next
	End Sub

	Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
		Dim label As XLabel
		For Each label In _labels
			If label.Key <> "solution" Then label.Color = newColor
		Next

		Dim xline As XLine
		For Each xline In _lines
			xline.Color = newColor
		Next
	End Sub

	''' <summary>
	''' The base moves first, then every label and both ends of each line shift by the same amount.
	''' </summary>
	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		Dim label As XLabel
		For Each label In _labels
			label.Left += leftAdjustment
		Next

		Dim line As XLine
		For Each line In _lines
			line.X1 += leftAdjustment
			line.X2 += leftAdjustment
		Next
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		Dim label As XLabel
		For Each label In _labels
			label.Top += topAdjustment
		Next

		Dim line As XLine
		For Each line In _lines
			line.Y1 += topAdjustment
			line.Y2 += topAdjustment
		Next
	End Sub

	Public Overrides Function Clone() As Object
		' MemberwiseClone shares references, so the value set, both collections and the exercise
		' number are replaced with their own clones to keep the copy from changing the original.
		Dim clonedScatter As NumberPatternsExercise = MemberwiseClone()

		clonedScatter.ValueSet = ValueSet.Clone
		clonedScatter._labels = DirectCast(_labels.Clone, XLabelCollection)

		clonedScatter._lines = DirectCast(_lines.Clone, XLineCollection)
		clonedScatter.ExerciseNumber = ExerciseNumber.Clone

		Return clonedScatter
	End Function

	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
															  ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
		ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)

		Dim label As XLabel
		For Each label In _labels
			If label.Key = "solution" Then
				' The solution label is drawn only when the key is requested; the other labels
				' always draw.
				If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
			Else
				label.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
			End If
		Next

		Dim line As XLine
		For Each line In _lines
			' Lines hidden through SetAnswerLineVisibility are skipped.
			If (line.Visible) Then
				line.Draw(graphics, offsetLeft, offsetTop, zoom)
			End If
		Next
	End Sub

	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		Return Nothing
	End Function
#End Region

End Class
