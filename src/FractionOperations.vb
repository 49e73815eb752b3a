' Base for exercise sets made of fraction problems. It holds the generation settings (denominator
' list, common denominators, lowest terms and whole-number properties) and the generated
' FractionGroups, and exposes the settings in a property grid. ExerciseSetGenerate runs new data,
' subclass exercise creation and structure building before the base step. SetupAfterOpen rebuilds
' exercises from the data already held instead of generating new data. RefreshStructure applies
' fonts and colors to every exercise before measuring them, because the measured sizes depend on
' those fonts.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyCollections

Public MustInherit Class FractionOperations
	Inherits ExerciseSet

	Public MustOverride Sub CreateExercises()

	Private _fractionGroups As New TCollection(Of Fractions.FractionGroup)
	Public ReadOnly Property FractionGroups() As TCollection(Of Fractions.FractionGroup)
		Get
			Return _fractionGroups
		End Get
	End Property

	''' <summary>
	''' All candidate denominators are kept in one pipe-separated string, edited through a custom
	''' editor.
	''' </summary>
	Private _denominators As String = "3|4|5|6|8"
	<System.ComponentModel.Editor(GetType(Properties.Editors.EditorDenominators), _
		GetType(System.Drawing.Design.UITypeEditor)), _
		System.ComponentModel.Browsable(True), _
		System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
	Public Property Denominators() As String
		Get
			Return _denominators
		End Get
		Set(ByVal value As String)
			_denominators = value
		End Set
	End Property

	Private _commonDenominators As Boolean = True
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	<System.ComponentModel.Browsable(True)> _
	Public Property CommonDenominators() As Boolean
		Get
			Return _commonDenominators
		End Get
		Set(ByVal value As Boolean)
			_commonDenominators = value
		End Set
	End Property

	Private _lowestTerms As Boolean
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	<System.ComponentModel.Browsable(True)> _
	Public Property LowestTerms() As Boolean
		Get
			Return _lowestTerms
		End Get
		Set(ByVal value As Boolean)
			_lowestTerms = value
		End Set
	End Property

	Private _wholeNumbers As New NumberProperties
	Public Property WholeNumbers() As NumberProperties
		Get
			Return _wholeNumbers
		End Get
		Set(ByVal value As NumberProperties)
			_wholeNumbers = value
		End Set
	End Property

	Protected Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Appends four entries beneath the initial properties, each bound to a property of this object
	''' by its name string, so renaming a property breaks its binding. The answer-line entry is
	''' tagged for a document refresh only; the other three are tagged to regenerate the set.
	''' </summary>
	Public Function GetSecondaryProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid) _
		As VisualHint.SmartPropertyGrid.PropertyEnumerator

		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim parentEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim newEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		parentEnumerator = GetInitialProperties(propGrid)

		'answerLine
		newEnumerator = propGrid.AppendProperty(parentEnumerator, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", _
					Me, "AnswerLine", "")
		newEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		newEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		newEnumerator.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
		newEnumerator.Property.Comment = "Determines whether an answer line is provided for each exercise."

		'denominators
		newEnumerator = propGrid.AppendProperty(parentEnumerator, Enums.PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
		newEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
		newEnumerator.Property.Comment = "Sets the possible denominator values."

		'commonDenominators
		newEnumerator = propGrid.AppendProperty(parentEnumerator, Enums.PropertyIdEnumeration.CheckBox, "Common Denominators", _
					Me, "CommonDenominators", "")
		newEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		newEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		newEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
		newEnumerator.Property.Comment = "Specifies whether denominators are common in each exercise."

		'lowestTerms
		newEnumerator = propGrid.AppendProperty(parentEnumerator, Enums.PropertyIdEnumeration.CheckBox, "Lowest Terms", _
					Me, "LowestTerms", "")
		newEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		newEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		newEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
		newEnumerator.Property.Comment = "Specifies whether fractions are in lowest terms."

		Return parentEnumerator
	End Function

	''' <summary>
	''' Exercises are created from the new data, and structures are built from those exercises, so
	''' this order cannot change.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		GenerateNewData()
		CreateExercises()
		CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' Only the solutions are recomputed; the generated operands are kept.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		CalculateSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	''' <summary>
	''' No new data is generated, so the fraction groups loaded with the document are kept.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
		CreateExercises()
		CreateStructure()
		RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		RefreshStructure()
	End Sub

	Private Sub CreateStructure()
		Dim currentExercise As Exercise
		For Each currentExercise In Me.Items
			currentExercise.CreateStructure(Orientation)
		Next
	End Sub

	Private Sub CalculateSolutions()
		Dim currentExercise As Exercise
		For Each currentExercise In Items
			currentExercise.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Every item must be a FractionExercise, because the loop variable has that type. Numerator
	''' and denominator text uses 70% of the main font size; for example, 12 pt becomes 8.4 pt.
	''' </summary>
	Private Sub RefreshStructure()
		Dim currentExercise As FractionExercise

		'Get new font sizes
		Dim numberFont As Font = Appearance.MyFont
		Dim numeratorDenominatorSize As Single = CType(numberFont.Size * 0.7, Single)
		Dim numeratorDenominatorFont As New Font(numberFont.FontFamily, _
			numeratorDenominatorSize, numberFont.Style)

		For Each currentExercise In Items
			currentExercise.RefreshStructureFormat(numberFont, numeratorDenominatorFont, _
				Appearance.MyColor, Appearance.MyKeyColor)
			currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
		Next

		'set answer lines same width
		SetAnswerLines()

		'recalculate sizes
		For Each currentExercise In Items
			currentExercise.CalculateDimensions()
		Next

		numeratorDenominatorFont.Dispose()
	End Sub

	''' <summary>
	''' The first pass finds the widest answer label and the second gives every exercise that width.
	''' Starting from 0 means an empty set, or one whose exercises all report 0, gets width 0.
	''' </summary>
	Private Sub SetAnswerLines()
		Dim currentWidth As Integer
		Dim tmpExercise As Exercise
		Dim maxAnswerLineWidth As Integer
		Dim showAnswerLine As Boolean = Me.AnswerLine

		'get max answer line width
		For Each tmpExercise In Me.Items
			currentWidth = tmpExercise.AcquireAnswerLabelWidth
			If currentWidth > maxAnswerLineWidth Then
				maxAnswerLineWidth = currentWidth
			End If
		Next

		'set all to same width and hide or show lines
		For Each tmpExercise In Me.Items
			tmpExercise.AnswerLineWidth = maxAnswerLineWidth
			tmpExercise.SetAnswerLineVisibility(showAnswerLine)
		Next
	End Sub

	''' <summary>
	''' Groups and whole-number settings are deep-copied onto the supplied instance before the base
	''' clone fills in the rest. The base result is cast back to this type.
	''' </summary>
	Public Overloads Function Clone(ByVal clonedExerciseSet As FractionOperations) As FractionOperations
		If clonedExerciseSet Is Nothing Then
			Throw New ArgumentNullException("clonedExerciseSet")
		End If

		clonedExerciseSet._fractionGroups = CType(FractionGroups.Clone, TCollection(Of Fractions.FractionGroup))
		clonedExerciseSet.WholeNumbers = CType(WholeNumbers.Clone, NumberProperties)

		clonedExerciseSet = CType(MyBase.Clone(clonedExerciseSet), FractionOperations)

		Return clonedExerciseSet
	End Function
End Class
