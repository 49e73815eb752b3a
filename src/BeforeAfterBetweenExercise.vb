' Builds and lays out one before/after/between number exercise: a row of right-aligned labels for
' up to three integers, with a line under each label keyed as an answer. CreateStructure picks
' labels and lines from ValueSet.ActivityType. RefreshStructureFormat then fills in their text,
' font and colour and measures them. CalculateDimensions adds up the measured sizes, and
' SetLocationLeft and SetLocationTop place labels and lines, so these calls must run in this
' order. BeforeAfterBetweenValueSet holds the numbers and activity type, writes them as XML
' attributes and reads them back by position.
Option Explicit On
Option Strict On

Imports System
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math

Public Class BeforeAfterBetweenExercise : Inherits GeneralExercise

	#Region "Fields"

	''' <summary>
	''' Created here so the property never starts as Nothing; the constructor replaces it with the
	''' caller's value set, which is shared with that caller rather than copied.
	''' </summary>
	Private _valueSet As New BeforeAfterBetweenValueSet

	#End Region

	#Region "Properties"

	Friend Property ValueSet() As BeforeAfterBetweenValueSet
		Get
			Return _valueSet
		End Get
		Set(ByVal value As BeforeAfterBetweenValueSet)
			_valueSet = value
		End Set
	End Property

	#End Region

	#Region "Methods"

	Public Sub New(ByVal valueSet As BeforeAfterBetweenValueSet)

		Me.ValueSet = valueSet
	End Sub

	''' <summary>
	''' Both collections are cleared first so that calling this again after an activity type change
	''' rebuilds from scratch. Tag1 fixes which value a label shows, and the key ("value" or
	''' "answer") fixes its colour. Any activity type other than the four listed leaves the exercise
	''' with no labels or lines.
	''' </summary>
	Public Overrides Sub CreateStructure()

		Labels.Clear()
		Lines.Clear()

		Dim line As XLine

		Select Case ValueSet.ActivityType
			Case "before"
				AddLabel("value1", "answer")
				AddLabel("value2", "value")

				line = New XLine()
				Lines.Add(line, "answerLine1")

			Case "after"
				AddLabel("value1", "value")
				AddLabel("value2", "answer")

				line = New XLine()
				Lines.Add(line, "answerLine1")

			' Both outer numbers are answers here, so each of them gets its own line; the two line
			' keys are later matched to value1 and value3 in SetLocationLeft.
			Case "beforeAfter"
				AddLabel("value1", "answer")
				AddLabel("value2", "value")
				AddLabel("value3", "answer")

				line = New XLine()
				Lines.Add(line, "answerLine1")
				line = New XLine()
				Lines.Add(line, "answerLine2")

			Case "between"
				AddLabel("value1", "value")
				AddLabel("value2", "answer")
				AddLabel("value3", "value")

				line = New XLine()
				Lines.Add(line, "answerLine1")

		End Select

	End Sub

	''' <summary>
	''' Every label is right-aligned, so numbers of different digit counts line up on their last
	''' digit.
	''' </summary>
	Private Sub AddLabel(ByVal tag As String, ByVal key As String)

		Dim label As New XLabel()
		label.Alignment = StringAlignment.Far
		label.Tag1 = tag
		Labels.Add(label, key)

	End Sub

	''' <summary>
	''' Text must be assigned before CalculateDimensions runs, because the measured size depends on
	''' both text and font; that is why the text loop comes first. For example, Value1 = 1234
	''' becomes "1,234" in an English culture.
	''' </summary>
	Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

		Dim label As XLabel
		Dim line As XLine

		For Each label In Labels
			Select Case label.Tag1
				Case "value1"
					label.Text = ValueSet.Value1.ToString("n0", Globalization.CultureInfo.CurrentCulture)
				Case "value2"
					label.Text = ValueSet.Value2.ToString("n0", Globalization.CultureInfo.CurrentCulture)

				Case "value3"
					label.Text = ValueSet.Value3.ToString("n0", Globalization.CultureInfo.CurrentCulture)
			End Select
		Next label

		For Each label In Labels
			label.Font = font
			label.CalculateDimensions()

			Select Case label.Key
				Case "value"
					label.Color = color
				Case "answer"
					label.Color = keyColor
			End Select
		Next label

		For Each line In Lines
			line.Color = color
		Next line

	End Sub

	Public Overrides Sub CalculateDimensions()

		' Width and height come from label sizes, so RefreshStructureFormat must already have
		' measured the labels.
		CalculateInnerWidthHorizontal()

		CalculateInnerHeightHorizontal()

	End Sub

	Private Sub CalculateInnerWidthHorizontal()

		Dim i As Integer = 0
		Dim totalWidth As Integer = 0

		' Each label adds its width plus a 2-unit gap, the same gap SetLocationLeft uses. Three
		' labels 20 wide give 3 × (20 + 2) = 66.
		For i = 0 To Labels.Count - 1
			totalWidth += Labels(i).Width
			totalWidth += 2
		Next i

		Me.InnerWidth = totalWidth

		Me.OuterWidth = totalWidth + Me.ExerciseNumberingAreaWidth

	End Sub

	Private Sub CalculateInnerHeightHorizontal()

		Dim row1Height As Integer = 0
		Dim height As Integer

		' The first label's height serves for the whole row because all labels share one top; this
		' needs CreateStructure to have added at least one label.
		row1Height = Labels(0).Height

		height = row1Height
		Me.InnerHeight = height

	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

		Dim label As XLabel
		Dim nextLeft As Integer

		MyBase.SetLocationLeft(left, columnWidth)

		' Labels start just after the numbering area and step right by width + 2, matching the
		' width calculation.
		nextLeft = left + Me.ExerciseNumberingAreaWidth

		For Each label In Labels
			label.Left = nextLeft
			nextLeft += label.Width + 2
		Next label

		' Each answer line spans exactly its answer label: value1 for "before", value2 for "after"
		' and "between", and value1 and value3 for "beforeAfter".
		Select Case ValueSet.ActivityType
			Case "before"
				For Each label In Labels
					Select Case label.Tag1
						Case "value1"
							Lines("answerLine1").X1 = label.Left
							Lines("answerLine1").X2 = label.Left + label.Width
							Exit For
					End Select
				Next label

			Case "after", "between"
				For Each label In Labels
					Select Case label.Tag1
						Case "value2"
							Lines("answerLine1").X1 = label.Left
							Lines("answerLine1").X2 = label.Left + label.Width
							Exit For
					End Select
				Next label

			Case "beforeAfter"
				For Each label In Labels
					Select Case label.Tag1
						Case "value1"
							Lines("answerLine1").X1 = label.Left
							Lines("answerLine1").X2 = label.Left + label.Width
						Case "value3"
							Lines("answerLine2").X1 = label.Left
							Lines("answerLine2").X2 = label.Left + label.Width
					End Select
				Next label

		End Select

	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)

		Dim label As XLabel = Nothing
		Dim line As XLine

		MyBase.SetLocationTop(top)

		' Every label gets the same top, so the label left in the loop variable after this loop,
		' the last one enumerated, gives the line's Y for the whole row.
		For Each label In Labels
			label.Top = Me.Top
		Next label

		For Each line In Lines
			line.Y1 = label.Top + label.Height
			line.Y2 = line.Y1
		Next line

	End Sub

	''' <summary>
	''' Only labels keyed "answer" are recoloured; the others keep the colour RefreshStructureFormat
	''' gave them.
	''' </summary>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

		Dim label As XLabel

		For Each label In Labels
			If label.Key = "answer" Then
				label.Color = keyColor
			End If
		Next label

	End Sub

	Public Overrides Function Edit() As Boolean

		Using editor As New BeforeAfterBetweenEditor()
		editor.GroupBox1.Text = ExerciseNumber.Text
		' Only the first number is edited; on OK the other two are derived as consecutive
		' integers, so entering 41 gives 41, 42, 43.
		editor.TextBox1.Text = CStr(ValueSet.Value1)

		Select Case editor.ShowDialog()
			Case DialogResult.OK
				If editor.TextBox1.Text <> String.Empty Then
					ValueSet.Value1 = CInt(editor.TextBox1.Text)
					ValueSet.Value2 = ValueSet.Value1 + 1
					ValueSet.Value3 = ValueSet.Value1 + 2

					Return True
				Else
					Return Nothing
				End If
		End Select

		End Using
	End Function

	''' <summary>
	''' The solution is the answer label's number. For "beforeAfter" with 41, 42, 43 this returns
	''' "41  43", two spaces apart; an unknown activity type yields an empty string.
	''' </summary>
	Public Overrides Function AcquireFormattedSolution() As String

		Select Case ValueSet.ActivityType
			Case "before"
				Return ValueSet.Value1.ToString(Globalization.CultureInfo.CurrentCulture)
			Case "after", "between"
				Return ValueSet.Value2.ToString(Globalization.CultureInfo.CurrentCulture)
			Case "beforeAfter"
				Return ValueSet.Value1.ToString(Globalization.CultureInfo.CurrentCulture) & "  " & ValueSet.Value3.ToString(Globalization.CultureInfo.CurrentCulture)
		End Select

		Return String.Empty

	End Function

	Public Overrides Function Clone() As Object

		Dim copy As BeforeAfterBetweenExercise

		copy = CType(MemberwiseClone(), BeforeAfterBetweenExercise)
		' MemberwiseClone alone would leave both exercises sharing one value set, so the copy gets
		' its own before the copy is passed to the Clone(Object) overload.
		copy.ValueSet = CType(ValueSet.Clone(), BeforeAfterBetweenValueSet)
		copy = CType(Me.Clone(copy), BeforeAfterBetweenExercise)

		Return copy

	End Function

	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		Return Nothing
	End Function

	#End Region

End Class

''' <summary>
''' The three values and the activity type travel together, shared between the exercise and whatever
''' created it.
''' </summary>
Public Class BeforeAfterBetweenValueSet : Implements System.ICloneable

	#Region "Fields"

	Private _value1 As Integer
	Private _value2 As Integer
	Private _value3 As Integer
	''' <summary>
	''' Starts empty rather than Nothing, which matches no Select Case branch in the exercise, so no
	''' labels are built until a type is set.
	''' </summary>
	Private _activityType As String = String.Empty
	Private _answer As String

	#End Region

	#Region "Properties"

	Property Value1() As Integer
		Get
			Return _value1
		End Get
		Set(ByVal value As Integer)
			_value1 = value
		End Set
	End Property

	Property Value2() As Integer
		Get
			Return _value2
		End Get
		Set(ByVal value As Integer)
			_value2 = value
		End Set
	End Property

	Property Value3() As Integer
		Get
			Return _value3
		End Get
		Set(ByVal value As Integer)
			_value3 = value
		End Set
	End Property

	Property ActivityType() As String
		Get
			Return _activityType
		End Get
		Set(ByVal value As String)
			_activityType = value
		End Set
	End Property

	Property Answer() As String
		Get
			Return _answer
		End Get
		Set(ByVal value As String)
			_answer = value
		End Set
	End Property

	#End Region

	#Region "Methods"

	''' <summary>
	''' Chooses one entry of the list by a random index and stores its text; a null list throws
	''' before any index is drawn.
	''' </summary>
	Public Sub SetActivityType(ByVal activityTypes As ArrayList)

		If activityTypes Is Nothing Then
			Throw New ArgumentNullException("activityTypes")
		End If

		Dim randomIndex As Integer = Utilities.GetRandomInteger(0, activityTypes.Count)
		Me.ActivityType = activityTypes(randomIndex).ToString()

	End Sub

	''' <summary>
	''' Numbers are written in invariant culture so that reading back does not depend on the user's
	''' locale. A null writer writes nothing and is returned as is; Answer is not written.
	''' </summary>
	Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

		If writer IsNot Nothing Then
			writer.WriteStartElement("valueSet")

			writer.WriteAttributeString("value1", Me.Value1.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("value2", Me.Value2.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("value3", Me.Value3.ToString(System.Globalization.CultureInfo.InvariantCulture))
			writer.WriteAttributeString("activityType", Me.ActivityType)

			writer.WriteEndElement()
		End If

		Return writer

	End Function

	''' <summary>
	''' Attributes are read by position, not by name, so this depends on the order value1, value2,
	''' value3, activityType that WriteXml uses.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

		If iterator IsNot Nothing Then
			iterator.Current.MoveToFirstAttribute()
			Me.Value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Me.Value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Me.Value3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Me.ActivityType = iterator.Current.Value
		End If

	End Sub

	''' <summary>
	''' Every field is an Integer or a String, and strings are immutable, so a memberwise copy
	''' leaves no mutable state shared.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		'Use shallow copy as deep copy is not necessary

		Return CType(MemberwiseClone(), BeforeAfterBetweenValueSet)

	End Function


	#End Region

End Class
