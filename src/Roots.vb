' Builds a worksheet of root exercises, each pairing a number with a root degree from 2 to 6, and
' exposes its settings through a property grid. GenerateNewData fills ValueSets, SetSolutions
' computes each rounded solution, CreateExercises wraps every value set in a RootsExercise at the
' same index in Items, and CreateStructure and RefreshStructure lay those exercises out. ValueSets
' and Items are kept in step by position, and Shuffle and EditItem depend on that pairing.
' WriteElement and ReadElement store and reload the value sets, so SetupAfterOpen can rebuild
' exercises without generating new numbers.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports VisualHint.SmartPropertyGrid

Public Class Roots
    Inherits ExerciseSet

#Region "Private Variables"
    ''' <summary>
    ''' Source data for the exercises; Items is rebuilt from this collection, so changing it without
    ''' calling CreateExercises leaves the two out of step.
    ''' </summary>
    Private _valueSets As New TCollection(Of RootsValueSet)
    ''' <summary>
    ''' Holds the root selections as a flag combination that GetSelectedRootsArray decodes into
    ''' degrees.
    ''' </summary>
    Private _roots As RootTypeEnumerations = RootTypeEnumerations.Two
    ''' <summary>
    ''' Default range is 1 to 999; the grid validator accepts 0 to 999999 for both ends.
    ''' </summary>
    Private _rangeHigh As Int32 = 999
    Private _rangeLow As Int32 = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    Private _nonFractional As Boolean = True
    Private _roundAnswersTo As DecimalRoundingWithNoneEnumeration = DecimalRoundingWithNoneEnumeration.RoundTo4
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Returns the live collection rather than a copy, so callers can add to or clear the generated
    ''' data directly.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of RootsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The five labels map to the flag bits read by GetSelectedRootsArray, in order from bit value
    ''' 1 (square) to 16 (sixth root).
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"2 - Square", "3 - Cube", "4", "5", "6"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property Roots() As RootTypeEnumerations
        Get
            Return _roots
        End Get
        Set(ByVal value As RootTypeEnumerations)
            _roots = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999)> _
    Public Property RangeHigh() As Int32
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Int32)
            _rangeHigh = value
        End Set
    End Property
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999), _
    System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Int32
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Int32)
            _rangeLow = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"", ""}), _
    System.ComponentModel.Browsable(True)> _
    Public Property NonFractional() As Boolean
        Get
            Return _nonFractional
        End Get
        Set(ByVal value As Boolean)
            _nonFractional = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"Do Not Round", "1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"}), _
    System.ComponentModel.Browsable(True)> _
    Public Property RoundAnswersTo() As DecimalRoundingWithNoneEnumeration
        Get
            Return _roundAnswersTo
        End Get
        Set(ByVal value As DecimalRoundingWithNoneEnumeration)
            _roundAnswersTo = value
        End Set
    End Property
#End Region

#Region " Named Properties "
    ''' <summary>
    ''' Appends this set's editable settings after the shared initial properties and before the
    ''' shared final ones; the property name strings must match the public properties above because
    ''' the grid binds to them by name.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        Dim initialProperties As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        initialProperties = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Answer Lines is the only setting here tagged DocumentRefresh; every other one below is
        ' tagged ExerciseSetGenerate.
        prop.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.CheckBox, "Roots", Me, "Roots", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Gives the check box list one row per displayed value, so the five root labels produce a
        ' height multiplier of 5.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the root values to find. NOTE: If no roots are selected, the activity will default to the square root."

        ' Formats the validator bounds with the current culture, giving for example "0 to 999,999"
        ' under an English culture.
        Dim validValues As String = CInt(0).ToString("N0", CultureInfo.CurrentCulture) & " to " & CInt(999999).ToString("N0", CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.CheckBox, "Non Fractional Solutions", Me, "NonFractional", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets whether questions will resolve to decimal values."

        prop = propGrid.AppendProperty(initialProperties, PropertyIdEnumeration.General, "Round Answers", Me, "RoundAnswersTo", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("list")
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Determines how many decimal places the answers are rounded to."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets the element name used by WriteElement and turns on the answer bank that EditItem
    ''' updates.
    ''' </summary>
    Public Sub New()
        ElementName = "Roots"
        Name = "Roots"
        Instructions.Text = "Calculate the root of each value."
        HasAnswerBank = True
    End Sub
#End Region

#Region "Static Properties/Methods"

#End Region

#Region "Shared Methods"

#End Region

#Region "Public Methods"
#Region "Setup the Book"
    ''' <summary>
    ''' Order matters: solutions need the new value sets, exercises are built from those value sets,
    ''' and structure is built from the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        Me.CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Skips GenerateNewData because the value sets were already loaded by ReadElement; solutions
    ''' are recomputed from them and the layout is rebuilt before the base class applies the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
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
    ''' Recomputes solutions for the existing value sets, for example after RoundAnswersTo changes,
    ''' without drawing new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises random value and root pairs, retrying to avoid repeats and counting
    ''' the repeats it has to accept.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim lowValue As Int32 = Me.RangeLow
        Dim ranges As TCollection(Of DigitRange)
        Dim dupe As Boolean
        Dim testValue As Int32
        Dim i As Int32
        Dim j As Int32
        Dim testRoot As Int32
        Dim highValue As Int32 = Me.RangeHigh
        Dim SelectedRootsArray As New ArrayList
        Dim selectedRoot As Int32

        SelectedRootsArray = GetSelectedRootsArray()
        ' GetSelectedRootsArray falls back to the square root, so the list is never empty in
        ' practice.
        If SelectedRootsArray.Count = 0 Then Return ' This should never occur

        lowValue = Utilities.CheckMinValue(lowValue, highValue)
        ranges = Utilities.SetRanges(lowValue, highValue)
        ' Starts from an empty list and a zero repeat count so a regeneration replaces the
        ' previous data entirely.
        _valueSets.Clear()
        DuplicateCount = 0
        Dim valueSet As RootsValueSet
        For i = 0 To NumberOfExercises - 1
            ' Can't have duplicate exercises
            For samenessCount As Int32 = 0 To 1000
                ' The random result is used directly as an index into the selected root list.
                selectedRoot = Utilities.GetRandomInteger(0, SelectedRootsArray.Count)
                testRoot = CInt(SelectedRootsArray.Item(selectedRoot))

                If NonFractional = False Then
                    testValue = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                Else
                    ' With NonFractional set, the value comes from a helper that receives the
                    ' chosen root, unlike the plain distributed draw above.
                    testValue = Utilities.GetNonFractionalRootValue(lowValue, highValue, Distribution, ranges, testRoot)
                End If

                ' For the first exercise this loop does not run, so dupe keeps its earlier value,
                ' which is False at that point.
                For j = 0 To i - 1
                    If testValue = ValueSets(j).NumericValue And _
                        testRoot = ValueSets(j).Root Then
                        dupe = True
                        Exit For
                    Else
                        dupe = False
                    End If
                Next

                If dupe = False Then
                    valueSet = New RootsValueSet
                    valueSet.NumericValue = testValue
                    valueSet.Root = testRoot
                    Me.ValueSets.Add(valueSet)
                    Exit For
                Else
                    ' On the last attempt the repeated pair is kept anyway so the set still
                    ' reaches NumberOfExercises entries, and the repeat is counted.
                    If samenessCount = 1000 Then
                        valueSet = New RootsValueSet
                        valueSet.NumericValue = testValue
                        valueSet.Root = testRoot
                        Me.ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
            Next
        Next

        ' ShowDuplicates is only ever set here, never cleared.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Decodes Roots as bit flags: 1 adds 2, 2 adds 3, 4 adds 4, 8 adds 5 and 16 adds 6. For
    ''' example, flags 5 (1 + 4) yield square and fourth roots, and flags 31 yield all five; a value
    ''' matching none of the cases yields only the square root.
    ''' </summary>
    Private Function GetSelectedRootsArray() As ArrayList
        Dim rootFlags As Int32
        Dim selectedRootsArray As New ArrayList
        rootFlags = CInt(Me.Roots)

        Select Case rootFlags
            Case 1, 3, 5, 7, 9, 11, 13, 15, 17, 19, 21, 23, 25, 27, 29, 31
                selectedRootsArray.Add(2)
        End Select

        Select Case rootFlags
            Case 2, 3, 6, 7, 10, 11, 14, 15, 18, 19, 22, 23, 26, 27, 30, 31
                selectedRootsArray.Add(3)
        End Select

        Select Case rootFlags
            Case 4, 5, 6, 7, 12, 13, 14, 15, 20, 21, 22, 23, 28, 29, 30, 31
                selectedRootsArray.Add(4)
        End Select

        Select Case rootFlags
            Case 8, 9, 10, 11, 12, 13, 14, 15, 24, 25, 26, 27, 28, 29, 30, 31
                selectedRootsArray.Add(5)
        End Select

        Select Case rootFlags
            Case 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31
                selectedRootsArray.Add(6)
        End Select

        If selectedRootsArray.Count = 0 Then selectedRootsArray.Add(2)

        Return selectedRootsArray
    End Function

    ''' <summary>
    ''' Passes the rounding choice as its integer value to each value set before it computes its own
    ''' solution.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As RootsValueSet In ValueSets
            vs.RoundSolutionTo = CInt(RoundAnswersTo)
            vs.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, giving each exercise the index of its value set; EditItem later
    ''' uses that index to update the answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim item_ As RootsExercise

        Me.Items.Clear()
        For i = 0 To ValueSets.Count - 1
            item_ = New RootsExercise(Me.ValueSets.Item(i))
            item_.ExerciseIndex = i
            Me.Items.Add(item_)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim item_ As Exercise
        For Each item_ In Me.Items
            item_.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Each item is cast to RootsExercise by the loop, so Items must hold only the exercises
    ''' CreateExercises builds.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim item_ As RootsExercise
        For Each item_ In Me.Items
            ' Applies fonts and colours first, then numbering, then measures, so dimensions
            ' reflect the new formatting.
            item_.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            item_.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            item_.CalculateDimensions()
            item_.SetAnswerLineVisibility(Me.AnswerLine)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Uses a single scrambled index list for both collections, so the value set and exercise at
    ''' each position stay paired after reordering.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledSets As New TCollection(Of RootsValueSet)
        Dim scrambledItems As New ItemCollection
        Dim sortArray As TCollection(Of Int32) = ZallaLor.MathResourceStudio.Math.Utilities.GetScrambledIntegers(_valueSets.Count)

        For i As Int32 = 0 To _valueSets.Count - 1
            scrambledSets.Add(CType(Me.ValueSets.Item(sortArray(i)).Clone(), RootsValueSet))
            scrambledItems.Add(CType(Me.Items(sortArray(i)).Clone(), Exercise))
        Next

        ' The originals are cleared only after every clone has been made, so reading from them
        ' above is unaffected.
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each vs As RootsValueSet In scrambledSets
            Me.ValueSets.Add(CType(vs.Clone(), RootsValueSet))
        Next
        For Each item As Exercise In scrambledItems
            Me.Items.Add(CType(item.Clone(), Exercise))
        Next
    End Sub

    ''' <summary>
    ''' Writes this set's General properties, then the base content, then a ValueSets element
    ''' holding one child per value set; ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As RootsValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves settings only, without value sets, under an Options element.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores settings, then locates the first ValueSets descendant and reads each of its child
    ''' elements as one value set, appending it to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim children As XPathNodeIterator
        Dim valueSetsArray As XPathNodeIterator
        valueSetsArray = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsArray.MoveNext()
        valueSetsArray = valueSetsArray.Current.SelectChildren(XPathNodeType.Element)

        ' With no saved value sets nothing is added, and exercises built afterwards will be empty.
        If valueSetsArray.Count > 0 Then
            While valueSetsArray.MoveNext()
                Dim vs As New RootsValueSet
                children = valueSetsArray.Current.SelectChildren(XPathNodeType.Element)
                vs.ReadXml(children)
                Me.ValueSets.Add(vs)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns False for a missing or non-exercise item, since Nothing converts to False, and also
    ''' when the edit is not accepted, because the function then falls through to its default.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return Nothing
        Dim thisItem As RootsExercise = CType(item, RootsExercise)

        If thisItem.Edit() Then
            ' Writes the edited solution into the answer bank at the exercise's own index, which
            ' matches its position from CreateExercises.
            AnswerBank.ChangeAnswerBank(thisItem.ExerciseIndex, thisItem.AcquireFormattedSolution)
            Return True
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the value set collection is replaced with a
    ''' cloned one to keep the copy from sharing it; the base class then copies its own state onto
    ''' the new set.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newSet As Roots

        newSet = CType(Me.MemberwiseClone(), Roots)
        newSet._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of RootsValueSet))

        newSet = CType(MyBase.Clone(newSet), Roots)

        Return newSet
    End Function
#End Region

End Class
