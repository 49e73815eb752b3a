' Builds and manages a set of counting-pattern exercises, each defined by a random step (CountBy)
' and starting value (CountFrom). GenerateNewData fills ValueSets from the Count By and Start At
' ranges. SetHints, SetSolutions and SetPatternInstructions then push NumberOfCounts, Hints and
' Direction into every value set. CreateExercises builds one exercise per value set into Items,
' and CreateStructure and RefreshStructure lay them out. ValueSets and Items stay index-aligned,
' which EditItem and Shuffle rely on. Each grid setting is tagged ExerciseSetGenerate,
' ExerciseSetUpdate or DocumentRefresh, matching the three paths here: new random values,
' recomputation from the existing value sets, or layout only.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties

Namespace Numeration
    Public Class CountingPatterns
        Inherits DocData.ExerciseSet

#Region "Members"
        'General
        Private _valueSets As New TCollection(Of CountingPatternsValueSet)
        ''' <summary>
        ''' Number of terms per pattern, copied onto every value set by SetHints; the default of 10
        ''' sits inside the grid's 5 to 20 range.
        ''' </summary>
        Private _numberOfCounts As Integer = 10
        ''' <summary>
        ''' Copied into each value set by SetSolutions just before its solution is calculated.
        ''' </summary>
        Private _direction As CountingPatternsDirectionEnumeration = CountingPatternsDirectionEnumeration.Ascend

        'Count By
        Private _countByHigh As Integer = 9
        ''' <summary>
        ''' Inclusive bounds for the random step: with the defaults 1 and 9, GenerateNewData draws
        ''' each CountBy from 1 through 9.
        ''' </summary>
        Private _countByLow As Integer = 1

        'Start At
        Private _startAtLow As Integer = 1
        ''' <summary>
        ''' Inclusive bounds for the random start, used the same way, so the defaults give CountFrom
        ''' 1 through 9 and 9 × 9 = 81 distinct CountBy/CountFrom pairs.
        ''' </summary>
        Private _startAtHigh As Integer = 9

        'Solutions
        Private _hints As HintsEnumeration = HintsEnumeration.None

        'Print - Table
        Private _cellSize As Integer = 40
        Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

#End Region

#Region "Properties"
        ''' <summary>
        ''' Read-only so the collection object itself is never swapped by callers; GenerateNewData,
        ''' Shuffle and ReadElement change its contents in place, and Clone replaces the field only
        ''' on the copy.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of CountingPatternsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        '"General" section
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {5, 20})> _
        Public Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                ' Stores the value as given; the 5 to 20 limit comes from the PropertyValidator
                ' attribute applied through the property grid, not from this setter.
                _numberOfCounts = value
            End Set
        End Property

        ''' <summary>
        ''' The two display strings label the enumeration's values in the grid, where GetProperties
        ''' shows them as radio buttons.
        ''' </summary>
        <PropertyValueDisplayedAs(New String() {"Ascending", "Descending"}), Browsable(True)> _
        Public Property Direction() As CountingPatternsDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(ByVal value As CountingPatternsDirectionEnumeration)
                _direction = value
            End Set
        End Property

        '"Count By" property group
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property CountByHigh() As Integer
            Get
                Return _countByHigh
            End Get
            Set(ByVal value As Integer)
                _countByHigh = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property CountByLow() As Integer
            Get
                Return _countByLow
            End Get
            Set(ByVal value As Integer)
                _countByLow = value
            End Set
        End Property

        '"Start At" property group
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999, 9999})> _
         Public Property StartAtLow() As Integer
            Get
                Return _startAtLow
            End Get
            Set(ByVal value As Integer)
                _startAtLow = value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999, 9999})> _
        Public Property StartAtHigh() As Integer
            Get
                Return _startAtHigh
            End Get
            Set(ByVal value As Integer)
                _startAtHigh = value
            End Set
        End Property

        '"Solutions" property group
        <Browsable(True), PropertyValueDisplayedAs(New String() {"None", "10%", "20%", "25%", "33%", "50%", "100%"})> _
         Public Property Hints() As HintsEnumeration
            Get
                Return _hints
            End Get
            Set(ByVal value As HintsEnumeration)
                _hints = value
            End Set
        End Property

        '"Print - Table" section
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 100})> _
        Public Property CellSize() As Integer
            Get
                Return _cellSize
            End Get
            Set(ByVal value As Integer)
                _cellSize = value
            End Set
        End Property


        <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), Browsable(True)> _
         Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property


#End Region

#Region "Standard Overrides"
        ''' <summary>
        ''' Builds the grid between GetInitialProperties and GetFinalProperties. Count By and Start
        ''' At feed only GenerateNewData, so they are tagged ExerciseSetGenerate. NumberOfCounts,
        ''' Direction and Hints are reapplied to the existing value sets by ExerciseSetUpdate, so
        ''' they carry that tag. CellSize is read only by RefreshStructure, so it is tagged
        ''' DocumentRefresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If (propGrid Is Nothing) Then
                Throw New System.ArgumentNullException("propGrid")
            End If


            Dim enumGenerate As PropertyEnumerator = Nothing
            Dim enumUpdate As PropertyEnumerator = Nothing

            enumGenerate = GetInitialProperties(propGrid)

            '"General" section - Update
            enumUpdate = propGrid.AppendProperty(enumGenerate, PropertyIdEnumeration.UpDownButton5, "Number of Counts", Me, "NumberOfCounts", "")
            enumUpdate.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            enumUpdate.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

            enumUpdate = propGrid.AppendProperty(enumGenerate, PropertyIdEnumeration.RadioButton, "Direction", Me, "Direction", "")
            enumUpdate.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            enumUpdate.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the row tall enough for one radio button per displayed value, two here.
            enumUpdate.Property.HeightMultiplier = enumUpdate.Property.Value.GetDisplayedValues.Length
            enumUpdate.Property.Comment = "Sets whether the count will be ascending or descending."
            enumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            '"Count By" - Generate.
            enumUpdate = propGrid.AppendSubCategory(enumGenerate, PropertyIdEnumeration.General, "Count By")

            ' Built from the same limits as the validator attribute and formatted for the current
            ' culture, so the text reads like "-999 to 999".
            Dim validCountBy As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            Dim subEnumUpdate As PropertyEnumerator = Nothing

            subEnumUpdate = propGrid.AppendProperty(enumUpdate, PropertyIdEnumeration.General, "Range High", Me, "CountByHigh", "")
            subEnumUpdate.Property.Comment = "Sets the high end of the count-by value range. Valid values: " & validCountBy
            subEnumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            subEnumUpdate = propGrid.AppendProperty(enumUpdate, PropertyIdEnumeration.General, "Range Low", Me, "CountByLow", "")
            subEnumUpdate.Property.Comment = "Sets the low end of the count-by value range. Valid values: " & validCountBy
            subEnumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '"Start At" - Generate.
            enumUpdate = propGrid.AppendSubCategory(enumGenerate, PropertyIdEnumeration.General, "Start At")
            ' Formatted the same way; under a culture with comma group separators this reads
            ' "-9,999 to 9,999".
            Dim validStartAt As String = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
            subEnumUpdate = propGrid.AppendProperty(enumUpdate, PropertyIdEnumeration.General, "Range High", Me, "StartAtHigh", "")
            subEnumUpdate.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & validStartAt
            subEnumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            subEnumUpdate = propGrid.AppendProperty(enumUpdate, PropertyIdEnumeration.General, "Range Low", Me, "StartAtLow", "")
            subEnumUpdate.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & validStartAt
            subEnumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            '"Hints" - Generate
            enumUpdate = propGrid.AppendProperty(enumGenerate, PropertyIdEnumeration.General, "Hints", Me, "Hints", "")
            ' Shows Hints as a list of its seven display strings, None through 100%.
            enumUpdate.Property.Feel = propGrid.GetRegisteredFeel("list")
            enumUpdate.Property.Comment = "Sets the pecentage of solution hints."
            enumUpdate.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            ' "Table" category - Refresh
            enumUpdate = propGrid.AppendProperty(enumGenerate, PropertyIdEnumeration.UpDownButton5, "Cell Size", Me, "CellSize", "")
            enumUpdate.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumUpdate.Property.Comment = "Sets the cell size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
            enumUpdate.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' ElementName is the element name WriteElement writes for this set; the answer bank is
        ''' turned off for this exercise type.
        ''' </summary>
        Public Sub New()
            Me.ElementName = "Numeration.CountingPatterns"
            Name = "Counting Patterns"
            Instructions.Text = "Complete the counting tables."
            HasAnswerBank = False


        End Sub

        ''' <summary>
        ''' Full regeneration: new random value sets first, then each per-set derived step.
        ''' CreateExercises and CreateStructure come last because they build exercises from the
        ''' value sets as those steps leave them.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            GenerateNewData()
            ' Value sets receive NumberOfCounts inside SetHints, so it runs ahead of SetSolutions
            ' and CreateExercises.
            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' After loading, ValueSets already holds what ReadElement read, so no new data, hints or
        ''' instructions are produced; solutions, exercises and layout are rebuilt from the loaded
        ''' sets.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Layout-only path: value sets and exercises are kept, only their formatting and
        ''' dimensions are redone.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub


        ''' <summary>
        ''' Same steps as ExerciseSetGenerate minus GenerateNewData, so a change to NumberOfCounts,
        ''' Direction or Hints is reapplied to the same CountBy/CountFrom pairs.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()

            RefreshStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Copies the settings into locals so range adjustment never changes the stored properties.
        ''' Then it fills ValueSets with NumberOfExercises pairs drawn from the inclusive ranges.
        ''' Example: CountBy 2 to 5 and start 0 to 10 allow 4 × 11 = 44 distinct pairs.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim countByLowCheck As Integer = CountByLow
            Dim countByHighCheck As Integer = CountByHigh
            Dim startAtLowCheck As Integer = StartAtLow
            Dim startAtHighCheck As Integer = StartAtHigh

            Dim i As Integer
            Dim MyValueSet As CountingPatternsValueSet
            Dim Gen As New Random
            Dim times As Integer

            'In case someone tries to set low higher than high
            countByLowCheck = Utilities.CheckMinValue(countByLowCheck, countByHighCheck)
            startAtLowCheck = Utilities.CheckMinValue(startAtLowCheck, startAtHighCheck)

            'Resets the collections so that they are empty.
            ValueSets.Clear()

            ' Counts exercises that had to accept a repeated pair; reset for each generation.
            DuplicateCount = 0

            'Loops once for each exercise.
            For i = 0 To NumberOfExercises - 1
                ' Per-exercise retry counter. A pair matching an earlier one is redrawn, and on
                ' the 1001st consecutive repeat (times = 1000) it is added anyway and counted.
                ' Then times becomes 1001 and the loop ends. Example: the defaults give 81
                ' distinct pairs, so a set of 90 exercises adds at least 9 repeats.
                times = 0
                Do
                    'Creates a new value set.
                    MyValueSet = New CountingPatternsValueSet
                    ' The +1 is needed because Random.Next excludes its upper bound; without it
                    ' the high setting itself could never be drawn.
                    MyValueSet.CountBy = Gen.Next(countByLowCheck, countByHighCheck + 1)
                    MyValueSet.CountFrom = Gen.Next(startAtLowCheck, startAtHighCheck + 1)
                    'Adds the value set to the collection
                    'so long as the value set is not a duplicate.
                    If Not IsDuplicate(MyValueSet) Then
                        ValueSets.Add(MyValueSet)
                        Exit Do
                    Else
                        If times = 1000 Then
                            ValueSets.Add(MyValueSet)
                            DuplicateCount += 1
                        End If
                        times += 1
                    End If
                Loop Until (times > 1000)
            Next

            ' ShowDuplicates is only raised here; this method does not lower it when no repeats
            ' occur.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Linear scan over the sets added so far: a pair is a duplicate only when both CountBy and
        ''' CountFrom match, so the same step from a different start is allowed.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As CountingPatternsValueSet) As Boolean
            Dim i As Integer
            For i = 0 To ValueSets.Count - 1
                If ValueSets.Item(i).CountBy = valueSet.CountBy And ValueSets(i).CountFrom = valueSet.CountFrom Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Sub SetPatternInstructions()
            Dim valueSet As CountingPatternsValueSet
            For Each valueSet In ValueSets
                valueSet.SetPatternInstructions()
            Next
        End Sub

        ''' <summary>
        ''' Copies the set-wide count onto each value set before asking it to choose hints for the
        ''' current Hints percentage.
        ''' </summary>
        Private Sub SetHints()
            Dim valueSet As CountingPatternsValueSet
            For Each valueSet In ValueSets
                valueSet.NumberOfCounts = NumberOfCounts
                valueSet.SetHints(Hints)
            Next
        End Sub

        ''' <summary>
        ''' Direction is copied right before CalculateSolution so each solution follows the current
        ''' ascending or descending setting.
        ''' </summary>
        Private Sub SetSolutions()
            Dim valueSet As CountingPatternsValueSet
            For Each valueSet In ValueSets
                valueSet.Direction = Direction
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch, one exercise per value set in the same order. ExerciseIndex
        ''' is position i, which EditItem uses to address the matching answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            Dim exercise As CountingPatternsExercise
            Dim i As Integer

            Items.Clear()

            For i = 0 To ValueSets.Count - 1
                exercise = New CountingPatternsExercise((ValueSets(i)))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Runs after CreateExercises in every caller here, since Items is replaced there and new
        ''' exercises need their structure built.
        ''' </summary>
        Public Sub CreateStructure()
            Dim exercise As Exercise

            For Each exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Two passes: every exercise first gets fonts, colors, CellSize and number formatting, and
        ''' only then are dimensions calculated for all of them.
        ''' </summary>
        Public Sub RefreshStructure()

            Dim exercise As CountingPatternsExercise

            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each exercise In Items
                exercise.CalculateDimensions()
            Next

        End Sub


        ''' <summary>
        ''' Reorders value sets and exercises with one scrambled index list, so position i in both
        ''' still refers to the same pattern. Clones go into temporary collections first, then are
        ''' cloned again back into the existing ValueSets and Items objects.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim newValueSets As New TCollection(Of CountingPatternsValueSet)
            Dim newItems As New ItemCollection
            Dim shuffledInts As TCollection(Of Integer)

            shuffledInts = Utilities.GetScrambledIntegers(ValueSets.Count)

            Dim i As Integer
            Dim valueSet As CountingPatternsValueSet
            Dim exercise As Exercise

            'Add the objects into new collections in shuffled order.
            For i = 0 To ValueSets.Count - 1
                newValueSets.Add(CType(ValueSets(shuffledInts(i)).Clone, CountingPatternsValueSet))
                newItems.Add(CType(Items(shuffledInts(i)).Clone, Exercise))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each valueSet In newValueSets
                ValueSets.Add(CType(valueSet.Clone, CountingPatternsValueSet))
            Next

            For Each exercise In newItems
                Items.Add(CType(exercise.Clone, Exercise))
            Next

        End Sub

        ''' <summary>
        ''' Writes the ElementName element containing the General-category properties, then base
        ''' content, then a ValueSets wrapper with one child per value set, the layout ReadElement
        ''' reads back.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

            If (writer Is Nothing) Then
                Throw New System.ArgumentNullException("writer")
            End If

            Dim valueSet As CountingPatternsValueSet

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            'Write the value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Options hold only settings and base options, never the value sets, so they can be read
        ''' back without generated data.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If (writer Is Nothing) Then
                Throw New System.ArgumentNullException("writer")
            End If

            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Returns silently on a null iterator. Read value sets are appended to ValueSets without
        ''' clearing it, so any sets already present are kept.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then
                Exit Sub
            End If

            Dim valueSetIterator As XPathNodeIterator
            Dim valueSetPropertyIterator As XPathNodeIterator
            Dim valueSet As CountingPatternsValueSet

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            'Read the value sets
            valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetIterator.MoveNext()

            valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                While valueSetIterator.MoveNext
                    valueSet = New CountingPatternsValueSet
                    valueSetPropertyIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetPropertyIterator)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub


        ''' <summary>
        ''' Returns True only for an exercise item whose Edit returns True; the answer bank entry at
        ''' its ExerciseIndex is then replaced with its newly formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then
                Return False
            End If

            Dim exercise As CountingPatternsExercise = CType(item, CountingPatternsExercise)
            Dim result As Boolean = exercise.Edit

            If result = True Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If

            Return False

        End Function

        Public Overrides Function Clone() As Object
            Dim ce As New CountingPatterns()
            ' MemberwiseClone shares reference fields, so _valueSets is replaced with a cloned
            ' collection to keep the copy's value sets separate before the copy goes through the
            ' base Clone.
            ce = CType(MemberwiseClone(), CountingPatterns)
            ce._valueSets = CType(ValueSets.Clone, TCollection(Of CountingPatternsValueSet))
            ce = CType(MyBase.Clone(ce), CountingPatterns)
            Return ce
        End Function
#End Region

    End Class
End Namespace
