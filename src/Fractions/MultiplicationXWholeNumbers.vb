' Generates, stores and lays out a set of exercises that multiply a proper fraction by a whole
' number. GenerateNewData fills ValueSets with random operand pairs, UpdateValueSets has each pair
' compute its product, CreateExercises wraps each value set in an exercise at the same index, and
' CreateStructure and RefreshStructure build and format those exercises. ValueSets and Items are
' kept parallel by position, which Shuffle preserves and EditItem relies on when it updates the
' answer bank. Settings are shown in a property grid and saved to XML together with the value
' sets, so an opened document rebuilds its exercises from the stored pairs instead of drawing new
' ones.
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math.Utilities

Namespace Fractions
'+---------------------------------------------------------------------+
'| Multiplication X Whole Numbers                         Class Member |
'+---------------------------------------------------------------------+
Public Class MultiplicationXWholeNumbers
Inherits DocData.ExerciseSet

#Region "Variables and Properties"

	'Value Sets
	Private _valueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
	Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationXWholeNumbersValueSet)
		Get
			Return Me._valueSets
		End Get
	End Property

	'Task
	Private _task As MultiplicationTaskEnumeration = MultiplicationTaskEnumeration.FractionsOfWholeNumbers
	''' <summary>
	''' The three labels are the radio-button captions, and GetProperties sizes the row by their
	''' count.
	''' </summary>
	<Browsable(True), PropertyValueDisplayedAs(New String() {"Fractions of Whole Numbers", "Whole Numbers by Fractions", "Mixed"})> _
	Public Property Task() As MultiplicationTaskEnumeration
		Get
			Return Me._task
		End Get
		Set(ByVal value As MultiplicationTaskEnumeration)
			Me._task = value
		End Set
	End Property

	'Denominators
	Private _denominators As String = "3|4|5|6|8"
	''' <summary>
	''' Pipe-separated list of candidate denominators; GenerateNewData passes it with 200 to
	''' GetRandomIntegerArray to build the pool it draws denominators from.
	''' </summary>
	<Browsable(True), Editor(GetType(EditorDenominators), GetType(UITypeEditor)), TypeConverter(GetType(ConverterGeneric))> _
	Public Property Denominators() As String
		Get
			Return Me._denominators
		End Get
		Set(ByVal value As String)
			Me._denominators = value
		End Set
	End Property

	'Range
	Private _rangeHigh As Integer = 9
    ''' <summary>
    ''' The grid validator keeps both range ends between 1 and 99999, the same bounds GetProperties
    ''' quotes in the property comments.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {1, 99999})> _
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set(ByVal value As Integer)
			Me._rangeHigh = value
		End Set
	End Property

	Private _rangeLow As Integer = 1
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {1, 99999})> _
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set(ByVal value As Integer)
			Me._rangeLow = value
		End Set
	End Property

	'No Remainders
	Private _noRemainders As Boolean
	<Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
	Public Property NoRemainders() As Boolean
		Get
			Return Me._noRemainders
		End Get
		Set(ByVal value As Boolean)
			Me._noRemainders = value
		End Set
	End Property

#End Region

	''' <summary>
	''' Appends each setting under the category returned by GetInitialProperties; the settings that
	''' shape the operands carry the ExerciseSetGenerate tag, while Answer Lines carries
	''' DocumentRefresh.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		'Initialize
		Dim cat As PropertyEnumerator = Nothing
		Dim prop As PropertyEnumerator = Nothing

		'Initial Properties
		cat = Me.GetInitialProperties(propGrid)

		'Answer Lines
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		prop.Property.Value.Look = New PropertyCheckboxLook()
		prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

		'Task
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		prop.Property.Value.Look = New PropertyRadioButtonLook()
		' Gives the radio-button row one line of height for each displayed value, three for the
		' Task labels.
		prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues().Length
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Sets the task for this activity."

		'Denominators
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Sets the possible denominator values."

		'Range
		Dim whole As String = 1I.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		' The bounds are formatted in the current culture, so an English culture shows "1 to
		' 99,999".
		Dim rangeString As String = whole & " to " & 99999I.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.General, "Whole Number High", Me, "RangeHigh", "")
		prop.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.General, "Whole Number Low", Me, "RangeLow", "")
		prop.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		'No Remainders
		prop = propGrid.AppendProperty(cat, PropertyIdEnumeration.CheckBox, "No Remainders", Me, "NoRemainders", "")
		prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		prop.Property.Value.Look = New PropertyCheckboxLook()
		prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		prop.Property.Comment = "Ensures no fractional remainders in answers."

		'Final Properties
		Me.GetFinalProperties(propGrid)
	End Sub

#Region "Creaternd Parts"
	''' <summary>
	''' ElementName becomes the XML element name that WriteElement writes.
	''' </summary>
	Public Sub New()
		Me.ElementName = "Fractions.MultiplicationXWholeNumbers"
		Me.Name = "Multiplication with Whole Numbers"
		Me.Instructions.Text = "Multiply."
		Me.HasAnswerBank = True
	End Sub
#End Region

#Region "ExerciseSet Generate Destructive Record Session"

	''' <summary>
	''' Order matters: new pairs are drawn, each computes its solution, then exercises are created
	''' from them and their structures built, and only then does the base class finish.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.UpdateValueSets()
        Me.CreateExercises()
        Me.CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

#End Region

#Region "ExerciseSet Update"

	''' <summary>
	''' Recomputes the solutions of the existing pairs without drawing new ones.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		Me.UpdateValueSets()
		MyBase.ExerciseSetUpdate()
	End Sub

#End Region

#Region "ExerciseSet Refresh Destructive Structure Session"

	''' <summary>
	''' After a document is opened the value sets come from XML, so exercises are rebuilt from them
	''' instead of being generated anew, then formatted.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		Me.RefreshStructure()
	End Sub

#End Region

#Region "Create Fractions and not include duplicates within a set"

	''' <summary>
	''' The Random is seeded from the clock's ticks reduced modulo Int32.MaxValue, so CInt cannot
	''' overflow.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		'Create Randomization Variables
		Dim randy2 As New Random(CInt(DateTime.Now.Ticks Mod 2147483647))
        Dim denominatorPool() As Integer = GetRandomIntegerArray(Me.Denominators, 200)
		Dim denominator1 As Integer
		Dim numerator1 As Integer
		Dim integer1 As Integer
		Dim numerator2 As Integer
		Dim denominator2 As Integer
		Dim integer2 As Integer
		Dim duplicate As Boolean

		'Create Fractions
		Dim fraction1 As Fraction
		Dim fraction2 As Fraction
		'Range
		Dim exerciseTask As Integer
		Dim low As Integer = Me.RangeLow
		Dim high As Integer = Me.RangeHigh
		low = CheckMinValue(low, high)
		'Value Set
		Dim valueSet As MultiplicationXWholeNumbersValueSet

        'Prepare for first set
		Me.ValueSets.Clear()
		' DuplicateCount tallies exercises that were accepted even though they repeat an earlier
		' pair.
		Me.DuplicateCount = 0
		Dim startIndex As Integer = 0

        'Generate Exercise Set
		For j As Integer = startIndex To Me.NumberOfExercises - 1

			'Generations limit
			Dim cycle As Integer = 0

			'Generate values until duplication wanes
			Do
				'Task
				Select Case Me.Task
					Case MultiplicationTaskEnumeration.FractionsOfWholeNumbers
						exerciseTask = MultiplicationTaskEnumeration.FractionsOfWholeNumbers
					Case MultiplicationTaskEnumeration.WholeNumbersXFractions
						exerciseTask = MultiplicationTaskEnumeration.WholeNumbersXFractions
					Case MultiplicationTaskEnumeration.Mixed
						' Mixed draws 0 or 1 for each exercise and compares that number with the
						' enum values used below.
						exerciseTask = randy2.Next(2)
				End Select
				'Denominator
				denominator1 = denominatorPool(GetRandomCounter200())
                'Numerator
                numerator1 = randy2.Next(1, denominator1)
                'Integers
                integer1 = 0
                'Fraction 1
                fraction1 = New Fraction(numerator1, denominator1, integer1)

                'Denominator
                denominator2 = 0
                'Numerator
                numerator2 = 0
				'Integers
				If Me.NoRemainders Then
					' The whole number is raised to at least the denominator and then rounded down
					' to a multiple of it, so the product is whole: with denominator 4, a draw of
					' 9 becomes 8 and a draw of 2 becomes 4, which can exceed RangeHigh when
					' RangeHigh is below the denominator.
					integer2 = randy2.Next(low, high + 1)
					'Get rid of 0
					If integer2 < denominator1 Then
						'Closest multiple.
						integer2 = denominator1
					End If
					'Force no fraction answer
					integer2 = (integer2 \ denominator1) * denominator1
				Else
					' The upper bound of Next is exclusive, so high + 1 lets RangeHigh itself be
					' drawn.
					integer2 = randy2.Next(low, high + 1)
				End If
				'Fraction 2
				fraction2 = New Fraction(numerator2, denominator2, integer2)

                'Check for duplicates
				For k As Integer = 0 To j - 1
					' fraction1 is always proper, with its numerator drawn from 1 to denominator1
					' - 1, and fraction2 is a whole number built with numerator and denominator 0.
					' The candidate is compared in the order it will be stored, whole number first
					' unless the task is FractionsOfWholeNumbers, so it counts as a duplicate only
					' when it matches an earlier set operand for operand.
					If (exerciseTask = MultiplicationTaskEnumeration.FractionsOfWholeNumbers AndAlso fraction1 = Me.ValueSets.Item(k).Fraction1 AndAlso fraction2 = Me.ValueSets.Item(k).Fraction2) _
					OrElse (exerciseTask <> MultiplicationTaskEnumeration.FractionsOfWholeNumbers AndAlso fraction2 = Me.ValueSets.Item(k).Fraction1 AndAlso fraction1 = Me.ValueSets.Item(k).Fraction2) Then
						'Duplicate Found
						duplicate = True
						'Do not need to go further in loop
						Exit For
					Else
						duplicate = False
					End If
				Next

				' A unique pair is stored, with the operands swapped so the whole number comes
				' first for tasks other than FractionsOfWholeNumbers, and the Do loop ends at
				' once.
				If Not duplicate Then
					valueSet = New MultiplicationXWholeNumbersValueSet()
					If exerciseTask = MultiplicationTaskEnumeration.FractionsOfWholeNumbers Then
						valueSet.Fraction1 = fraction1
						valueSet.Fraction2 = fraction2
					Else
						valueSet.Fraction1 = fraction2
						valueSet.Fraction2 = fraction1
					End If
					valueSet.Task = exerciseTask
					Me.ValueSets.Add(valueSet)
					Exit Do
				Else
					' cycle counts rejected attempts: after 1000 duplicates the next duplicate is
					' stored anyway and counted, and the increment to 1001 ends the loop, so every
					' index receives exactly one value set.
					If cycle = 1000 Then
						valueSet = New MultiplicationXWholeNumbersValueSet
						If exerciseTask = MultiplicationTaskEnumeration.FractionsOfWholeNumbers Then
							valueSet.Fraction1 = fraction1
							valueSet.Fraction2 = fraction2
						Else
							valueSet.Fraction1 = fraction2
							valueSet.Fraction2 = fraction1
						End If
						valueSet.Task = exerciseTask
						Me.ValueSets.Add(valueSet)
						Me.DuplicateCount += 1
					End If
					cycle += 1
				End If
			Loop While cycle <= 1000
		Next
		' Set only when at least one repeat was forced into the set.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If
	End Sub

#End Region

#Region "Update Value Sets"

	''' <summary>
	''' Each value set computes and stores its own solution, and the collection order stays the
	''' same.
	''' </summary>
	Private Sub UpdateValueSets()
		For Each valueSet As MultiplicationXWholeNumbersValueSet In Me.ValueSets
			valueSet.CalculateSolution()
		Next
	End Sub

#End Region

#Region "Create Exercises"

	''' <summary>
	''' ExerciseIndex records each exercise's position in ValueSets, which EditItem later uses to
	''' update the matching answer bank entry.
	''' </summary>
	Public Sub CreateExercises()
		Me.Items.Clear()
		For i As Integer = 0 To Me.ValueSets.Count - 1
			Dim exercise As New MultiplicationXWholeNumbersExercise(Me.ValueSets(i))
			exercise.ExerciseIndex = i
			Me.Items.Add(exercise)
		Next
    End Sub

    Private Sub CreateStructure()
        Dim exercise As Exercise
        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            exercise.CreateStructure()
        Next
    End Sub

#End Region


#Region "Refresh Structure"

	Private Sub RefreshStructure()
        Dim defaultFont As Font = Me.Appearance.MyFont
        ' The key font is 70 percent of the default size, so 12 pt becomes 8.4 pt; it is disposed
        ' at the end, after every exercise has been formatted with it.
        Dim keyFont As Font = New Font(defaultFont.FontFamily, CSng(defaultFont.Size * 0.7), defaultFont.Style)
		Dim exercise As MultiplicationXWholeNumbersExercise
		For Each item As Item In Me.Items
			exercise = CType(item, MultiplicationXWholeNumbersExercise)
            exercise.RefreshStructureFormat(defaultFont, keyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next
        ' Answer lines are set between formatting and CalculateDimensions, so dimensions are
        ' calculated after line width and visibility are assigned.
        Me.SetAnswerLines()
		For Each item As Item In Me.Items
			exercise = CType(item, MultiplicationXWholeNumbersExercise)
			exercise.CalculateDimensions()
		Next
        keyFont.Dispose()
    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest answer label across all exercises, and the second
    ''' gives every exercise that width and the AnswerLine visibility so all lines match in length;
    ''' with no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        'Vars
        Dim width As Integer
        Dim exercise As Exercise
        Dim hasAnswerLines As Boolean = Me.AnswerLine
        Dim maxWidth As Integer
        'Acquire the max width of all exercise Answer Labels.
        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            width = exercise.AcquireAnswerLabelWidth()
            If width > maxWidth Then maxWidth = width
        Next
        'Set the width for all Exercises of the largest value
        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineVisibility(hasAnswerLines)
        Next
    End Sub

#End Region

#Region "Shuffle"

	Public Overrides Sub Shuffle()
		Dim shuffledVS As New TCollection(Of MultiplicationXWholeNumbersValueSet)
		Dim shuffledItems As New ItemCollection()
		' One scrambled index list drives both collections, so each value set keeps the same
		' position as its exercise.
		Dim rand As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)

		'Store
		For i As Integer = 0 To Me.ValueSets.Count - 1
			shuffledVS.Add(CType(Me.ValueSets.Item(rand(i)).Clone(), MultiplicationXWholeNumbersValueSet))
			shuffledItems.Add(CType(Me.Items.Item(rand(i)).Clone(), Exercise))
		Next

		'Clear
		Me.ValueSets.Clear()
		Me.Items.Clear()

		'Copy
		For Each valueSet As MultiplicationXWholeNumbersValueSet In shuffledVS
			' Both collections are refilled from further clones of the shuffled copies.
			Me.ValueSets.Add(CType(valueSet.Clone, MultiplicationXWholeNumbersValueSet))
		Next
		For Each Exercise As Exercise In shuffledItems
			Me.Items.Add(CType(Exercise.Clone(), Exercise))
		Next
	End Sub

#End Region

#Region "Xml"

	''' <summary>
	''' Writes the element named by ElementName: the General-category properties, then the base
	''' members, then a ValueSets element holding each value set in collection order.
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If
		'Write Start Element (Element Name) (Namespace)
		writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
		'Write Properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'Write Members
		'Base
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		'Write Each Value Set
		For Each valueSet As MultiplicationXWholeNumbersValueSet In Me.ValueSets
			writer = valueSet.WriteXml(writer)
		Next
		writer.WriteEndElement()
		'Write End Element
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If
		'Write Start Element (Element Name) (Namespace)
		writer.WriteStartElement("Options", "http://www.zallalor.com")
		'Write Properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		'Write Members
		'Base
		writer = MyBase.WriteOptions(writer)
		'Write End Element
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If Not iterator Is Nothing Then
			'Read Properties
			XmlUtilities.ReadProperties(iterator, Me, "General")
			'Read Members
			'Base
			MyBase.ReadElement(iterator)
			Dim iterator1 As XPathNodeIterator 'For Value Sets
			Dim iterator2 As XPathNodeIterator 'For each Value Set
			' Takes the first ValueSets descendant; each of its child elements is one value set,
			' whose own children are handed to the new value set to read. Sets are appended,
			' because the collection is not cleared first.
			iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			iterator1.MoveNext()
			'Retrieve Collection
			iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
			If iterator2.Count > 0 Then
				'Create new MultiplicationXWholeNumbersValueSet
				While iterator2.MoveNext()
					Dim valueSet As New MultiplicationXWholeNumbersValueSet()
					iterator1 = iterator2.Current.SelectChildren(XPathNodeType.Element)
					valueSet.ReadXml(iterator1)
					Me.ValueSets.Add(valueSet)
				End While
			End If
		End If
	End Sub

	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If Not iterator Is Nothing Then
			'Read Properties
			XmlUtilities.ReadProperties(iterator, Me, "General")
			'Read Members
			'Base
			MyBase.ReadOptions(iterator)
		End If
	End Sub

#End Region

#Region "Edit Item"

	Public Overrides Function EditItem(ByVal item As Item) As Boolean
		Dim edited As Boolean
		' Returns True only when the item is an exercise and its Edit reports success, in which
		' case the answer bank entry at its ExerciseIndex takes the new formatted solution;
		' otherwise it returns False.
		If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
			'Cast item
			Dim exercise As MultiplicationXWholeNumbersExercise = CType(item, MultiplicationXWholeNumbersExercise)
			'Successful Edit
			If exercise.Edit() Then
				'Change in AnswerBank
				Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
				'Return
				Return True
			End If
		End If
		Return edited
	End Function

#End Region

#Region "Clone"

	''' <summary>
	''' After the shallow copy, the value sets collection is cloned so the copy does not share it,
	''' then the copy is passed to the Clone overload that takes it, and that result is returned.
	''' </summary>
	Public Overrides Function Clone() As Object
		'Create a shallow copy.
		Dim clonedMultiplicationXWholeNumbers As MultiplicationXWholeNumbers = CType(Me.MemberwiseClone, MultiplicationXWholeNumbers)
		'Must create a deep copy of reference type members
		'ValueSets
		clonedMultiplicationXWholeNumbers._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of MultiplicationXWholeNumbersValueSet))
		'Base
        clonedMultiplicationXWholeNumbers = CType(Me.Clone(clonedMultiplicationXWholeNumbers), MultiplicationXWholeNumbers)
        Return clonedMultiplicationXWholeNumbers
    End Function

#End Region

End Class
'+========================================================+
'| End Class :: MultiplicationXWholeNumbers               |
'+========================================================+
End Namespace
