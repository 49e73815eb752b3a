' Builds a worksheet set of lowest-common-multiple exercises, each made from a pair of random
' integers. GenerateNewData fills ValueSets. SetSolutions gives each set the current
' NumberOfMultiples and computes its answer. CreateExercises wraps each set in an exercise at the
' same index, and CreateStructure and RefreshStructure lay the exercises out with shared column
' widths. ValueSets and Items are parallel lists kept in step by position, and Shuffle reorders
' both with one permutation to keep them paired. Settings and pairs are saved to XML and read
' back, and on open the stored pairs are reused rather than regenerated.
Imports System.Xml.XPath
Imports System.Xml
Imports System.Globalization
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties

Namespace Numeration
    Public Class LowestCommonMultiple
        Inherits ExerciseSet

        ''' <summary>
        ''' Pairs behind the exercises; the set at position i belongs to the exercise that
        ''' CreateExercises puts at index i in Items.
        ''' </summary>
        Private _valueSets As TCollection(Of LowestCommonMultipleValueSet) = New TCollection(Of LowestCommonMultipleValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of LowestCommonMultipleValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Private _rangeHigh As Int32 = 12
        ''' <summary>
        ''' The validator limits the value to 2 through 999. Nothing here keeps RangeHigh above
        ''' RangeLow, so GenerateNewData passes the low end through CheckMinValue against the high
        ''' end before using it.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {2, 999})> _
        Public Property RangeHigh() As Int32
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Int32)
                _rangeHigh = value
            End Set
        End Property

        Private _rangeLow As Int32 = 2
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {2, 999})> _
        Public Property RangeLow() As Int32
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Int32)
                _rangeLow = value
            End Set
        End Property

        Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
        ''' <summary>
        ''' Labels shown in the grid for the two choices; GetProperties sizes the radio-button row
        ''' by their count.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
        Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        Private _numberOfMultiples As Integer = 12
        ''' <summary>
        ''' Caps how many multiples each pair lists; SetSolutions copies it into every value set, so
        ''' changing it needs no new pairs.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 20})> _
        Public Property NumberOfMultiples() As Integer
            Get
                Return _numberOfMultiples
            End Get
            Set(ByVal value As Integer)
                _numberOfMultiples = value
            End Set
        End Property

        ''' <summary>
        ''' The custom properties sit between the base class's initial and final properties. Range
        ''' and distribution are tagged for regeneration, while Number of Multiples is tagged for an
        ''' update, matching ExerciseSetUpdate, which only reruns SetSolutions.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim e As PropertyEnumerator = Nothing
            Dim i As PropertyEnumerator = Nothing

            'Add base properties
            e = MyBase.GetInitialProperties(propGrid)

            ' Append customized properties

            i = propGrid.AppendProperty(e, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", String.Empty)
            i.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            i.Property.Value.Look = New PropertyCheckboxLook()
            i.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            i.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ' Text for the property comments, formatted with the current culture's group
            ' separator; the limits match the validators on RangeHigh and RangeLow.
            Dim rangeValues As String = (2).ToString("N0", CultureInfo.CurrentCulture) & _
                                        " to " & _
                                        (999).ToString("N0", CultureInfo.CurrentCulture)

            i = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", String.Empty)
            i.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeValues
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            i = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", String.Empty)
            i.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeValues
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            i = propGrid.AppendProperty(e, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", String.Empty)
            i.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            i.Property.Value.Look = New PropertyRadioButtonLook()
            ' One row per displayed choice, so with the labels Normal and Balanced the property is
            ' two rows tall.
            i.Property.HeightMultiplier = i.Property.Value.GetDisplayedValues.Length
            i.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            i = propGrid.AppendProperty(e, PropertyIdEnumeration.UpDownButton1, "Number of Multiples", Me, "NumberOfMultiples", String.Empty)
            i.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            i.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            i.Property.Comment = "Determines the maximum number of multiples to list for each number. Valid values: 1 to 20"

            MyBase.GetFinalProperties(propGrid)

        End Sub

        Public Sub New()

            ElementName = "Numeration.LowestCommonMultiple"
            Name = "Lowest Common Multiple"
            Instructions.Text = "Find the lowest common multiple."
            HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' Order matters: solutions need the new pairs, exercises wrap the solved sets, and the
        ''' structure is built from the exercises before the base class runs.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Runs after loading. The pairs come from ReadElement, so generation is skipped and only
        ''' solutions, exercises and layout are rebuilt.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Keeps the existing pairs and recomputes each solution, so a new NumberOfMultiples takes
        ''' effect without changing the numbers.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()

            Dim normalizedLow As Int32 = RangeLow
            Dim ranges As TCollection(Of DigitRange)
            Dim valueSet As LowestCommonMultipleValueSet
            Dim randomCount As Int32
            Dim duplicateLoopGovernor As Int32
            Dim highValue As Int32 = RangeHigh

            ' The checked low end and the high end also feed SetRanges, whose ranges guide the
            ' distributed random draws below.
            normalizedLow = Math.Utilities.CheckMinValue(normalizedLow, highValue)

            ranges = Math.Utilities.SetRanges(normalizedLow, highValue)

            'Clear them
            ValueSets.Clear()
            ' Counts pairs that were accepted even though they repeat an earlier pair; a nonzero
            ' count turns on ShowDuplicates at the end.
            DuplicateCount = 0

            'Create set of values
            For i As Int32 = 0 To NumberOfExercises - 1

                randomCount = 0

                ' Up to 1001 attempts per exercise. A pair with equal values is retried, but only
                ' for the first 200 such pairs in this exercise; after that, equal values are
                ' allowed. A pair not already in ValueSets is accepted at once.
                For duplicateLoopGovernor = 0 To 1000

                    valueSet = New LowestCommonMultipleValueSet

                    valueSet.Value1 = Math.Utilities.GetDistributedRandomInteger(normalizedLow, highValue, _
                            Me.Distribution, ranges)
                    valueSet.Value2 = Math.Utilities.GetDistributedRandomInteger(normalizedLow, highValue, _
                            Me.Distribution, ranges)

                    ' If every draw returns the same number, the first exercise retries 200 times
                    ' and accepts on the 201st attempt. Each later exercise retries 200 times, is
                    ' rejected as a duplicate on attempts 201 to 1000, and is added on the final
                    ' attempt with DuplicateCount raised.
                    If valueSet.Value1 = valueSet.Value2 AndAlso randomCount < 200 Then
                        randomCount += 1
                        Continue For
                    End If

                    If Not IsDuplicate(valueSet) Then
                        ValueSets.Add(valueSet)
                        Exit For
                    End If

                    'This will find a value even in the absolute worst case
                    If duplicateLoopGovernor = 1000 Then
                        ' On the final attempt a repeated pair is kept anyway, so the exercise
                        ' still gets a pair, and the repeat is counted.
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If

                Next

            Next

            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Compares ordered pairs, so (4, 6) and (6, 4) are not treated as duplicates.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As LowestCommonMultipleValueSet) As Boolean

            For i As Int32 = 0 To ValueSets.Count - 1
                If ValueSets(i).Value1 = valueSet.Value1 And _
                        ValueSets(i).Value2 = valueSet.Value2 Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Each set receives the current NumberOfMultiples before CalculateSolution, so solutions
        ''' reflect the setting at the time of the call.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As LowestCommonMultipleValueSet In Me.ValueSets
                valueSet.NumberOfMultiples = Me.NumberOfMultiples
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch. ExerciseIndex records the position, which EditItem later
        ''' uses to update the matching answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()

            For i As Int32 = 0 To ValueSets.Count - 1
                Dim exercise As LowestCommonMultipleExercise

                exercise = New LowestCommonMultipleExercise(ValueSets(i))
                exercise.ExerciseIndex = i

                Me.Items.Add(exercise)
            Next

        End Sub

        Public Sub CreateStructure()

            For Each currentExercise As Exercise In Me.Items
                currentExercise.CreateStructure()
            Next

        End Sub

        ''' <summary>
        ''' Fonts, colors and the shared currency alignment factor are applied first, then answer
        ''' lines, then dimensions. SetMaxWidths runs last so it compares widths as they stand after
        ''' CalculateDimensions.
        ''' </summary>
        Public Sub RefreshStructure()

            Dim currencyFactor As Int32 = AcquireCurrencyAlignmentFactor()

            ' Every item is cast to LowestCommonMultipleExercise, so Items must hold only
            ' exercises of that type, as CreateExercises produces.
            For Each exercise As LowestCommonMultipleExercise In Me.Items
                exercise.CurrencyAlignmentFactor = currencyFactor
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each exercise As LowestCommonMultipleExercise In Me.Items
                exercise.CalculateDimensions()
            Next

            SetMaxWidths()

        End Sub

        ''' <summary>
        ''' Two passes: find the widest values, multiples and solution among all exercises, then
        ''' give every exercise those widths so the columns line up. With values widths 30, 45 and
        ''' 38, all three become 45.
        ''' </summary>
        Private Sub SetMaxWidths()

            Dim maxMultiplesWidth As Int32
            Dim maxSolutionWidth As Int32
            Dim maxValuesWidth As Int32

            For Each exercise As LowestCommonMultipleExercise In Items
                If exercise.MaxValuesWidth > maxValuesWidth Then maxValuesWidth = exercise.MaxValuesWidth
                If exercise.MaxMultiplesWidth > maxMultiplesWidth Then maxMultiplesWidth = exercise.MaxMultiplesWidth
                If exercise.MaxSolutionWidth > maxSolutionWidth Then maxSolutionWidth = exercise.MaxSolutionWidth
            Next

            For Each exercise As LowestCommonMultipleExercise In Items
                exercise.MaxValuesWidth = maxValuesWidth
                exercise.MaxMultiplesWidth = maxMultiplesWidth
                exercise.MaxSolutionWidth = maxSolutionWidth
            Next

        End Sub

        ''' <summary>
        ''' Same two-pass pattern: every exercise gets the widest answer label width found, and the
        ''' AnswerLine setting decides whether the lines are shown.
        ''' </summary>
        Public Sub SetAnswerLines()

            Dim labelWidth As Int32
            Dim maxLabelWidth As Int32
            Dim visibility As Boolean = AnswerLine

            For Each currentExercise As Exercise In Items
                labelWidth = currentExercise.AcquireAnswerLabelWidth()
                If labelWidth > maxLabelWidth Then maxLabelWidth = labelWidth
            Next

            For Each currentExercise As Exercise In Items
                currentExercise.AnswerLineWidth = maxLabelWidth
                currentExercise.SetAnswerLineVisibility(visibility)
            Next

        End Sub

        Public Overrides Sub Shuffle()

            Dim scrambledIntegers As TCollection(Of Int32)
            Dim scrambledValueSets As New TCollection(Of LowestCommonMultipleValueSet)
            Dim scrambledExercises As New ItemCollection

            'Create random sequence
            scrambledIntegers = Math.Utilities.GetScrambledIntegers(ValueSets.Count)

            'Create items in random sequence
            For i As Int32 = 0 To ValueSets.Count - 1
                ' Clones are collected into temporary lists before the originals are cleared,
                ' since the originals are the only source to copy from.
                scrambledValueSets.Add(DirectCast(ValueSets(scrambledIntegers(i)).Clone, LowestCommonMultipleValueSet))
                scrambledExercises.Add(DirectCast(Items(scrambledIntegers(i)).Clone, Exercise))
            Next

            'Clear old items
            ValueSets.Clear()
            Items.Clear()

            'Add scrambled items
            For Each valueSet As LowestCommonMultipleValueSet In scrambledValueSets
                ValueSets.Add(DirectCast(valueSet.Clone, LowestCommonMultipleValueSet))
            Next
            For Each currentExercise As Exercise In scrambledExercises
                Items.Add(DirectCast(currentExercise.Clone, Exercise))
            Next

        End Sub

        ''' <summary>
        ''' Writes the General properties, then the base class content, then one entry per value set
        ''' inside ValueSets. ReadElement reads them back in the same order, and the writer is
        ''' returned so callers can keep chaining.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            ' Write value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As LowestCommonMultipleValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Saves only the settings, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement("Options", "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' A null iterator is ignored. After the properties and base content, it finds the first
        ''' ValueSets element below the current node and builds one value set from the child
        ''' elements of each of its children.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            Dim tempIterator As XPathNodeIterator
            Dim tempIterator2 As XPathNodeIterator

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Read value sets
            tempIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' A fresh iterator sits before its first node, so MoveNext is needed before Current
            ' refers to the ValueSets element.
            tempIterator.MoveNext()
            tempIterator = tempIterator.Current.SelectChildren(XPathNodeType.Element)

            If tempIterator.Count > 0 Then
                While tempIterator.MoveNext
                    Dim valueSet As New LowestCommonMultipleValueSet

                    tempIterator2 = tempIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(tempIterator2)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Returns False, the default, when the item is missing, is not an exercise, or the edit is
        ''' cancelled. On success, the answer bank entry at the exercise's index is replaced with
        ''' its new formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean

            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

            Dim exercise As LowestCommonMultipleExercise

            exercise = DirectCast(item, LowestCommonMultipleExercise)

            If Not exercise.Edit() Then
                Exit Function
            Else
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If

        End Function

        Public Overrides Function Clone() As Object

            Dim t As LowestCommonMultiple

            ' MemberwiseClone shares the value set collection with the original, so the collection
            ' is replaced by a clone before the copy is passed to the Clone overload that takes an
            ' object.
            t = DirectCast(Me.MemberwiseClone, LowestCommonMultiple)

            t._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of LowestCommonMultipleValueSet))

            t = DirectCast(Clone(t), LowestCommonMultiple)

            Return t

        End Function

    End Class
End Namespace
