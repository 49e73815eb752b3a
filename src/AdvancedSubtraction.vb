' Builds subtraction exercises from two numbers per group, where index 0 is the minuend and index
' 1 the subtrahend. GenerateNewData creates one two-number group per exercise and draws values
' from the configured ranges, retrying to avoid negative differences and duplicates. SetRounding
' copies GeneratedValue into ModifiedValue, rounded or not, and the horizontal non-negative branch
' of SetDecimalPlaces reads ModifiedValue, so it depends on SetRounding having run first.
' CreateExercises wraps each group in an exercise whose index links it to the answer bank.
' Settings are saved and loaded through XmlUtilities under the General, Minuend and Subtrahend
' sections, and ReadElement rebuilds the groups from the saved Exercises element.
Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters

''' <summary>
''' Subtraction with larger numbers.
''' </summary>
Public Class AdvancedSubtraction
	Inherits AdvancedOperations

#Region "Properties"

	''' <summary>
	''' Supplies the minuend's RangeLow, RangeHigh, Distribution and Round settings used during
	''' generation and rounding.
	''' </summary>
	Private _minuend As New MinuendProperties
	Public Property Minuend() As MinuendProperties
		Get
			Return _minuend
		End Get
		Set(ByVal Value As MinuendProperties)
			_minuend = Value
		End Set
	End Property

	''' <summary>
	''' Supplies the same range, distribution and rounding settings for the subtrahend.
	''' </summary>
	Private _subtrahend As New SubtrahendProperties
	Public Property Subtrahend() As SubtrahendProperties
		Get
			Return _subtrahend
		End Get
		Set(ByVal Value As SubtrahendProperties)
			_subtrahend = Value
		End Set
	End Property

	''' <summary>
	''' Kept as text and parsed by Utilities.GetDecimalPlaces in SetDecimalPlaces; it has no effect
	''' while Currency is set, because that forces two places.
	''' </summary>
	Private _decimals As String = 0
	<ComponentModel.TypeConverter(GetType(ConverterGeneric))> _
	<ComponentModel.Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
	<ComponentModel.Browsable(True)> _
	Public Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(ByVal Value As String)
			_decimals = Value
		End Set
	End Property

	''' <summary>
	''' When set, both numbers get two decimal places and currency formatting, and the Decimals
	''' entry is disabled in the grid.
	''' </summary>
	Private _currency As Boolean
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	<ComponentModel.Browsable(True)> _
	Public Property Currency() As Boolean
		Get
			Return _currency
		End Get
		Set(ByVal Value As Boolean)
			_currency = Value
		End Set
	End Property

	''' <summary>
	''' When false, generation raises the minuend's low bound and retries draws, and horizontal
	''' decimal placement keeps the scaled subtrahend from exceeding the scaled minuend.
	''' </summary>
	Private _allowNegativeDifferences As Boolean
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	<ComponentModel.Browsable(True)> _
	Public Property AllowNegativeDifferences() As Boolean
		Get
			Return _allowNegativeDifferences
		End Get
		Set(ByVal Value As Boolean)
			_allowNegativeDifferences = Value
		End Set
	End Property

	''' <summary>
	''' Currency and Decimals are tagged ExerciseSetUpdate, while Allow Negative Differences is
	''' tagged ExerciseSetGenerate because it changes how values are drawn, not only how they are
	''' shown.
	''' </summary>
	Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
		If propGrid Is Nothing Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim propEnum, entry As VisualHint.SmartPropertyGrid.PropertyEnumerator

		'Secondary properties
		propEnum = GetSecondaryProperties(propGrid)
		entry = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
		entry.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		entry.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		entry.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
		entry.Property.Comment =
		  "Determines whether exercises are formatted as currency."
		entry = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
		entry.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
		entry.Property.Comment =
		  "Sets the number of decimal places in each number."
		' SetDecimalPlaces ignores Decimals in currency mode, so the entry is disabled; this
		' reflects Currency only at the moment the grid is built.
		If Currency = True Then
			propGrid.EnableProperty(entry, False)
		End If

		'Additional properties
		entry = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.CheckBox, "Allow Negative Differences", Me, "AllowNegativeDifferences", "")
		entry.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		entry.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		entry.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
		entry.Property.Comment =
		  "Determines whether negative differences are allowed. " & _
		  "If unchecked and the selected number ranges do not " & _
		  "support non-negative solutions, the range for the minuend " & _
		  "will be adjusted to prevent negative differences."

		' The minuend and subtrahend sub-sections are appended under the same secondary-properties
		' enumerator.
		Minuend.GetProperties(propGrid, propEnum, "Minuend")

		Subtrahend.GetProperties(propGrid, propEnum, "Subtrahend")

		GetFinalProperties(propGrid)
	End Sub

#End Region

	''' <summary>
	''' Creates a new instance of this class.
	''' </summary>
	Public Sub New()
		' Used as the XML element name in WriteElement.
		ElementName = "AdvancedSubtraction"
		Name = "Advanced Subtraction"
		Instructions.Text = My.Resources.InstructionsSubtraction
		HasAnswerBank = True
	End Sub

	#Region "Methods"

	''' <summary>
	''' Generates new exercises.
	''' </summary>
	Public Overrides Sub GenerateNewData()
		' Discards earlier groups; every group added here has exactly two numbers, and later
		' methods index them as 0 and 1.
		NumberSet.Groups.Clear()

		'Add new number group for each exercise
		For i As Integer = 0 To NumberOfExercises - 1
			Dim gp As New NumberGroup

			'Add two numbers to each group
			Dim n As New Number
			gp.Numbers.Add(n)
			n = New Number
			gp.Numbers.Add(n)

			NumberSet.Groups.Add(gp)
		Next

		'Add number pairs
		GenerateNumberPairs()
	End Sub

	Private Sub GenerateNumberPairs()
		' range1 and range3 are the minuend's low and high bounds, and range2 and range4 are the
		' subtrahend's.
		Dim range1 As Int64 = Minuend.RangeLow
		Dim range2 As Int64 = Subtrahend.RangeLow
		Dim range3 As Int64 = Minuend.RangeHigh
		Dim range4 As Int64 = Subtrahend.RangeHigh
		Dim dist1 As DistributionEnumeration = Minuend.Distribution
		Dim dist2 As DistributionEnumeration = Subtrahend.Distribution
		' Reset for each generation and incremented once for each group whose duplicate retries
		' run out.
		DuplicateCount = 0

		'Check values
		range1 = NumberSet.CheckMinValue(range1, range3)
		range2 = NumberSet.CheckMinValue(range2, range4)

		'No negatives?
		If AllowNegativeDifferences = False Then
			' Raising the minuend's low bound to the subtrahend's makes a non-negative pair
			' possible. For example, minuend 10–20 with subtrahend 30–90 becomes range1 = 30, then
			' range3 = 30, so the minuend is fixed at 30.
			If range1 < range2 Then
				range1 = range2

				'Adjust range 3 if necessary
				If range3 < range1 Then
					range3 = range1
				End If
			End If
		End If

		' Digit ranges are built after the adjustment so they match the bounds actually drawn
		' from.
		Dim ranges1 As TCollection(Of DigitRange) = Utilities.SetRanges(range1, range3)
		Dim ranges2 As TCollection(Of DigitRange) = Utilities.SetRanges(range2, range4)
		' The current group's position, passed to CheckForDuplicates and advanced once per group.
		Dim _counter As Int32

		For Each gp As NumberGroup In NumberSet.Groups
			Dim n1 As Number = gp.Numbers(0)
			Dim n2 As Number = gp.Numbers(1)
			Dim counter1 As Int32 = 0

			' Allows up to 1001 attempts (counter1 from 0 to 1000), exiting as soon as
			' CheckForDuplicates returns False.
			Do 'To avoid duplicates
				'No negatives?
				If AllowNegativeDifferences = False Then
					Dim i As Int32 = 0

					' Up to 101 draws are made; any pair with a non-negative difference ends the
					' loop at once.
					Do
						n1.GeneratedValue = Utilities.GetRandomLong(range1, range3, dist1, ranges1)
						n2.GeneratedValue = Utilities.GetRandomLong(range2, range4, dist2, ranges2)

						'Limit the number of times through this loop
						'to avoid an infinite loop.
						If n1.GeneratedValue - n2.GeneratedValue >= 0 Then Exit Do

						' On draw 100, if the pair is still negative, the minuend is set equal to
						' the subtrahend for a difference of zero, even when that value lies
						' outside the minuend range; i then reaches 101 and the loop ends.
						If i = 100 Then n1.GeneratedValue = n2.GeneratedValue

						i += 1
					Loop Until i > 100
				Else
					n1.GeneratedValue = Utilities.GetRandomLong(range1, range3, dist1, ranges1)
					n2.GeneratedValue = Utilities.GetRandomLong(range2, range4, dist2, ranges2)
				End If

				'Keep track of duplicates
				If NumberSet.CheckForDuplicates(_counter, gp) = False Then Exit Do
				' On the last attempt a still-duplicate pair is counted, and because counter1 then
				' exceeds 1000, that pair is kept.
				If counter1 = 1000 Then DuplicateCount += 1

				counter1 += 1
			Loop Until counter1 > 1000

			_counter += 1
		Next

		' Only ever set to True here and never cleared.
		If DuplicateCount > 0 Then ShowDuplicates = True
	End Sub

	''' <summary>
	''' Creates the exercises from the current number set.
	''' </summary>
	Public Overrides Sub CreateExercises()
		' Each exercise's ExerciseIndex equals its group's position, which EditItem uses to update
		' the matching answer bank entry.
		Items.Clear()

		For counter As Int32 = 0 To NumberSet.Groups.Count - 1
			Dim _newexercise As New AdvancedSubtractionExercise(NumberSet.Groups(counter))
			_newexercise.CalculateSolution()
			_newexercise.ExerciseIndex = counter
			Items.Add(_newexercise)
		Next
	End Sub

	''' <summary>
	''' Sets the decimal places of each number.
	''' </summary>
	Public Overrides Sub SetDecimalPlaces()
		' Each element is read through Utilities.GetDecimalCounter, both per group and for each
		' subtrahend retry.
		Dim dec As Int32() = Utilities.GetDecimalPlaces(Decimals, 100)
		Dim counter As Int32

		'Currency?
		If Currency = True Then
			For Each gp As NumberGroup In NumberSet.Groups
				For Each n As Number In gp.Numbers
					' Currency mode ignores both orientation and Decimals.
					n.DecimalPlaces = 2
				Next
			Next

		ElseIf Orientation = OrientationEnumeration.Vertical Then
			'Vertical orientation
			For Each gp As NumberGroup In NumberSet.Groups
				' One drawn value is shared by both numbers, so vertical groups always have
				' matching decimal places.
				gp.VerticalOrientation = True

				'Get decimal places for number 1 and number 2
				Dim t As Int32 = dec(Utilities.GetDecimalCounter)

				For Each n As Number In gp.Numbers
					n.DecimalPlaces = t
				Next
			Next

		Else
			'Horizontal orientation
			For Each gp As NumberGroup In NumberSet.Groups
				gp.VerticalOrientation = False

				'Get decimal places for number 1
				gp.Numbers(0).DecimalPlaces = dec(Utilities.GetDecimalCounter)

				'Get decimal places for number 2
				If AllowNegativeDifferences = False Then
					'To prevent negatives
					Dim _div As Decimal = CDec(System.Math.Pow(0.1, gp.Numbers(0).DecimalPlaces))
					' Scaling multiplies by 0.1 raised to the decimal places; for example, 1234 at
					' 2 places gives 12.34. A subtrahend of 567 at 1 place (56.7) would be
					' rejected, while 2 places (5.67) is accepted. After 50 draws the last value
					' stays even if it is larger.
					Dim scaledMinuend As Decimal = gp.Numbers(0).ModifiedValue * _div
					counter = 0
					Dim scaledSubtrahend As Decimal

					Do
						gp.Numbers(1).DecimalPlaces = dec(Utilities.GetDecimalCounter)
						_div = CDec(System.Math.Pow(0.1, gp.Numbers(1).DecimalPlaces))
						scaledSubtrahend = gp.Numbers(1).ModifiedValue * _div
						counter += 1
						'Avoids infinite loop
						If counter = 50 Then Exit Do
					Loop Until scaledSubtrahend <= scaledMinuend
				Else
					gp.Numbers(1).DecimalPlaces = dec(Utilities.GetDecimalCounter)
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Sets the value to the highest possible value if rounding is
	''' enabled.
	''' </summary>
	Public Overrides Sub SetRounding()
		' ModifiedValue is always rebuilt from GeneratedValue, so calling this again does not
		' compound rounding.
		For Each gp As NumberGroup In NumberSet.Groups
			'Number 1
			If Minuend.Round = True Then
				gp.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(gp.Numbers(0).GeneratedValue)
				gp.Numbers(0).Rounded = True
			Else
				gp.Numbers(0).ModifiedValue = gp.Numbers(0).GeneratedValue
				gp.Numbers(0).Rounded = False
			End If
			'Number 2
			If Subtrahend.Round = True Then
				gp.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(gp.Numbers(1).GeneratedValue)
				gp.Numbers(1).Rounded = True
			Else
				gp.Numbers(1).ModifiedValue = gp.Numbers(1).GeneratedValue
				gp.Numbers(1).Rounded = False
			End If
		Next
	End Sub

	''' <summary>
	''' Sets the way the numbers will appear (with or without a decimal
	''' separator or currency symbol).
	''' </summary>
	Public Overrides Sub SetFormatting()
		' DecimalPadding is always on; in currency mode with vertical orientation only the minuend
		' is marked as currency.
		For Each gp As NumberGroup In NumberSet.Groups
			If Currency = False Then
				'Number 1
				gp.Numbers(0).DecimalPadding = True
				gp.Numbers(0).Currency = False
				gp.Numbers(0).SetDecimalFormatting()
				'Number 2
				gp.Numbers(1).DecimalPadding = True
				gp.Numbers(1).Currency = False
				gp.Numbers(1).SetDecimalFormatting()
			Else
				'Number 1
				gp.Numbers(0).DecimalPadding = True
				gp.Numbers(0).Currency = True
				gp.Numbers(0).SetDecimalFormatting()
				'Number 2
				If Orientation = OrientationEnumeration.Vertical Then
					gp.Numbers(1).DecimalPadding = True
					gp.Numbers(1).Currency = False
					gp.Numbers(1).SetDecimalFormatting()
				Else
					gp.Numbers(1).DecimalPadding = True
					gp.Numbers(1).Currency = True
					gp.Numbers(1).SetDecimalFormatting()
				End If
			End If
		Next
	End Sub

#Region "Read/Write"

	''' <summary>
	''' Writes the element (Exercises).
	''' </summary>
	Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		' ReadElement searches for Exercises in this same namespace.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")

		'Write properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		' Section names match those that ReadElement and ReadOptions pass to ReadProperties.
		XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

		'Write main class
		writer = MyBase.WriteElement(writer)

		'Write exercises
		writer.WriteStartElement("Exercises", "http://www.zallalor.com")
		' Items are cast to AdvancedSubtractionExercise, and each writes its own XML inside
		' Exercises.
		For Each _ex As AdvancedSubtractionExercise In Items
			writer = _ex.WriteXml(writer)
		Next

		' The first call closes Exercises and the second closes the class element.
		writer.WriteEndElement()
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Writes the options for the element.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		If writer Is Nothing Then
			Throw New ArgumentNullException("writer")
		End If

		' Writes the same settings as WriteElement, but with no exercises, wrapped in Options.
		writer.WriteStartElement("Options", "http://www.zallalor.com")

		'Write properties
		writer = XmlUtilities.WriteProperties(writer, Me, "General")

		XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
		XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

		writer = MyBase.WriteOptions(writer)

		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Reads element information using XPathIterator and sets the
	''' property values.
	''' </summary>
	Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing = False Then
			'Read properties
			XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
			XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
			XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

			'Read main
			MyBase.ReadElement(iterator)

			'Read exercises
			Dim children As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

			'Do for each group
			children.MoveNext()
			' Each child element of the first Exercises match becomes a group, and its elements
			' become numbers. Parsed groups are appended to NumberSet without clearing it first.
			children = children.Current.SelectChildren(XPathNodeType.Element)
			If children.Count > 0 Then
				Do While children.MoveNext() = True
					Dim grandchildren As XPathNodeIterator
					Dim nm As New NumberGroup

					'Do for each number
					grandchildren = children.Current.SelectChildren(XPathNodeType.Element)
					Do While grandchildren.MoveNext() = True
						Dim num As New Number

						'Read the values
						grandchildren.Current.MoveToFirstAttribute()
						' The first attribute is parsed as GeneratedValue and the second as
						' DecimalPlaces, both with invariant culture, so attribute order matters.
						num.GeneratedValue = Int64.Parse(grandchildren.Current.Value, CultureInfo.InvariantCulture)
						grandchildren.Current.MoveToNextAttribute()
						num.DecimalPlaces = Int32.Parse(grandchildren.Current.Value, CultureInfo.InvariantCulture)

						nm.Numbers.Add(num)
						' Returns the navigator from the attribute to its element so the iterator
						' can move to the next sibling.
						grandchildren.Current.MoveToParent()
					Loop

					NumberSet.Groups.Add(nm)
				Loop
			End If
		End If
	End Sub

	''' <summary>
	''' Reads options for the element.
	''' </summary>
	Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
		If iterator Is Nothing = False Then
			'Read properties
			XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
			XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
			XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

			'Read main
			MyBase.ReadOptions(iterator)
		End If
	End Sub

#End Region

	''' <summary>
	''' Edits the item.
	''' </summary>
	''' <param name="item">An exercise.</param>
	''' <returns>Returns true if the edit was successful, otherwise
	''' returns false.</returns>
	''' <remarks>Updates the corresponding answer in the answer bank.
	''' </remarks>
	Public Overrides Function EditItem(item As Items.Item) As Boolean
		' Only exercise items are handled; if the edit fails or the item does not qualify, the
		' function ends without Return and gives the default False.
		If item Is Nothing = False AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
			Dim _ex As AdvancedSubtractionExercise = CType(item, AdvancedSubtractionExercise)
			If _ex.Edit() = True Then
				AnswerBank.ChangeAnswerBank(_ex.ExerciseIndex, _ex.NumberGroup.Solution.FormattedValue)
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Clones the AdvancedSubtraction object.
	''' </summary>
	Public Overrides Function Clone() As Object
		' MemberwiseClone is shallow, so NumberSet, Minuend and Subtrahend are replaced with their
		' own clones before the copy is passed to the base Clone overload.
		Dim _as As AdvancedSubtraction = CType(MemberwiseClone(), AdvancedSubtraction)

		_as.NumberSet = CType(NumberSet.Clone(), NumberSet)
		_as.Minuend = CType(Minuend.Clone(), MinuendProperties)
		_as.Subtrahend = CType(Subtrahend.Clone(), SubtrahendProperties)

		_as = CType(Clone(_as), AdvancedSubtraction)

		Return _as
	End Function

	#End Region
End Class
