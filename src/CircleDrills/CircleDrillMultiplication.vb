' Defines a multiplication circle-drill exercise set: a target number in the center and ten
' surrounding numbers per exercise, drawn at random from a configurable range. Generation runs in
' a fixed order: GenerateNewData fills ValueSets, SetSolutions stamps each set as multiplication
' and computes its answers, CreateExercises builds one exercise per value set, and CreateStructure
' lays each one out. ValueSets and Items are shared state kept in parallel, so index N in one
' matches index N in the other. Settings are exposed through a property grid and are saved to and
' read from XML together with the value sets.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math

Namespace CircleDrills
Public Class CircleDrillMultiplication
    Inherits DocData.ExerciseSet
'---------------------------------------------------------------------------------------------
#Region "                                Class Variables & Props"
#Region "                        Class Variables"
    ''' <summary>
    ''' Holds one value set per exercise; ValueSets returns this same instance, so callers that
    ''' clear or add to it change the set's data directly.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleDrillValueSet)
    ''' <summary>
    ''' Copied into every generated value set as its center value, so all exercises in one set share
    ''' the same target.
    ''' </summary>
    Private _target As Decimal = 10D
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Kept as text, not a number, because the decimal-places editor works on strings; it is passed
    ''' unchanged to the helper that builds the decimal multipliers.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' The default of 300 lies inside the 100–700 bounds set by the validator below.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300
#End Region
#Region "                        Class Properties"
    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    <Browsable(True)> _
    Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(value As Decimal)
            _target = value
        End Set
    End Property
    ''' <summary>
    ''' The attribute bounds of -999 to 999 match the range text that GetProperties shows for
    ''' RangeHigh and RangeLow.
    ''' </summary>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
     Browsable(True)> _
    Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {-999, 999}), _
     Browsable(True)> _
    Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"}), _
     Browsable(True)> _
    Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
        Browsable(True), _
        Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor))> _
    Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {100, 700}), _
     Browsable(True)> _
    Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal Value As Integer)
            _circleDrillDisplaySize = Value
        End Set
    End Property
#End Region
#End Region
'---------------------------------------------------------------------------------------------
#Region "                                Class Generic Overrides"
    ''' <summary>
    ''' Builds the grid rows between the base class's initial and final properties, so the derived
    ''' rows appear in the order they are appended here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnumerator As PropertyEnumerator = Nothing
        Dim propEnumDerived As PropertyEnumerator = Nothing
        'Initialize and add any properties defined before the derived class.
        propEnumerator = GetInitialProperties(propGrid)
        ' Formats the limits with group separators for the current culture, so in an English
        ' culture the comment reads "-9,999 to 9,999".
        Dim lowText As String = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim highText As String = (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim validRange As String = lowText & " to " & highText
        'Add derived class properties here.
        'Target
        propEnumDerived = propGrid.AppendProperty(propEnumerator, PropertyIdEnumeration.General, "Target Number", Me, "Target", "")
        ' Target gets a wider bound (±9999) than the range limits (±999), and the grid validator
        ' here is set in code, not through an attribute.
        propEnumDerived.Property.Value.Validator = New PropertyValidatorMinMax(New Decimal(-9999), New Decimal(9999))
        propEnumDerived.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumDerived.Property.Comment = "Sets the target value in the center of the circle. " & _
            "Decimal values are allowed. " & _
            "Valid range: " & validRange
        'RangeHigh
        lowText = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        highText = (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ' RangeLow reuses this validRange string, so both range rows show the same ±999 text.
        validRange = lowText & " to " & highText
        propEnumDerived = propGrid.AppendProperty(propEnumerator, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnumDerived.Property.Comment = "Sets the high end of the value range. " & _
                                         "Valid range: " & validRange
        propEnumDerived.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'RangeLow
        propEnumDerived = propGrid.AppendProperty(propEnumerator, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnumDerived.Property.Comment = "Sets the low end of the value range. " & _
                                         "Valid range: " & validRange
        propEnumDerived.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Distribution
        propEnumDerived = propGrid.AppendProperty(propEnumerator, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propEnumDerived.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumDerived.Property.Value.Look = New PropertyRadioButtonLook()
        ' Makes the row as tall as the number of displayed options, so every radio button is
        ' visible.
        propEnumDerived.Property.HeightMultiplier = propEnumDerived.Property.Value.GetDisplayedValues().Length
        propEnumDerived.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnumDerived.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Decimals
        propEnumDerived = propGrid.AppendProperty(propEnumerator, 8001, "Decimals", Me, "Decimals", "")
        propEnumDerived.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnumDerived.Property.Comment = "Sets the number of decimal places in each number."
        'CircleDrillDisplaySize
        propEnumDerived = propGrid.AppendProperty(propEnumerator, PropertyIdEnumeration.UpDownButton5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
        propEnumDerived.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Unlike the other rows, this one is tagged DocumentRefresh, not ExerciseSetGenerate, so
        ' changing the size is handled apart from value generation.
        propEnumDerived.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        propEnumDerived.Property.Comment = "Sets the diameter of the circle drill in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
            "Valid values: 100 - 700."
        'Add final properties at this level.
        GetFinalProperties(propGrid)
    End Sub
#End Region
'---------------------------------------------------------------------------------------------
#Region "                                Class Construction"
    Public Sub New()
        Me.ElementName = "CircleDrills.CircleDrillMultiplication"
        Me.Name = "Circle Drills Multiplication"
        ' A new set starts with two exercises, and GenerateNewData builds one value set for each.
        Me.NumberOfExercises = 2
        Me.Instructions.Text = "Multiply."
        Me.HasAnswerBank = False
    End Sub
#End Region
'---------------------------------------------------------------------------------------------
#Region "                                Class Specific Overrides"
#Region "                        Generate"
    Public Overrides Sub ExerciseSetGenerate()
        'Reminder: If the exercise set requires values to be generated, insert code here to do that then call the base class generate.
        'If the exercise set has a structure that is dependent on the values that can change, insert code here to do that then call the base class generate.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        ' The base class runs only after exercises and their structure exist for the new data.
        MyBase.ExerciseSetGenerate()
    End Sub
#End Region
#Region "                        SetupAfterOpen"
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'SetSolutions must be executed before the structure is created because the exercises rely on solutions being current.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        ' Restores fonts, colors and size on the rebuilt exercises before the base class finishes
        ' opening.
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub
#End Region
#Region "                        Refresh"
    Public Overrides Sub Refresh()
        ' The base refresh runs first, and this class's formatting is then applied on top of it.
        MyBase.Refresh()
        RefreshStructure()
    End Sub
#End Region
#Region "                        Update"
    Public Overrides Sub ExerciseSetUpdate()
        ' Only the solutions are recomputed; exercises and structure are not rebuilt here.
        SetSolutions()
        'If the exercise set has a structure that is dependent on the values that can change, insert code here to do that then call the base class generate.

        MyBase.ExerciseSetUpdate()
    End Sub
#End Region
#Region "                        GenerateNewData"
    Public Overrides Sub GenerateNewData()
        'Get the shared ranges
        Dim lowValue As Integer = Me.RangeLow
        Dim highValue As Integer = Me.RangeHigh
        Dim ranges As TCollection(Of Math.DigitRange)
        Dim newValue As Decimal
        Dim multipliers() As Decimal
        Dim alreadyExists As Boolean
        ' Declared once, outside the exercise loop, and emptied at the start of each exercise.
        Dim values() As Decimal = Nothing

        ' The low value is checked against the high value before the ranges are built, so later
        ' random draws use the checked pair.
        lowValue = Utilities.CheckMinValue(lowValue, highValue)
        ranges = Utilities.SetRanges(lowValue, highValue)

        ' Builds 100 multipliers from the decimal setting; each drawn integer is scaled by one of
        ' them picked at random.
        multipliers = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        'Clear the old data and reset the duplicate count
        ValueSets.Clear()
        ' Reset together with ValueSets so counts start fresh for the new data.
        DuplicateCount = 0

        Dim newValueSet As CircleDrillValueSet
        'Generate the new data
        'Generate each problem
        For exercise As Integer = 0 To NumberOfExercises - 1
            newValueSet = New CircleDrillValueSet
            ' Empties the array for each exercise, so duplicates are checked only within one set,
            ' never across sets.
            values = Nothing
            newValueSet.Target = Me.Target
            'Generate each number in the value set
            For numberIndex As Integer = 0 To 9
                ' Starts as True so that, if every retry below finds a duplicate, the fallback
                ' after the loop still stores a value.
                alreadyExists = True

                ' Allows up to 101 attempts (0 to 100) to find a value that is not already in this
                ' set.
                For counter1 As Integer = 0 To 100
                    'Get a random number within the range
                    newValue = Utilities.GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                    'Make the decimal
                    newValue *= multipliers(Utilities.GetRandomCounter100)
                    'If it is not already in the set, save it
                    If IsDuplicate(newValue, values) = False Then
                        ' Grows the array to exactly numberIndex + 1 items; because slots are
                        ' filled in order, no gaps appear.
                        ReDim Preserve values(numberIndex)
                        values(numberIndex) = newValue
                        alreadyExists = False
                        Exit For
                    End If
                Next
                'If past the duplicate count, keep it anyways
                If alreadyExists Then
                    ' Keeps the last draw even though it repeats; if the range and decimal setting
                    ' allow fewer than ten distinct values, the later slots must hold repeats.
                    ReDim Preserve values(numberIndex)
                    values(numberIndex) = newValue
                End If
            Next
            ' Each value set ends up with exactly ten values.
            newValueSet.AddValues(values)
            ValueSets.Add(newValueSet)
        Next
    End Sub
    ''' <summary>
    ''' Returns True as soon as one element equals newValue; with a null array or no match it falls
    ''' through to the default return value, False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean
        If values IsNot Nothing Then
            For cnt As Integer = 0 To values.Length - 1
                If newValue = values(cnt) Then Return True
            Next
        End If
    End Function
#End Region
#Region "                        SetSolutions"
    ''' <summary>
    ''' Runs after generation, after loading and on update, so every set's operation and solution
    ''' match its current values before exercises use them.
    ''' </summary>
    Private Sub SetSolutions()
        'After generating all the value sets, loop through all the value sets and set defaults.
        For Each valueSet As CircleDrillValueSet In ValueSets
            valueSet.Operation = OperationsEnumeration.Multiplication
            valueSet.CalculateSolution()
        Next
    End Sub
#End Region
#Region "                        CreateExercises"
    ''' <summary>
    ''' Discards all existing items and rebuilds one exercise per value set, setting ExerciseIndex
    ''' to the set's position so later edits can update the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        'Clear the current exercises
        Items.Clear()
        'Loop through all the value sets and create the exercise for that set.
        For cnt As Integer = 0 To ValueSets.Count - 1
            Dim newExercise As New CircleDrillExercise(ValueSets(cnt), OperationsEnumeration.Multiplication)
            newExercise.ExerciseIndex = cnt
            'Add it to the collection
            Items.Add(newExercise)
        Next
    End Sub
#End Region
#Region "                        CreateStructure"
    Public Sub CreateStructure()
        ' Each exercise builds its own layout; this loop only visits them in order.
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub
#End Region
#Region "                        RefreshStructure"
    Public Sub RefreshStructure()
        ' The typed loop variable converts each item to CircleDrillExercise; CreateExercises adds
        ' only that type.
        For Each exercise As CircleDrillExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ' Dimensions are computed last because they depend on the font and size just applied.
            exercise.CalculateDimensions()
        Next
    End Sub
#End Region
#Region "                        Shuffle"
    ''' <summary>
    ''' Reorders value sets and exercises with the same scrambled index, so each exercise stays
    ''' paired with its value set.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'Shuffle the value sets
        Dim newIndex As Integer
        Dim shuffledValueSet As New TCollection(Of CircleDrillValueSet)
        Dim shuffledItems As New Items.ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer)
        'Scramble the integers
        scrambledIntegers = Utilities.GetScrambledIntegers(ValueSets.Count)
        'Reindex the valuesets
        For cnt As Integer = 0 To ValueSets.Count - 1
            'Get the new index
            newIndex = scrambledIntegers(cnt)
            ' Works from clones, so clearing the originals below does not affect the shuffled
            ' copies.
            shuffledValueSet.Add(CType(ValueSets(newIndex).Clone, CircleDrillValueSet))
            'Copy the exercise at the new index
            shuffledItems.Add(CType(Items(newIndex).Clone, Items.Exercise))
        Next
        'Clean up the originals
        ValueSets.Clear()
        ' The copies are cloned once more on the way back in, so the stored objects are not the
        ' ones held in the temporary lists.
        Items.Clear()
        For Each valueSet As CircleDrillValueSet In shuffledValueSet
            ValueSets.Add(CType(valueSet.Clone, CircleDrillValueSet))
        Next
        For Each exercise As Items.Exercise In shuffledItems
            Items.Add(CType(exercise.Clone, Items.Exercise))
        Next
    End Sub
#End Region
#Region "                        Serialization Methods"
    ''' <summary>
    ''' Writes the settings, then the base-class data, then a ValueSets element holding each set,
    ''' all inside one element named by ElementName; ReadElement reads in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)
        'Write out the exercise set class props
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As CircleDrillValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        ' Closes the outer element opened at the start of this method, after the ValueSets element
        ' has been closed.
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves only the settings and the base-class options, with no generated values.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' A null iterator is ignored without raising an error, unlike the write methods, which throw
    ''' on a null writer.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        'Read in the value sets
        Dim valueSetsIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsIterator.MoveNext()
        Dim valueSetIterator As Xml.XPath.XPathNodeIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        ' With no value-set children, the method returns and ValueSets keeps whatever it already
        ' holds.
        If valueSetIterator.Count = 0 Then Exit Sub
        While valueSetIterator.MoveNext
            Dim valueSet As New CircleDrillValueSet()
            'Read in the value sets
            Dim pointsIterator As Xml.XPath.XPathNodeIterator = valueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            ' Each value set reads its own child elements, so its format is handled inside
            ' CircleDrillValueSet.
            valueSet.ReadXml(pointsIterator)
            'Add the value set to the list
            ValueSets.Add(valueSet)
        End While
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region
#Region "                        Edit"
    ''' <summary>
    ''' Returns True only when an exercise item was edited; in every other case it falls through to
    ''' the default, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As CircleDrillExercise = CType(item, CircleDrillExercise)
            If exercise.Edit Then
                ' Sends the edited solution to the answer bank at the exercise's index, keeping
                ' the answer bank in step with the changed exercise.
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function
#End Region
#Region "                        Clone"
    Public Overrides Function Clone() As Object
        'Duplicate the passed in item so original is unchanged.
        Dim copyStyleOverride As CircleDrillMultiplication = CType(Me.MemberwiseClone, CircleDrillMultiplication)
        copyStyleOverride._valueSets = CType(Me.ValueSets.Clone, TCollection(Of CircleDrillValueSet))
        ' Passes the copy to the base class's Clone overload, which returns the object that this
        ' method then gives back.
        copyStyleOverride = CType(Clone(copyStyleOverride), CircleDrillMultiplication)
        Return copyStyleOverride
    End Function
#End Region
#End Region
End Class
End Namespace
