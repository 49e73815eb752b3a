' Generates, stores and lays out a set of number-comparison exercises. Each one is a pair of
' random integers in a chosen range, shown with some decimal places. GenerateNewData draws new
' integer pairs, scales them to decimals and compares them. ExerciseSetUpdate only redoes the
' scaling and comparison, so changing decimals keeps the same pairs. CreateExercises builds one
' exercise per value set with a matching index, and Shuffle applies one shared permutation to both
' lists. Options and value sets are also written to and read back from namespaced XML elements.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters

Public Class ComparingNumbers : Inherits GeneralOperations

	#Region "Fields"

	''' <summary>
	''' Entry i is the data for exercise i in Items; CreateExercises and Shuffle keep the two lists
	''' aligned.
	''' </summary>
	Private _valueSets As New TCollection(Of ComparingNumbersValueSet)
	Private _rangeHigh As Integer = 9999
	Private _rangeLow As Integer = 1
	''' <summary>
	''' Held as text and only turned into per-number counts by GetDecimalPlaces when values are
	''' scaled.
	''' </summary>
	Private _decimals As String = CStr(0)
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

	#End Region

	#Region "Properties"

	Public ReadOnly Property ValueSets() As TCollection(Of ComparingNumbersValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), _
	New Object() {-2000000000, 2000000000})> _
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Integer)
			_rangeHigh = value
		End Set
	End Property

	<Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), _
	New Object() {-2000000000, 2000000000})> _
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Integer)
			_rangeLow = value
		End Set
	End Property

	<Editor(GetType(EditorDecimals), GetType(UITypeEditor)), TypeConverter(GetType(ConverterGeneric)), _
	Browsable(True)> _
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(ByVal value As String)
			_decimals = value
		End Set
	End Property

	<Browsable(True), PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
	Public Property Distribution() As DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set(ByVal value As DistributionEnumeration)
			_distribution = value
		End Set
	End Property

	#End Region

	#Region "Methods"

	''' <summary>
	''' The "Valid values" hint is built from the same bounds as the validator attributes on
	''' RangeHigh and RangeLow, for example "-2,000,000,000 to 2,000,000,000" in an English culture.
	''' Range and distribution are tagged to regenerate data, while Decimals is tagged only to
	''' update, matching ExerciseSetUpdate.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
		Dim category As PropertyEnumerator = Nothing
		Dim propertyEnum As PropertyEnumerator = Nothing

		category = GetSecondaryProperties(propGrid)

		Dim stringValue As String = (-2000000000).ToString("N0", CultureInfo.CurrentCulture)
		stringValue += " to "
		stringValue += (2000000000).ToString("N0", CultureInfo.CurrentCulture)

		propertyEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
		propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & stringValue
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propertyEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
		propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & stringValue
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		propertyEnum = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		propertyEnum.Property.Comment = "Sets the number of decimal places in each number."

		propertyEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
		propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propertyEnum.Property.Value.Look = New PropertyRadioButtonLook()
		' The row is made tall enough to show one radio button per displayed value, here two.
		propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues().Length
		propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		GetFinalProperties(propGrid)

	End Sub

	Public Sub New()

		ElementName = "ComparingNumbers"
		Name = "Comparing Numbers"
		Instructions.Text = "Compare the numbers. Add: > or < or ="
		AnswerBank.Visible = False
		' The answer bank exists but starts hidden.
		HasAnswerBank = True

	End Sub

	''' <summary>
	''' Comparison must run last, because it works on the decimal values produced by
	''' SetDecimalPlaces.
	''' </summary>
	Public Overrides Sub GenerateNewData()

		GenerateValues()

		SetDecimalPlaces()

		SetComparison()

	End Sub

	''' <summary>
	''' Keeps the existing integer pairs, so a change of decimals does not draw new numbers.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()

		SetDecimalPlaces()
		SetComparison()

		MyBase.ExerciseSetUpdate()
	End Sub

	Private Sub GenerateValues()

		Dim rangeHigh As Integer = Me.RangeHigh
		' The low bound comes from CheckMinValue with the high bound as a reference rather than
		' straight from RangeLow.
		Dim rangeLow As Integer = Math.Utilities.CheckMinValue(Me.RangeLow, rangeHigh)
		Dim rangeSet As TCollection(Of DigitRange) = Math.Utilities.SetRanges(rangeLow, rangeHigh)

		Dim counter As Integer
		Dim duplicateFound As Boolean
		Dim value1 As Integer
		Dim value2 As Integer
		Dim valueSet As ComparingNumbersValueSet

		ValueSets.Clear()
		DuplicateCount = 0

		For i As Integer = 0 To NumberOfExercises - 1
			counter = 0
			' A pair is a duplicate only if both values match an earlier pair in the same order,
			' so (3,5) and (5,3) both count as new. Attempts at counter 0 to 999 that hit a
			' duplicate are thrown away; at counter 1000 the pair is kept anyway and counted in
			' DuplicateCount, so each exercise always gets exactly one value set.
			Do
				'Randomly select value
				value1 = Math.Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, Me.Distribution, rangeSet)
				value2 = Math.Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, Me.Distribution, rangeSet)

				For j As Integer = 0 To i - 1
					If value1 = ValueSets(j).IValue1 And value2 = ValueSets(j).IValue2 Then
						duplicateFound = True
						Exit For
					Else
						duplicateFound = False
					End If
				Next j

				If duplicateFound = False Then
					valueSet = New ComparingNumbersValueSet
					valueSet.IValue1 = value1
					valueSet.IValue2 = value2
					ValueSets.Add(valueSet)
					Exit Do
				Else
					If counter = 1000 Then
						valueSet = New ComparingNumbersValueSet
						valueSet.IValue1 = value1
						valueSet.IValue2 = value2
						ValueSets.Add(valueSet)
						DuplicateCount += 1
					End If
				End If
				counter += 1
			Loop Until counter > 1000

		Next i

		If DuplicateCount > 0 Then
			ShowDuplicates = True
		End If

	End Sub

	Private Sub SetDecimalPlaces()

		' The 100 passed here is handed to GetDecimalPlaces together with the Decimals text, and
		' the returned array is then indexed by GetDecimalCounter for each value.
		Dim decimalCounter() As Integer = Math.Utilities.GetDecimalPlaces(Me.Decimals, 100)
		Dim d As Decimal
		Dim decimalPlaces As Integer

		For Each valueSet As ComparingNumbersValueSet In ValueSets
			' Each value gets its own count, so the two numbers of a pair may have different
			' places; 1234 with 2 places becomes 1234 × 0.01 = 12.34.
			decimalPlaces = decimalCounter(Math.Utilities.GetDecimalCounter())
			d = CDec(System.Math.Pow(0.1, decimalPlaces))
			valueSet.DValue1 = CDec(valueSet.IValue1) * d
			decimalPlaces = decimalCounter(Math.Utilities.GetDecimalCounter())
			d = CDec(System.Math.Pow(0.1, decimalPlaces))
			valueSet.DValue2 = CDec(valueSet.IValue2) * d
		Next valueSet

	End Sub

	Private Sub SetComparison()

		Dim temp As ComparingNumbersValueSet

		For Each temp In ValueSets
			temp.CompareValues()
		Next temp

	End Sub

	''' <summary>
	''' ExerciseIndex records each exercise's position, which EditItem later uses to find its entry
	''' in the answer bank.
	''' </summary>
	Public Overrides Sub CreateExercises()

		Me.Items.Clear()
		Dim newExercise As ComparingNumbersExercise

		For i As Integer = 0 To ValueSets.Count - 1
			newExercise = New ComparingNumbersExercise(ValueSets(i))
			newExercise.ExerciseIndex = i
			Me.Items.Add(newExercise)
		Next i

	End Sub

	Public Overrides Sub Shuffle()

		Dim shuffledValueSets As New TCollection(Of ComparingNumbersValueSet)
		Dim exercises As New ItemCollection()
		Dim randomIndex As TCollection(Of Integer)
		' One permutation is used for both lists, so after shuffling ValueSets(i) still belongs to
		' Items(i); Items must already hold one exercise per value set.
		randomIndex = Math.Utilities.GetScrambledIntegers(ValueSets.Count)

		For i As Integer = 0 To ValueSets.Count - 1
			shuffledValueSets.Add(ValueSets(randomIndex(i)))
			exercises.Add(CType(Me.Items(randomIndex(i)), Exercise))
		Next i

		ValueSets.Clear()
		Me.Items.Clear()

		For Each valueSet As ComparingNumbersValueSet In shuffledValueSets
			ValueSets.Add(valueSet)
		Next valueSet

		For Each shuffledExercise As Exercise In exercises
			Me.Items.Add(shuffledExercise)
		Next shuffledExercise

	End Sub

	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		' Properties are written first, then base content, then a ValueSets wrapper with one child
		' per value set, which is the layout ReadElement searches for.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each valueSet As ComparingNumbersValueSet In ValueSets
			writer = valueSet.WriteXml(writer)
		Next valueSet
		writer.WriteEndElement()

		writer.WriteEndElement()

		Return writer

	End Function

	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

		If writer Is Nothing Then Throw New ArgumentNullException("writer")

		writer.WriteStartElement("Options", "http://www.zallalor.com")

		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)

		writer.WriteEndElement()

		Return writer

	End Function

	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

		If iterator IsNot Nothing Then

			XmlUtilities.ReadProperties(iterator, Me, "General")

			MyBase.ReadElement(iterator)

			Dim temp As XPathNodeIterator
			' Finds the first ValueSets element below the current node; each child element's own
			' child elements are passed to ComparingNumbersValueSet.ReadXml.
			Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			iter.MoveNext()
			iter = iter.Current.SelectChildren(XPathNodeType.Element)

			If iter.Count > 0 Then
				While iter.MoveNext()
					Dim valueSet As New ComparingNumbersValueSet
					temp = iter.Current.SelectChildren(XPathNodeType.Element)
					valueSet.ReadXml(temp)
					ValueSets.Add(valueSet)
				End While
			End If
		End If

	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

		If iterator IsNot Nothing Then
			XmlUtilities.ReadProperties(iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End If

	End Sub

	''' <summary>
	''' After a successful edit, the answer bank entry at the exercise's index is replaced by the
	''' new solution; a failed edit or a non-exercise item returns False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Item) As Boolean

		If item IsNot Nothing Then
			If item.ItemType = ItemTypeEnumeration.Exercise Then
				Dim editedExercise As ComparingNumbersExercise = CType(item, ComparingNumbersExercise)

				If editedExercise.Edit = True Then
					AnswerBank.ChangeAnswerBank(editedExercise.ExerciseIndex, editedExercise.AcquireFormattedSolution)
					Return True
				Else
					Return Nothing
				End If
			End If
		End If

	End Function

	Public Overrides Function Clone() As Object

		Dim cn As ComparingNumbers

		cn = CType(MemberwiseClone(), ComparingNumbers)
		' Replaces the memberwise-copied reference with the result of ValueSets.Clone before
		' passing the copy to the Clone(Object) overload.
		cn._valueSets = CType(ValueSets.Clone(), TCollection(Of ComparingNumbersValueSet))
		cn = CType(Me.Clone(cn), ComparingNumbers)

		Return cn

	End Function

	#End Region

End Class
