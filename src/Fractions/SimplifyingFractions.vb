' Builds a "simplify the fraction" exercise set. GenerateNewData fills a private list of random
' fractions, and CreateExercises turns each one into an exercise whose index matches its list
' position. CreateStructure and RefreshStructure then lay the exercises out, sharing one exercise
' font and a smaller solution font, and giving every exercise the same answer-line width. The
' fractions are saved to XML under an Exercises element and read back into the same list, after
' which SetupAfterOpen rebuilds the exercises from it. Regeneration follows the order data,
' exercises, structure, then the base class.
Namespace Fractions

	Public Class SimplifyingFractions
		Inherits DocData.ExerciseSet

		''' <summary>
		''' Source data for every exercise; Items are always rebuilt from this list, so position N
		''' here becomes ExerciseIndex N.
		''' </summary>
		Private Fractions As New MyCollections.TCollection(Of Fraction)
		''' <summary>
		''' Treated as bit flags by GetSelectedFractionFormats: 1 proper, 2 improper, 4 improper
		''' with no remainder.
		''' </summary>
		Private _include As FractionFormatEnumerations = FractionFormatEnumerations.Proper
		''' <summary>
		''' Pipe-separated candidate denominators, handed to GetRandomIntegerArray during
		''' generation.
		''' </summary>
		Private _denominators As String = "3|4|5|6|8"
		Private _equivalentFractions As Boolean = True

		<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Proper Fractions", "Improper Fractions", "Improper Fractions - No Remainder"), ComponentModel.Browsable(True)> _
		Public Property FractionFormatOptions() As FractionFormatEnumerations
			Get
				Return _include
			End Get
			Set(ByVal value As FractionFormatEnumerations)
				_include = value
			End Set
		End Property

		<ComponentModel.Editor(GetType(ZallaLor.MathResourceStudio.Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor)), ComponentModel.Browsable(True)> _
		<ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
		Public Property Denominators() As String
			Get
				Return _denominators
			End Get
			Set(ByVal value As String)
				_denominators = value
			End Set
		End Property

		<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), ComponentModel.Browsable(True)> _
		Public Property EquivalentFractions() As Boolean
			Get
				Return _equivalentFractions
			End Get
			Set(ByVal value As Boolean)
				_equivalentFractions = value
			End Set
		End Property

		Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

			If propGrid Is Nothing Then
				Throw New ArgumentNullException("propGrid")
			End If

			Dim RootProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
			Dim Element As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

			RootProperty = GetInitialProperties(propGrid)

			'************************************ GENERATE EXERCISES ************************************

			Element = propGrid.AppendProperty(RootProperty, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
			' Answer Lines is tagged DocumentRefresh, because it only changes layout; the other
			' three options are tagged ExerciseSetGenerate, because changing them needs new
			' fractions.
			Element.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			Element.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			Element.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
			Element.Property.Comment = "Determines whether an answer line is provided for each exercise."

			Element = propGrid.AppendProperty(RootProperty, Enums.PropertyIdEnumeration.CheckBox, "Fraction Formats", Me, "FractionFormatOptions", "")
			Element.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			Element.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			' Row height is scaled by the number of displayed values, so each checkbox option gets
			' its own visible line.
			Element.Property.HeightMultiplier = Element.Property.Value.GetDisplayedValues.Length
			Element.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
			Element.Property.Comment = "Sets optional fraction formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

			Element = propGrid.AppendProperty(RootProperty, Enums.PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
			Element.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
			Element.Property.Comment = "Sets the possible denominator values."

			Element = propGrid.AppendProperty(RootProperty, Enums.PropertyIdEnumeration.CheckBox, "Equivalent Fractions", Me, "EquivalentFractions", "")
			Element.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
			Element.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
			Element.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
			Element.Property.Comment = "Determines whether equivalent fractions are generated based on the selected denominators."

			' Base rows come first (GetInitialProperties) and last (GetFinalProperties), so this
			' set's options sit between the shared ones.
			GetFinalProperties(propGrid)

		End Sub


		Public Sub New()
			MyBase.New()
			ElementName = "Fractions.SimplifyingFractions"
			Name = "Simplifying Fractions"
			Instructions.Text = "Simplify the fractions."
			HasAnswerBank = True
		End Sub


		Public Overrides Sub ExerciseSetGenerate()
			' The order matters: exercises are built from the new fractions, and structure is
			' built from the new exercises.
			GenerateNewData()
			CreateExercises()
			CreateStructure()
			MyBase.ExerciseSetGenerate()
		End Sub


		Public Overrides Sub ExerciseSetUpdate()
			' change properties that do not require generating new data
			CalculateSolutions()
			MyBase.ExerciseSetUpdate()
		End Sub


		Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
			' set up true after opening
			CreateExercises()
			CreateStructure()
			RefreshStructure()
			MyBase.SetupAfterOpen(width)
		End Sub


		Public Overrides Sub Refresh()
			MyBase.Refresh()
			RefreshStructure()
		End Sub


		Public Overrides Sub GenerateNewData()

			Dim RandomDenominator() As Integer 'array seed with numbers
			Dim Den As Integer
			Dim HasValue2 As Boolean
			Dim NewFraction As Fraction
			Dim FormatString As String
			Dim Mult As Integer
			' Ticks is a Long, so it is reduced modulo Integer.MaxValue to fit the Integer seed.
			Dim RandomNum As New Random(System.DateTime.Now.Ticks Mod Integer.MaxValue)
			Dim Num, FormatCount As Integer
			Dim FractionFormats As New ArrayList
			Dim AlreadySelectedCount As Integer

			'-----Options-----'

			FractionFormats = GetSelectedFractionFormats()
			'-----------------'

			' Reset
			FormatString = String.Empty

			' populate
			RandomDenominator = Math.Utilities.GetRandomIntegerArray(Denominators, 200)
			Me.Fractions.Clear()
			Me.DuplicateCount = 0


			' begin loop after known values reset
			For ctr As Integer = 0 To (Me.NumberOfExercises - 1)

				' Counts failed attempts for this exercise; reaching 1000 means a unique fraction
				' could not be found.
				AlreadySelectedCount = 0

				'generate numbers
				For RndCtr As Integer = 0 To 1000 'this counter prevents an endless loop caused by trying to procure too many values with too small a subset

					' Get random parameters
					FormatCount = Math.Utilities.GetRandomInteger(0, FractionFormats.Count)
					FormatString = FractionFormats.Item(FormatCount).ToString

					Den = RandomDenominator(Math.Utilities.GetRandomCounter200)
					' Random.Next excludes the upper bound, so the numerator runs from 1 to Den-1
					' and the base fraction is proper.
					Num = RandomNum.Next(1, Den)

					If Me.EquivalentFractions Then
						' Scaling both parts by 2..6 gives a reducible fraction; for example, 3/4
						' with Mult 5 becomes 15/20.
						Mult = RandomNum.Next(2, 7)
						Num *= Mult
						Den *= Mult
					End If

					Select Case FormatString
						Case "proper"
							'No contraints at this time, this format is wide open

						Case "improper"
							' Adds one or two whole denominators to the numerator; for example,
							' 15/20 with Mult 2 becomes 55/20.
							Mult = RandomNum.Next(1, 3)
							Num = (Den * Mult) + Num


						Case "improperNoRemainder"
							Mult = RandomNum.Next(1, 3)
							' The numerator becomes an exact multiple of the denominator; for
							' example, Den 20 and Mult 2 give 40/20.
							Num = Den * Mult
					End Select

					'make a new fraction and load with values
					NewFraction = New Fraction(Num, Den, 0)

					' Compares against every fraction already accepted for earlier exercises,
					' using Fraction's equality operator.
					For lp As Integer = 0 To (ctr - 1)
						If NewFraction = Me.Fractions(lp) Then
							HasValue2 = True
							Exit For
						End If
						HasValue2 = False
					Next

					' add fraction if loop terminates
					If Not HasValue2 Then
						Me.Fractions.Add(NewFraction)
						Exit For
					Else
						' On the last attempt (RndCtr 1000), the duplicate is kept anyway so every
						' exercise still gets a fraction, and DuplicateCount records it.
						If AlreadySelectedCount = 1000 Then
							Me.Fractions.Add(NewFraction)
							Me.DuplicateCount += 1
						End If
					End If
					AlreadySelectedCount += 1
				Next
				'--end of problem generation

			Next 'end of main loop

			' Any forced duplicate turns on ShowDuplicates so the set can report it.
			If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

		End Sub

		Private Function GetSelectedFractionFormats() As ArrayList
			Dim Options As Integer
			Dim FractionList As New ArrayList
			' Each Select tests one bit by listing the values from 1 to 7 that contain it; for
			' example, 6 yields "improper" and "improperNoRemainder".
			Options = CInt(Me.FractionFormatOptions)
			Select Case Options
				Case 1, 3, 5, 7
					FractionList.Add("proper")
			End Select
			Select Case Options
				Case 2, 3, 6, 7
					FractionList.Add("improper")
			End Select
			Select Case Options
				Case 4, 5, 6, 7
					FractionList.Add("improperNoRemainder")
			End Select
			' A value of 0, or any value outside 1..7, selects nothing, so generation falls back
			' to proper fractions.
			If FractionList.Count = 0 Then
				FractionList.Add("proper")
			End If
			Return FractionList
		End Function


		Public Sub CreateExercises()
			' Clears Items first, so repeated calls rebuild rather than append; ExerciseIndex ties
			' each exercise to its answer-bank slot.
			Me.Items.Clear()
			Dim ex As SimplifyingFractionsExercise
			For counter As Integer = 0 To (Me.Fractions.Count - 1)
				ex = New SimplifyingFractionsExercise(Me.Fractions.Item(counter))
				ex.CalculateSolution()
				ex.ExerciseIndex = counter
				Me.Items.Add(ex)
			Next
		End Sub


		Private Sub CreateStructure()
			For Each item As Items.Exercise In Me.Items
				item.CreateStructure()
			Next
		End Sub

		Private Sub CalculateSolutions()
			For Each item As Items.Exercise In Me.Items
				item.CalculateSolution()
			Next
		End Sub


		Private Sub RefreshStructure()
			Dim ExFont As System.Drawing.Font = Me.Appearance.MyFont
			Dim SolutionFont As System.Drawing.Font

			' Solutions are drawn at 70% of the exercise font size; for example, a 20pt font gives
			' 14pt solutions.
			Dim SolutionFontSize As Double = ExFont.Size * 0.7
			SolutionFont = New System.Drawing.Font(ExFont.FontFamily, CType(SolutionFontSize, Single), ExFont.Style)


			For Each item As SimplifyingFractionsExercise In Me.Items
				item.RefreshStructureFormat(ExFont, SolutionFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
				item.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
			Next

			' Answer lines are sized after fonts are applied and before CalculateDimensions, so
			' dimensions reflect the final line width.
			SetAnswerLines()

			For Each item As SimplifyingFractionsExercise In Me.Items
				item.CalculateDimensions()

			Next

			' The solution font is created on each refresh and disposed once the items have been
			' formatted and measured.
			SolutionFont.Dispose()
		End Sub

		Private Sub SetAnswerLines()
			Dim Width As Integer

			Dim ShowAnswerLines As Boolean = Me.AnswerLine
			Dim MaxWidth As Integer

			' The first pass finds the widest answer label (0 when there are no items); the second
			' gives every exercise that width, so the lines align.
			For Each item As Items.Exercise In Me.Items
				Width = item.AcquireAnswerLabelWidth
				If Width > MaxWidth Then
					MaxWidth = Width
				End If
			Next

			For Each item As Items.Exercise In Me.Items
				item.AnswerLineWidth = MaxWidth
				item.SetAnswerLineVisibility(ShowAnswerLines)
			Next
		End Sub

		Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			' Output nests as: set element, General properties, base content, Exercises, then one
			' element per exercise; ReadElement expects this shape.
			writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

			writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

			writer = MyBase.WriteElement(writer)

			writer.WriteStartElement("Exercises", "http://www.zallalor.com")

			' Write the data
			For Each item As SimplifyingFractionsExercise In Me.Items
				writer = item.WriteXml(writer)
			Next

			writer.WriteEndElement()

			writer.WriteEndElement()

			Return writer

		End Function

		Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
			Try

				If writer Is Nothing Then
					Throw New ArgumentNullException("writer")
				End If

				writer.WriteStartElement("Options", "http://www.zallalor.com")

				writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
				writer = MyBase.WriteOptions(writer)

				writer.WriteEndElement()

				Return writer

			Catch ex As InvalidOperationException
				Exceptions.Handle(ex)
				Return writer
			Finally

			End Try

		End Function

		Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

			If iterator Is Nothing Then
				Exit Sub
			End If

			' read properties for self
			Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

			' read properties for base class
			MyBase.ReadElement(iterator)

			Dim Denominator As Integer
			Dim NewFraction As Fraction
			' Only the first Exercises descendant is used; each of its children holds element
			' children that carry one fraction each.
			Dim Exercises As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
			Exercises.MoveNext()

			Dim Nodes As System.Xml.XPath.XPathNodeIterator = Exercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

			If Nodes.Count > 0 Then
				While Nodes.MoveNext
					Dim SimplifyingFractionNode As System.Xml.XPath.XPathNodeIterator = Nodes.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

					While SimplifyingFractionNode.MoveNext

						' Attributes are read by position, not by name: whole number, then
						' numerator, then denominator, so their order in the XML matters.
						SimplifyingFractionNode.Current.MoveToFirstAttribute()
						Dim Num As Integer
						Dim Whl As Integer = Math.Utilities.IntegerStringToInvariantInteger(SimplifyingFractionNode.Current.Value)

						SimplifyingFractionNode.Current.MoveToNextAttribute()
						Num = Math.Utilities.IntegerStringToInvariantInteger(SimplifyingFractionNode.Current.Value)

						SimplifyingFractionNode.Current.MoveToNextAttribute()
						Denominator = Math.Utilities.IntegerStringToInvariantInteger(SimplifyingFractionNode.Current.Value)

						NewFraction = New Fraction(Num, Denominator, Whl)

						' Each parsed fraction is appended to the list; exercises are created from
						' it later, in SetupAfterOpen.
						Me.Fractions.Add(NewFraction)

						SimplifyingFractionNode.Current.MoveToParent() ' (Exercises)
					End While
				End While
			End If

		End Sub

		Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

			If iterator Is Nothing Then
				Exit Sub
			End If

			Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

			MyBase.ReadOptions(iterator)

		End Sub

		Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
			If Not item Is Nothing Then
				If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
					Dim Exercise As SimplifyingFractionsExercise = CType(item, SimplifyingFractionsExercise)
					' The answer bank is updated at this exercise's index only when the edit
					' succeeds; in every other case the function falls through and returns False.
					If Exercise.Edit = True Then
						Me.AnswerBank.ChangeAnswerBank(Exercise.ExerciseIndex, Exercise.Solution.ToString)
						Return True
					End If
				End If
			End If
		End Function

		Public Overrides Function Clone() As Object
			' create new object
			Dim SimpFrac As SimplifyingFractions = CType(Me.MemberwiseClone, SimplifyingFractions)
			Dim FractionsCopy As MyCollections.TCollection(Of Fraction)
			FractionsCopy = New MyCollections.TCollection(Of Fraction)
			For Each OriginalFraction As Fraction In Me.Fractions
				FractionsCopy.Add(CType(OriginalFraction.Clone, Fraction))
			Next
			SimpFrac.Fractions = FractionsCopy
			' The partly copied object is then passed through the Clone overload that takes an
			' object, and its result is returned.
			SimpFrac = CType(Clone(SimpFrac), SimplifyingFractions)
			Return SimpFrac
		End Function


	End Class


End Namespace
