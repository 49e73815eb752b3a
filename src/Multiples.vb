' Builds a multiples exercise set. It draws NumberOfExercises numbers between RangeLow and
' RangeHigh into ValueSets, has each value set compute its solution for NumberOfMultiples, wraps
' each value set in a MultiplesExercise in Items, and then lays those out. Generating, reopening
' and updating all follow the same order: data, solutions, exercises, structure, formatting.
' Shuffle reorders ValueSets and Items with a single index list so they stay paired by position.
' The settings appear in a property grid and are saved with the value sets as XML, and reading
' restores the value sets before SetupAfterOpen rebuilds the exercises from them.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Public Class Multiples
	Inherits DocData.ExerciseSet

#Region "Private Member Variables"

	''' <summary>
	''' Holds one value set per exercise, matched by position with Items after CreateExercises;
	''' Clone gives each copy its own collection.
	''' </summary>
	Private _valueSets As _
	  New TCollection(Of MultiplesValueSet)

#End Region

#Region "Private/Public Properties"

	Public ReadOnly Property ValueSets() _
		As TCollection(Of MultiplesValueSet)
		Get
			Return _valueSets
		End Get
	End Property

#End Region

#Region "Shared Properties"

	''' <summary>
	''' The defaults give a range of 1 to 99, and the grid validators limit both ends to 0 through
	''' 9999.
	''' </summary>
	Private _rangeHigh As Integer = 99

	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
	Public Property RangeHigh() As Integer
		Get
			Return _rangeHigh
		End Get
		Set(ByVal value As Integer)
			_rangeHigh = value
		End Set
	End Property
	Private _rangeLow As Integer = 1
	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
	Public Property RangeLow() As Integer
		Get
			Return _rangeLow
		End Get
		Set(ByVal value As Integer)
			_rangeLow = value
		End Set
	End Property

	Private _distribution As Enums.DistributionEnumeration = _
		 Enums.DistributionEnumeration.Balanced
	''' <summary>
	''' The displayed names list Normal before Balanced, and their count also sets the height of the
	''' radio button row in GetProperties.
	''' </summary>
	<Browsable(True)> _
	 <PropertyValueDisplayedAsAttribute( _
		new String() {"Normal", "Balanced"})> _
	Public Property Distribution() As Enums.DistributionEnumeration
		Get
			Return _distribution
		End Get
		Set(ByVal value As Enums.DistributionEnumeration)
			_distribution = value
		End Set
	End Property

#End Region

#Region "Multiples-Specific Properties"

	''' <summary>
	''' Defaults to 5 and is limited to 1 through 10 in the grid; SetSolutions copies it into every
	''' value set.
	''' </summary>
	Private _numberOfMultiples As Integer = 5
	<Browsable(True)> _
	<PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)> _
	Public Property NumberOfMultiples() As Integer
		Get
			Return _numberOfMultiples
		End Get
		Set(ByVal value As Integer)
			_numberOfMultiples = value
		End Set
	End Property

#End Region

#Region "Get Properties"

	''' <summary>
	''' Adds this set's rows between GetInitialProperties and GetFinalProperties, and tags each row
	''' with whether a change needs a document refresh, a full regeneration or only an update.
	''' </summary>
	Public Overrides Sub GetProperties( _
		 ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then Throw New _
			ArgumentNullException("propGrid")
		Dim propBase As PropertyEnumerator = Nothing
		Dim prop As PropertyEnumerator = Nothing
		propBase = Me.GetInitialProperties(propGrid)

		'Create answer line property.
		prop = propGrid.AppendProperty( _
			 propBase, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
		prop.Property.Feel = _
			 propGrid.GetRegisteredFeel("checkbox")
		CType(prop.Property.Value, _
			 PropertyValue).Look = _
			New PropertyCheckboxLook()
		prop.Property.Tag = _
			 Enums.PropertyTagEnumeration.DocumentRefresh
		prop.Property.Comment = _
			 "Determines whether an answer line is provided " & _
			"for each exercise."

		'Create number range property.
		Dim rangeLow As String = _
			 0.ToString("N0", CultureInfo.CurrentCulture)
		Dim rangeHigh As String = _
			 9999.ToString("N0", CultureInfo.CurrentCulture)
		Dim range As String = rangeLow & " to " & _
			 rangeHigh
		prop = propGrid.AppendProperty( _
			 propBase, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
		prop.Property.Comment = _
			"Sets the high end of the value range. Valid values: " & _
			range
		prop.Property.Tag = _
			 Enums.PropertyTagEnumeration.ExerciseSetGenerate

		'Create range low property.
		prop = propGrid.AppendProperty( _
		 propBase, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
		prop.Property.Comment = _
			"Sets the low end of the value range. Valid values: " & _
			range
		prop.Property.Tag = _
			 Enums.PropertyTagEnumeration.ExerciseSetGenerate

		'Create value distribution property.
		prop = propGrid.AppendProperty( _
			 propBase, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
		prop.Property.Feel = _
			 propGrid.GetRegisteredFeel("radiobutton")
		CType(prop.Property.Value, PropertyValue).Look = _
			New PropertyRadioButtonLook()
		' With the two displayed values, Normal and Balanced, the row is two lines tall so each
		' radio button gets a line of its own.
		prop.Property.HeightMultiplier = _
			prop.Property.Value.GetDisplayedValues.Length
		prop.Property.Comment = _
			"Determines whether numbers have a normal or " & _
			"balanced distribution of values across " & _
			"the selected range."
		prop.Property.Tag = _
			 Enums.PropertyTagEnumeration.ExerciseSetGenerate

		'Create number of Multiples combo box.
		prop = propGrid.AppendProperty( _
			 propBase, Enums.PropertyIdEnumeration.UpDownButton1, "Number of Multiples", Me,  _
			 "NumberOfMultiples", "")
		prop.Property.Feel = _
			 propGrid.GetRegisteredFeel("editupdown")
		' Changing only the count keeps the drawn numbers, since ExerciseSetUpdate reruns
		' SetSolutions without calling GenerateNewData.
		prop.Property.Tag = _
			 Enums.PropertyTagEnumeration.ExerciseSetUpdate
		prop.Property.Comment = _
			 "Determines the number of multiples " & _
			"to list for each number."

		Me.GetFinalProperties(propGrid)

	End Sub

#End Region

#Region "Constructor"

	Public Sub New()
		Me.ElementName = "Multiples"
		Me.Name = "Multiples"
		Me.Instructions.Text = "List the multiples " & _
			"for each number."

		' Turns on the answer bank that EditItem updates after an exercise is edited.
		Me.HasAnswerBank = True
	End Sub

#End Region

#Region "Generate"

	''' <summary>
	''' The order matters: solutions need the new value sets, exercises wrap the solved value sets,
	''' and the structure is built from those exercises before the base class runs.
	''' </summary>
	Public Overrides Sub ExerciseSetGenerate()
		Me.GenerateNewData()
		Me.SetSolutions()
		Me.CreateExercises()
		Me.CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' ReadElement has already filled ValueSets, so no new numbers are drawn here; solutions,
	''' exercises and layout are rebuilt from the saved values.
	''' </summary>
	Public Overrides Sub SetupAfterOpen( _
	  ByVal width As Integer)
		Me.SetSolutions()
		Me.CreateExercises()
		Me.CreateStructure()
		Me.RefreshStructure()
		MyBase.SetupAfterOpen(width)
	End Sub
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		Me.RefreshStructure()
	End Sub
	Public Overrides Sub ExerciseSetUpdate()
		Me.SetSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub

	Public Overrides Sub GenerateNewData()
		Dim start As Integer = Me.RangeLow
		Dim finish As Integer = Me.RangeHigh
		' The low end goes through CheckMinValue against the high end before the digit ranges are
		' built, and all three values feed every random draw below.
		start = Math.Utilities.CheckMinValue(start, finish)
		Dim ranges As _
		 TCollection(Of Math.DigitRange) = Math.Utilities.SetRanges(start, finish)
		Me.ValueSets.Clear()
		Dim attempts As Integer
		Dim value As Integer
		Dim duplicate As Boolean = False
		' Each exercise gets up to 1001 draws, and the first value that differs from every earlier
		' one is kept. If the draw at attempts = 1000 still repeats, it is kept anyway and
		' counted. For example, if only three distinct values can come out and five exercises are
		' asked for, the last two take repeated values and DuplicateCount ends at 2.
		Me.DuplicateCount = 0
		For j As Integer = 0 To Me.NumberOfExercises - 1
			attempts = 0
			Do
				value = MathResourceStudio.Math.Utilities.GetDistributedRandomInteger(start, finish, Me.Distribution, ranges)
				' For j = 0 this loop does not run and duplicate keeps its initial False, so the
				' first value is always accepted.
				For I As Integer = 0 To j - 1
					If value = Me.ValueSets(I).NumericValue Then
						duplicate = True
						Exit For
					Else
						duplicate = False
					End If
				Next
				If duplicate = False Then
					Dim items As New MultiplesValueSet
					items.NumericValue = value
					Me.ValueSets.Add(items)
					Exit Do
				Else
					If attempts = 1000 Then
						Dim items As New MultiplesValueSet()
						items.NumericValue = value
						Me.ValueSets.Add(items)
						Me.DuplicateCount += 1
					End If
				End If

				attempts += 1
			Loop Until attempts > 1000
		Next
		' The flag is only raised when at least one repeated value was kept.
		If Me.DuplicateCount > 0 Then
			Me.ShowDuplicates = True
		End If
	End Sub

	''' <summary>
	''' Copies the current count into each value set before it recalculates, so the solutions follow
	''' NumberOfMultiples.
	''' </summary>
	Private Sub SetSolutions()
		For Each item As MultiplesValueSet In Me.ValueSets
			item.NumberOfMultiples = Me.NumberOfMultiples
			item.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' ExerciseIndex equals the position in ValueSets and Items, and EditItem uses it to find the
	''' matching answer bank entry.
	''' </summary>
	Public Sub CreateExercises()
		Me.Items.Clear()
		For j As Integer = 0 To Me.ValueSets.Count - 1
			Dim item As New MultiplesExercise(Me.ValueSets(j))
			item.ExerciseIndex = j
			Me.Items.Add(item)
		Next
	End Sub

	Public Sub CreateStructure()
		For Each item As Exercise In Me.Items
			item.CreateStructure()
		Next
	End Sub
	Public Sub RefreshStructure()
		' The currency alignment factor is fetched once and given to every exercise, so all
		' exercises are aligned alike.
		Dim align As Integer = Me.AcquireCurrencyAlignmentFactor
		For Each item As MultiplesExercise In Me.Items
			item.CurrencyAlignmentFactor = align
			item.RefreshStructureFormat(Me.Appearance.MyFont, _
			  Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
			item.RefreshExerciseNumber(Me.Numbering.MyFont, _
			  Me.Numbering.MyColor)
		Next
		' Answer lines are sized and shown before CalculateDimensions, so each exercise measures
		' itself with its final answer line.
		Me.SetAnswerLines()
		For Each exercise As MultiplesExercise In Me.Items
			exercise.CalculateDimensions()
		Next
	End Sub

	''' <summary>
	''' Works in two passes: the first finds the widest answer label, the second gives every
	''' exercise that width, so all lines match. Labels of 40, 55 and 30 give each line a width of
	''' 55. With no items, nothing is set.
	''' </summary>
	Public Sub SetAnswerLines()
		Dim width As Integer
		Dim maxWidth As Integer
		Dim visible As Boolean = Me.AnswerLine
		For Each item As Exercise In Me.Items
			width = item.AcquireAnswerLabelWidth()
			If width > maxWidth Then maxWidth = width
		Next
		For Each item As Exercise In Me.Items
			item.AnswerLineWidth = maxWidth
			item.SetAnswerLineVisibility(visible)
		Next
	End Sub

#End Region

#Region "Math"
	Public Overrides Sub Shuffle()
		' A single index list from GetScrambledIntegers reorders both collections, so exercise j
		' still wraps value set j afterwards; for example, indexes 2, 0, 1 move the third pair to
		' the front.
		Dim list As TCollection(Of Integer) = Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		Dim array As New TCollection(Of MultiplesValueSet)
		Dim items As New Items.ItemCollection()
		For I As Integer = 0 To ValueSets.Count - 1
			array.Add(CType(Me.ValueSets(list(I)).Clone, MultiplesValueSet))
			items.Add(CType(Me.Items(list(I)).Clone, Items.Exercise))

		Next
		' The originals are cleared only after every clone exists, because the loop above reads
		' them by index.
		Me.ValueSets.Clear()
		Me.Items.Clear()
		For Each item As MultiplesValueSet In array
			Me.ValueSets.Add(CType(item.Clone(), MultiplesValueSet))
		Next
		For Each item As Items.Exercise In items
			Me.Items.Add(CType(item.Clone(), Items.Exercise))
		Next
	End Sub
#End Region

#Region "XML"

	''' <summary>
	''' Writes the general properties, then the base class content, then a ValueSets element holding
	''' each value set; ReadElement expects the same layout.
	''' </summary>
	Public Overrides Function WriteElement( _
	ByVal writer As Xml.XmlTextWriter) _
	As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement( _
		   Me.ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, _
			 "General")
		writer = MyBase.WriteElement(writer)
		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each item As MultiplesValueSet In Me.ValueSets
			writer = item.WriteXml(writer)
		Next
		writer.WriteEndElement()

		writer.WriteEndElement()
		Return writer
	End Function
	''' <summary>
	''' Saves settings only, without value sets, inside an Options element.
	''' </summary>
	Public Overrides Function WriteOptions( _
	   ByVal writer As Xml.XmlTextWriter) _
	  As Xml.XmlTextWriter
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		writer.WriteStartElement("Options", "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, _
			 "General")
		writer = MyBase.WriteOptions(writer)
		writer.WriteEndElement()
		Return writer
	End Function

	Public Overrides Sub ReadElement( _
		ByVal iterator As XPathNodeIterator)
		'Read any attributes and the base class's properties.
		If Not iterator Is Nothing Then
			XmlUtilities.ReadProperties( _
			   iterator, Me, "General")

			MyBase.ReadElement(iterator)

			Dim iterator2 As XPathNodeIterator
			' Moves to the first ValueSets descendant and reads each of its child elements as one
			' value set, passing that element's own children to ReadXml; value sets are appended
			' in file order.
			Dim iterator3 As XPathNodeIterator = iterator. _
			  Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
			iterator3.MoveNext()
			iterator3 = iterator3.Current.SelectChildren(XPathNodeType.Element)
			If iterator3.Count > 0 Then
				Do While (iterator3.MoveNext)
					Dim Valueset As New MultiplesValueSet
					iterator2 = iterator3.Current.SelectChildren(XPathNodeType.Element)
					Valueset.ReadXml(iterator2)
					Me.ValueSets.Add(Valueset)
				Loop
			End If
		End If
	End Sub
	Public Overrides Sub ReadOptions( _
		   ByVal iterator As XPathNodeIterator)
		If Not iterator Is Nothing Then
			XmlUtilities.ReadProperties( _
			   iterator, Me, "General")
			MyBase.ReadOptions(iterator)
		End If
	End Sub

#End Region

#Region "Item Editors"

	''' <summary>
	''' Returns True only when an exercise item is edited and confirmed, after which the answer bank
	''' entry at its ExerciseIndex gets the new formatted solution; Nothing, other item types or a
	''' cancelled edit return False.
	''' </summary>
	Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
		If Not item Is Nothing Then
			If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
				Dim editExercise As MultiplesExercise = CType(item, MultiplesExercise)
				If editExercise.Edit() Then
					Me.AnswerBank.ChangeAnswerBank(editExercise.ExerciseIndex, _
					   editExercise.AcquireFormattedSolution())
					Return True
				End If
			End If
		End If
		Return False
	End Function

#End Region

#Region "Duplicate"

	Public Overrides Function Clone() As Object
		' MemberwiseClone leaves the copy sharing _valueSets, so the collection is replaced with
		' its own clone before the base class finishes the copy.
		Dim copy As Multiples = DirectCast( _
		   Me.MemberwiseClone(), Multiples)
		copy._valueSets = CType( _
			 Me.ValueSets.Clone, MyCollections.TCollection(Of MultiplesValueSet))
		copy = CType(MyBase.Clone(copy), Multiples)
		Return copy
	End Function

#End Region

End Class
