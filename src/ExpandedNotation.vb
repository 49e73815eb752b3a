' Generates, displays and saves a set of number exercises in which each value is shown in one of
' six forms, chosen by Task: standard, words, expanded or place value. GenerateNewData fills
' ValueSets with random, mostly distinct numbers. SetSolutions stamps the current Task on each
' value set and computes its answer. CreateExercises wraps each value set in an exercise at the
' same index. RefreshStructure gives every exercise common line counts and label widths. ValueSets
' and Items must stay index-aligned, because Shuffle and the answer-bank edits both rely on
' position.
Imports System.Globalization
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio.Properties.Editors

Public Class ExpandedNotation
	Inherits ExerciseSet

	''' <summary>
	''' One value set per exercise; Items(i) is built from ValueSets(i) and carries index i.
	''' </summary>
	Private _valueSets As New TCollection(Of ExpandedNotationValueSet)

	Public ReadOnly Property ValueSets() As TCollection(Of ExpandedNotationValueSet)
		Get
			Return _valueSets
		End Get
	End Property

	<PropertyValueDisplayedAs(New String() {"Standard to Words", "Words to Standard", "Standard to Expanded", "Expanded to Standard", "Standard to Place Value", "Place Value to Standard"}), Browsable(True)> _
	Public Property Task() As String = "Standard to Words"

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
	Public Property RangeHigh() As Long = 9999

	<Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999999999L)> _
	Public Property RangeLow() As Long = 10

	<PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), Browsable(True)> _
	Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Normal

	<TypeConverter(GetType(ConverterGeneric)), Browsable(True), Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
	Public Property DecimalPlaces() As String = 0

	''' <summary>
	''' Width used when wrapping the expanded text, limited by the validator to 200 through 1400.
	''' </summary>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 200, 1400), Browsable(True)> _
	Public Property ExpandedWidth() As Integer = 500

	Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
		If (propGrid Is Nothing) Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim pe0 As PropertyEnumerator = Nothing
		Dim pe1 As PropertyEnumerator = Nothing
		' Shared rows come first and GetFinalProperties runs last, so the rows added here sit
		' between the base class's rows. Each Tag marks which kind of refresh a change to that row
		' calls for.
		pe0 = Me.GetInitialProperties(propGrid)

		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
		pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		pe1.Property.Value.Look = New PropertyCheckboxLook
		pe1.Property.Tag = PropertyTagEnumeration.DocumentRefresh
		pe1.Property.Comment = "Determines whether an answer line is provided for each exercise."

		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.General, "Task", Me, "Task", "")
		pe1.Property.Feel = propGrid.GetRegisteredFeel("list")
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		pe1.Property.Comment = "Sets the activity task."

		' Built once and reused for both range rows, using the current culture's digit grouping,
		' e.g. "1 to 9,999,999,999,999" under en-US.
		Dim range As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999999999999L.ToString("N0", CultureInfo.CurrentCulture)
		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
		pe1.Property.Comment = "Sets the high end of the value range. Valid values: " & range
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
		pe1.Property.Comment = "Sets the low end of the value range. Valid values: " & range
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
		pe1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		pe1.Property.Value.Look = New PropertyRadioButtonLook
		' Makes the radio row tall enough to show every choice, here two rows for Normal and
		' Balanced.
		pe1.Property.HeightMultiplier = pe1.Property.Value.GetDisplayedValues().Length
		pe1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		pe1 = propGrid.AppendProperty(pe0, 8001, "Decimals", Me, "DecimalPlaces", "")
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		pe1.Property.Comment = "Sets the number of decimal places."

		pe1 = propGrid.AppendProperty(pe0, PropertyIdEnumeration.TextWrapping, "Text Wrapping", Me, "ExpandedWidth", "")
		pe1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
		pe1.Property.Comment = "Controls the wrapping of the text in the column. If using two-column sections, set at a number lower than 500. For a one column section, with the page set to Landscape, use a setting higher than 500. Valid range is 200 to 1400."


		Me.GetFinalProperties(propGrid)
	End Sub

    Public Sub New()
        ElementName = "ExpandedNotation"
        Name = "Expanded Notation"
        Instructions.Text = "Provide the expanded notation for each value."
        HasAnswerBank = True
    End Sub

#Region " Overriden Methods "
    ''' <summary>
    ''' Full regeneration: new numbers, then answers, then exercises, then their layout, before the
    ''' base class finishes. Each step reads what the one before it produced.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
		Me.GenerateNewData()
		Me.SetSolutions()
		Me.CreateExercises()
		Me.CreateStructure()
		MyBase.ExerciseSetGenerate()
	End Sub

	''' <summary>
	''' After a file is loaded, ValueSets already holds the saved numbers, so no new data is drawn.
	''' Answers, exercises and layout are rebuilt from the loaded values.
	''' </summary>
	Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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

	''' <summary>
	''' A task change only needs new answers, so the existing exercises and numbers are kept.
	''' </summary>
	Public Overrides Sub ExerciseSetUpdate()
		Me.SetSolutions()
		MyBase.ExerciseSetUpdate()
	End Sub
#End Region

#Region " Object Methods "
    Public Overrides Sub GenerateNewData()
		'declarations
		Dim varLow As Long = Me.RangeLow
		Dim varHigh As Long = Me.RangeHigh
		' Multipliers are picked per value by a random index from 0 to 99, so the share of values
		' taking each decimal scale follows this array.
		Dim multiplier() As Decimal = Utilities.AcquireDecimalMultipliers(Me.DecimalPlaces, 100)
		' The low end is checked against the high end before the digit ranges used by balanced
		' distribution are built.
		varLow = Utilities.CheckMinValue(varLow, varHigh)
		Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(varLow, varHigh)
		Dim vs As ExpandedNotationValueSet
		Dim bln As Boolean
		Dim n As Integer
		Dim x As Decimal

		'populate
		Me.ValueSets.Clear()
		Me.DuplicateCount = 0
		For i As Integer = 0 To Me.NumberOfExercises - 1
			' n counts attempts for this exercise. A value equal to any earlier one is redrawn, up
			' to 1001 tries in total (n = 0 through 1000).
			n = 0
			Do
				x = Utilities.GetRandomLong(varLow, varHigh, Me.Distribution, ranges)
				x = x * multiplier(Utilities.GetRandomCounter100())


				' For i = 0 this loop does not run, so bln keeps its initial False and the first
				' value is always accepted.
				For j As Integer = 0 To i - 1
					If x = Me.ValueSets(j).Number Then
						bln = True
						Exit For
					Else
						bln = False
					End If
				Next

				If Not bln Then
					vs = New ExpandedNotationValueSet
					vs.Number = x
					Me.ValueSets.Add(vs)
					Exit Do
				ElseIf n = 1000 Then
					vs = New ExpandedNotationValueSet
					vs.Number = x
					Me.ValueSets.Add(vs)
					Me.DuplicateCount += 1
				End If
				n += 1
			Loop Until n > 1000
		Next

		' The flag is only raised here, never cleared, so a clean regeneration leaves any earlier
		' True in place.
		If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
	End Sub

	''' <summary>
	''' Must run before answers are read or exercises are laid out, since each value set derives its
	''' solution from the Task it holds.
	''' </summary>
	Private Sub SetSolutions()
		'set valueset tasks and calc solutions
		For Each vs As ExpandedNotationValueSet In Me.ValueSets
			vs.Task = Me.Task
			vs.CalculateSolution()
		Next
	End Sub

	''' <summary>
	''' Replaces all items. ExerciseIndex records the position that EditItem later uses to find the
	''' matching answer-bank entry.
	''' </summary>
	Public Sub CreateExercises()
		'declarations
		Dim x As ExpandedNotationExercise
		Me.Items.Clear()

		For i As Integer = 0 To Me.ValueSets.Count - 1
			x = New ExpandedNotationExercise(Me.ValueSets(i))
			x.ExerciseIndex = i
			Me.Items.Add(x)
		Next
	End Sub

	Public Sub CreateStructure()
		For Each ex As Exercise In Me.Items
			ex.CreateStructure()
		Next
	End Sub

	''' <summary>
	''' Formatting is applied first because the line counts and label widths measured below depend
	''' on fonts.
	''' </summary>
	Public Sub RefreshStructure()
		For Each x As ExpandedNotationExercise In Me.Items
			x.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
			x.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
		Next

		' Every exercise is sized to the tallest one, so rows line up. For example, line counts 2,
		' 4 and 3 give maxRows 4 for all three. With no items, maxRows stays 0.
		Dim rows As Integer
		Dim maxRows As Integer
		For Each x As ExpandedNotationExercise In Me.Items
			rows = x.CalculateNumberOfLines()
			If rows > maxRows Then
				maxRows = rows
			End If
		Next

		For Each x As ExpandedNotationExercise In Me.Items
			x.CalculateDimensions(Me.ExpandedWidth, maxRows)
		Next

		Me.SetAnswerLines()
	End Sub

	''' <summary>
	''' The widest answer label and the widest number label are applied to every exercise. For
	''' example, answer widths 40, 55 and 30 set AnswerLineWidth to 55 on all three.
	''' </summary>
	Public Sub SetAnswerLines()
		'set answer lines
		Dim w1, w2 As Integer
		Dim tw1, tw2 As Integer
		Dim showLine As Boolean = Me.AnswerLine
		Dim blank As ExpandedNotationExercise
		For Each blank In Me.Items
			w1 = blank.AcquireAnswerLabelWidth()
			If (w1 > tw1) Then tw1 = w1

		Next

		For Each blank In Me.Items
			w2 = blank.AcquireNumberLabelWidth()
			If (w2 > tw2) Then tw2 = w2
		Next

		For Each blank In Me.Items
			blank.NumberLabelWidth = tw2
			blank.AnswerLineWidth = tw1
			blank.SetAnswerLineVisibility(showLine)
		Next
	End Sub

	Public Overrides Sub Shuffle()
		'collections
		Dim newValueSets As New TCollection(Of ExpandedNotationValueSet)
		Dim exercises As New ItemCollection
		' One scrambled index list drives both collections, so ValueSets(k) and Items(k) come from
		' the same original position and stay paired. This requires Items to have at least as many
		' entries as ValueSets.
		Dim scrambleList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
		For x As Integer = 0 To Me.ValueSets.Count - 1
			newValueSets.Add(CType(Me.ValueSets(scrambleList(x)).Clone, ExpandedNotationValueSet))
			exercises.Add(CType(Me.Items(scrambleList(x)).Clone, Exercise))
		Next

		'clear collections
		Me.ValueSets.Clear()
		Me.Items.Clear()

		'replace collections
		Dim vs As ExpandedNotationValueSet
		For Each vs In newValueSets
			Me.ValueSets.Add(CType(vs.Clone, ExpandedNotationValueSet))
		Next
		Dim ex As Exercise
		For Each ex In exercises
			Me.Items.Add(CType(ex.Clone, Exercise))
		Next
	End Sub

	Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
		If (writer Is Nothing) Then
			Throw New ArgumentNullException("writer")
		End If

		' Layout: this set's General properties, then the base class content, then a ValueSets
		' element with one child per value set. ReadElement walks the same order.
		writer.WriteStartElement(ElementName, "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteElement(writer)

		writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
		For Each vs As ExpandedNotationValueSet In Me.ValueSets
			writer = vs.WriteXml(writer)
		Next
		writer.WriteEndElement()
		writer.WriteEndElement()

		Return writer
	End Function

	''' <summary>
	''' Writes only the option properties, without any value sets.
	''' </summary>
	Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
		If (writer Is Nothing) Then
			Throw New ArgumentNullException("writer")
		End If

		writer.WriteStartElement("Options", "http://www.zallalor.com")
		writer = XmlUtilities.WriteProperties(writer, Me, "General")
		writer = MyBase.WriteOptions(writer)
		writer.WriteEndElement()

		Return writer
	End Function
#End Region

#Region " Load Methods "
    ''' <summary>
    ''' Mirrors WriteElement: General properties, then base content, then each element child of the
    ''' first ValueSets descendant becomes one value set. Its own element children are passed to
    ''' ReadXml.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim vsIterator As XPath.XPathNodeIterator
            Dim vs As ExpandedNotationValueSet

            Dim descendantIterator As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            descendantIterator.MoveNext()

            Dim iItr As XPath.XPathNodeIterator = descendantIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            If iItr.Count > 0 Then
                Do While iItr.MoveNext()
                    vs = New ExpandedNotationValueSet
                    vsIterator = iItr.Current.SelectChildren(XPath.XPathNodeType.Element)
                    vs.ReadXml(vsIterator)
                    Me.ValueSets.Add(vs)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region


#Region "Edit Operations"

    ''' <summary>
    ''' The item is cast to ExpandedNotationExercise without a type check beyond ItemType. An
    ''' accepted edit rewrites the answer-bank entry at that exercise's index. Otherwise the
    ''' function returns its default, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim ex As ExpandedNotationExercise = item
            If ex.Edit Then
                Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function

#End Region

#Region " Clone Methods "
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so _valueSets is replaced with a cloned collection
    ''' to keep the copy from sharing value sets. The base class then copies its own state into the
    ''' clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'declarations/initializations
        Dim e As ExpandedNotation = CType(Me.MemberwiseClone(), ExpandedNotation)
        e._valueSets = CType(Me.ValueSets.Clone, TCollection(Of ExpandedNotationValueSet))
        e = CType(MyBase.Clone(e), ExpandedNotation)

        Return e
    End Function
#End Region

End Class
