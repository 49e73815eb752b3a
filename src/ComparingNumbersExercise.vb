' An exercise that shows two decimal numbers with a comparison sign between them, as the answer.
' CreateStructure builds three right-aligned labels and an answer line. RefreshStructureFormat
' fills in and measures the labels, and it must come before CalculateDimensions and
' SetLocationLeft, because both read the label widths. SetLocationTop puts the answer line under
' the answer label. Edit changes the two values through ComparingNumbersEditor and then recomputes
' the sign. ComparingNumbersValueSet holds the values and reads and writes them as XML attributes.
Option Explicit On
Option Strict On
Imports System
Imports System.Drawing
Imports System.Xml
Imports System.Windows.Forms
Public Class ComparingNumbersExercise
	Inherits GeneralExercise
	Private _valueSet As New ComparingNumbersValueSet
	Friend Property ValueSet() As ComparingNumbersValueSet
		Get
			Return Me._valueSet
		End Get
		Set(ByVal value As ComparingNumbersValueSet)
			Me._valueSet = value
		End Set
	End Property

	''' <summary>
	''' The comparison is not computed here. The exercise shows whatever Comparison the value set
	''' already holds until CompareValues runs, for example in Edit.
	''' </summary>
	Public Sub New(ByVal valueSet As ComparingNumbersValueSet)
		MyBase.new()
		Me.ValueSet = valueSet
	End Sub

	Public Overrides Sub CalculateSolution()
	End Sub
	''' <summary>
	''' Labels are added as first value, answer, second value. SetLocationLeft places them left to
	''' right in the order the collection enumerates them, which puts the sign between the numbers.
	''' </summary>
	Public Overrides Sub CreateStructure()
		Labels.Clear()
		Lines.Clear()
		Dim label As New Components.XLabel
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "firstValue")
		label = New Components.XLabel
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "answer")
		label = New Components.XLabel
		label.Alignment = StringAlignment.Far
		Labels.Add(label, "secondValue")
		Dim line As New Components.XLine
		Lines.Add(line, "answerLine")
	End Sub
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
		Dim exerciseNumber As Integer
		For Each label As Components.XLabel In Labels
			Select Case label.Key
				Case "firstValue"
					label.Text = Math.Utilities.NumberToCurrentCultureFormat(ValueSet.DValue1)
					exerciseNumber += 1
					label.Font = font
					label.CalculateDimensions()
					label.Color = color
				Case "secondValue"
					label.Text = Math.Utilities.NumberToCurrentCultureFormat(ValueSet.DValue2)
					label.Font = font
					label.Color = color
					label.CalculateDimensions()
				' Only the answer uses keyColor, so ApplyKeyColorChange can recolour the solution
				' without a full refresh.
				Case "answer"
					label.Text = ValueSet.Comparison
					label.Font = font
					label.Color = keyColor
					label.CalculateDimensions()
			End Select
		Next
		For Each line As Components.XLine In Lines
			line.Color = color
		Next
	End Sub
	Public Overrides Sub CalculateDimensions()
		CalculateInnerWidthHorizontal()
		CalculateInnerHeightHorizontal()
	End Sub
	''' <summary>
	''' Each label adds its width plus a 2-unit gap. For widths 30, 12 and 30 this gives
	''' 30+2+12+2+30+2 = 78, and the outer width adds the numbering area on top.
	''' </summary>
	Private Sub CalculateInnerWidthHorizontal()
		Dim i As Integer = 0
		Dim totalWidth As Integer = 0
		For i = 0 To (Labels.Count - 1)
			totalWidth += Labels(i).Width
			totalWidth += 2
		Next
		Me.InnerWidth = totalWidth
		Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth
	End Sub
	Private Sub CalculateInnerHeightHorizontal()
		Dim answerHeight As Integer = 0
		' The height comes from the answer label alone.
		answerHeight = Labels("answer").Height
		Me.InnerHeight = answerHeight
	End Sub
	''' <summary>
	''' Labels start after the numbering area, each 2 units past the previous one's right edge,
	''' matching the gaps counted in CalculateInnerWidthHorizontal. With left 10, a numbering width
	''' of 20 and a first label 30 wide, the answer label starts at 62.
	''' </summary>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		Dim currentLeft As Integer = left + Me.ExerciseNumberingAreaWidth
		For Each label As Components.XLabel In Labels
			label.Left = currentLeft
			currentLeft += (label.Width + 2)
		Next
		' The line is AnswerLineWidth long from the answer's left edge, whatever the answer
		' label's own width.
		Lines("answerLine").X1 = Labels("answer").Left
		Lines("answerLine").X2 = Labels("answer").Left + Me.AnswerLineWidth
	End Sub
	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		For Each label As Components.XLabel In Labels
			label.Top = Me.Top
		Next
		' Y1 equals Y2, so the line is horizontal along the bottom edge of the answer label.
		Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
		Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
	End Sub
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
		Labels("answer").Color = keyColor
	End Sub
	''' <summary>
	''' Returns False unless the user pressed OK and neither box is empty. For OK, the editor's
	''' closing check has already made sure both texts parse, so CDec gets numeric text. The integer
	''' values are left unchanged.
	''' </summary>
	Public Overrides Function Edit() As Boolean
		Using cne As New ComparingNumbersEditor
		cne.GroupBox1.Text = Me.ExerciseNumber.Text
		cne.TextBox1.Text = CStr(Me.ValueSet.DValue1)
		cne.TextBox2.Text = CStr(Me.ValueSet.DValue2)
		Dim dr As DialogResult = cne.ShowDialog()
		If dr = DialogResult.OK AndAlso ((cne.TextBox1.Text = String.Empty) = False And (cne.TextBox2.Text = String.Empty) = False) Then
			Me.ValueSet.DValue1 = CDec(cne.TextBox1.Text)
			Me.ValueSet.DValue2 = CDec(cne.TextBox2.Text)
			Me.ValueSet.CompareValues()
			Edit = True
		End If
		End Using
	End Function
	Public Overrides Function AcquireFormattedSolution() As String
		Return Me.ValueSet.Comparison
	End Function
	''' <summary>
	''' Leaves the writer untouched and returns it. The value set's own WriteXml is not called here.
	''' </summary>
	Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		Return writer
	End Function
	Public Overrides Function Clone() As Object
		' MemberwiseClone copies the reference to the value set. The copy therefore gets its own
		' value set before it is passed to the Clone(Object) overload.
		Dim ce As ComparingNumbersExercise = DirectCast(MemberwiseClone(), ComparingNumbersExercise)
		ce.ValueSet = DirectCast(Me.ValueSet.Clone(), ComparingNumbersValueSet)
		ce = DirectCast(Me.Clone(ce), ComparingNumbersExercise)
		Return ce
	End Function

End Class

Public Class ComparingNumbersValueSet
	Implements ICloneable
	''' <summary>
	''' The integer fields are only stored and serialised. The display, editing and CompareValues
	''' use only the decimal values.
	''' </summary>
	Private _iValue1 As Integer
	Private _dValue1 As Decimal
	Private _iValue2 As Integer
	Private _dValue2 As Decimal
	Private _comparison As String
	Public Property IValue1() As Integer
		Get
			Return Me._iValue1
		End Get
		Set(ByVal value As Integer)
			Me._iValue1 = value
		End Set
	End Property
	Public Property DValue1() As Decimal
		Get
			Return Me._dValue1
		End Get
		Set(ByVal value As Decimal)
			Me._dValue1 = value
		End Set
	End Property
	Public Property IValue2() As Integer
		Get
			Return Me._iValue2
		End Get
		Set(ByVal value As Integer)
			Me._iValue2 = value
		End Set
	End Property
	Public Property DValue2() As Decimal
		Get
			Return Me._dValue2
		End Get
		Set(ByVal value As Decimal)
			Me._dValue2 = value
		End Set
	End Property
	Public Property Comparison() As String
		Get
			Return Me._comparison
		End Get
		Set(ByVal value As String)
			Me._comparison = value
		End Set
	End Property
	''' <summary>
	''' Decimal compares by value, so 2.5 and 2.50 give "=".
	''' </summary>
	Public Sub CompareValues()
		If Me.DValue1 > Me.DValue2 Then
			Me.Comparison = ">"
		ElseIf Me.DValue1 < Me.DValue2 Then
			Me.Comparison = "<"
		Else
			Me.Comparison = "="
		End If
	End Sub
	''' <summary>
	''' Attributes are written in a fixed order with invariant culture. ReadXml reads them by
	''' position, so this order must match it. A null writer writes nothing and is returned as is.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer IsNot Nothing Then
			writer.WriteStartElement("valueSet")
			writer.WriteAttributeString("integerValue1", Me.IValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("decimalValue1", Me.DValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("integerValue2", Me.IValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("decimalValue2", Me.DValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("comparison", Me.Comparison)
			writer.WriteEndElement()
		End If
		Return writer
	End Function
	Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
		If iterator IsNot Nothing Then
			' Attributes are read by position, not by name. The iterator's current node must be
			' the valueSet element. An empty attribute keeps the field's existing value, and the
			' navigator is left on the last attribute.
			iterator.Current.MoveToFirstAttribute()
			If iterator.Current.Value <> String.Empty Then
				Me.IValue1 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			End If
			iterator.Current.MoveToNextAttribute()
			If iterator.Current.Value <> String.Empty Then
				Me.DValue1 = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			End If
			iterator.Current.MoveToNextAttribute()
			If iterator.Current.Value <> String.Empty Then
				Me.IValue2 = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			End If
			iterator.Current.MoveToNextAttribute()
			If iterator.Current.Value <> String.Empty Then
				Me.DValue2 = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
			End If
			iterator.Current.MoveToNextAttribute()
			If iterator.Current.Value <> String.Empty Then
				Me.Comparison = iterator.Current.Value
			End If
		End If
	End Sub
	Public Function Clone() As Object Implements ICloneable.Clone
		' A shallow copy gives the clone its own field values, because every field is a value type
		' or an immutable String.
		Return DirectCast(MemberwiseClone(), ComparingNumbersValueSet)
	End Function
End Class
