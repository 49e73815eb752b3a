' Builds worksheets of metric conversion exercises from the units the user has ticked in three
' categories: length, mass and capacity. Generation runs in a fixed order: set the litre symbol
' case, draw one value set per exercise (a value, a source unit and a target unit), compute the
' solutions, wrap each value set in an exercise, then lay the exercises out. ValueSets and the
' exercises in Items stay aligned by index, and Measures holds the unit catalogue whose Checked
' flags decide which units can be drawn. Both collections are written to XML and read back. After
' a read, SetupAfterOpen rebuilds the exercises from the stored value sets instead of drawing new
' ones.
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.MyCollections
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties
Imports System.Xml
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Collections.Generic
Imports System.ComponentModel

''' <summary>
''' Exercise set for metric unit conversions. It owns the unit catalogue, the generated value sets
''' and the exercises built from them, and it overrides the base set's generate, refresh, shuffle,
''' edit, clone and XML hooks.
''' </summary>
Public Class MetricMeasure
    Inherits ExerciseSet

    ''' <summary>
    ''' Random source for the category, the direction and the unit choices in GetUnitPairs and
    ''' GetUnitPair. Numeric values come from GetRandomLong instead.
    ''' </summary>
    Dim MyRandom As New Random

#Region " Properties "
    ''' <summary>
    ''' Holds one entry per exercise. After CreateExercises, entry i backs Items(i), and these
    ''' entries are what WriteElement saves.
    ''' </summary>
    Private _valueSets As New TCollection(Of MetricMeasureValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of MetricMeasureValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The setter below discards whatever is assigned and stores an empty string. The actual unit
    ''' selection lives in the Checked flags of Measures.
    ''' </summary>
    Private _selectMeasures As String = String.Empty
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectMeasures() As String
        Get
            Return _selectMeasures
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectMeasures = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the three categories in the order LoadMeasures adds them: Length, Mass, Capacity.
    ''' ChangeLitreFormat, the XML readers, Clone and the selector dialog all address categories and
    ''' units by position, so this order and the unit order inside each category must not change.
    ''' </summary>
    Private _measures As New TCollection(Of MetricMeasuresCategory)
    Public ReadOnly Property Measures() As TCollection(Of MetricMeasuresCategory)
        Get
            Return _measures
        End Get
    End Property

    ''' <summary>
    ''' Upper end of the integer range fed to GetRandomLong. The grid validator limits it to 1
    ''' through 9,999,999. Nothing here checks it against RangeLow; GenerateNewData passes the low
    ''' end through CheckMinValue first.
    ''' </summary>
    Private _rangeHigh As Long = 99
    <PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999L), Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower end of the integer range, with the same 1 through 9,999,999 grid limits as RangeHigh.
    ''' </summary>
    Private _rangeLow As Long = 10
    <Browsable(True), PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed straight to GetRandomLong to pick between a normal and a balanced spread across the
    ''' range.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <PropertyValueDisplayedAs("Normal", "Balanced"), Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text and handed to AcquireDecimalMultipliers. The integer initializer converts to
    ''' the string "0".
    ''' </summary>
    Private _decimals As String = 0
    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' When true, each drawn integer goes through RoundToHighestValue before it is scaled by a
    ''' decimal multiplier.
    ''' </summary>
    Private _round As Boolean
    <PropertyValueDisplayedAs("", ""), Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property

    ''' <summary>
    ''' Read once per pair in GetUnitPairs. Mixed flips a coin for each pair, so one worksheet can
    ''' hold both directions.
    ''' </summary>
    Private _conversionDirection As MetricConversionDirectionEnumeration = MetricConversionDirectionEnumeration.SmallLarge
    <PropertyValueDisplayedAs("Small to Large", "Large to Small", "Mixed"), Browsable(True)> _
    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal Value As MetricConversionDirectionEnumeration)
            _conversionDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' Applied to the capacity unit symbols by ChangeLitreFormat, which only runs at the start of
    ''' ExerciseSetGenerate.
    ''' </summary>
    Private _literFormat As MetricLiterFormatEnumeration = MetricLiterFormatEnumeration.Uppercase
    <Browsable(True), PropertyValueDisplayedAs("Lowercase", "Uppercase")> _
    Public Property LiterFormat() As MetricLiterFormatEnumeration
        Get
            Return _literFormat
        End Get
        Set(ByVal Value As MetricLiterFormatEnumeration)
            _literFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's rows between the shared rows from GetInitialProperties and
    ''' GetFinalProperties. Each row binds to a member by its name as a string, so renaming a
    ''' property above means updating the matching string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim enumerator As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        enumerator = GetInitialProperties(propGrid)

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        ' Answer Lines is the only row here tagged DocumentRefresh. Every other row is tagged
        ' ExerciseSetGenerate.
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Determines whether an answer line is provided for each exercise."

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.ButtonEditElementExtra1, "Units of Measure", Me, "SelectMeasures", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Selects the active metric units."

        ' The validator range is formatted in the current culture for the two range comments. For
        ' example, an en-US culture gives "1 to 9,999,999".
        Dim min As String = 1.ToString("N0", CultureInfo.CurrentCulture)
        Dim join As String = " to "
        Dim max As Integer = 9999999
        Dim range As String = min & join & max.ToString("N0", CultureInfo.CurrentCulture)
        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' The row height is set to the number of displayed choices, which is two for Normal and
        ' Balanced, so each radio button gets its own line.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
        p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumerator, 8001, "Decimals", Me, "Decimals", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of decimal places in each number."

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        p.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.General, "Conversion Direction", Me, "ConversionDirection", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Sets the direction of the conversion."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.General, "Litre Symbol Format", Me, "LiterFormat", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("list")
        p.Property.Comment = "Sets the case of the symbol for litre."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The constructor loads the default catalogue, so Measures always holds all three categories
    ''' before any XML read or clone copies state into it by position.
    ''' </summary>
    Public Sub New()
        ElementName = "MetricMeasure"
        Name = "Metric Weights and Measures"
        Instructions.Text = "Convert the given measures to new units."
        HasAnswerBank = True

        LoadMeasures()
    End Sub

    ''' <summary>
    ''' Builds the default catalogue: only Length is checked, and within it only mm and cm. Level is
    ''' the unit's power of ten over the category's smallest unit. For example, 1 km = 10^6 mm, so
    ''' km has Level 6, and 1 t = 10^9 mg, so the tonne has Level 9. Units are added in ascending
    ''' Level, and GetUnitPair relies on that order to tell the smaller unit from the larger one.
    ''' </summary>
    Private Sub LoadMeasures()
        Dim category As New MetricMeasuresCategory
        category.Name = "Length"
        category.Checked = True
        Dim unit1 As New MetricMeasuresUnit
        unit1.Name = "mm (millimetre)"
        unit1.Abbreviation = "mm"
        unit1.Checked = True
        unit1.Level = 0
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "cm (centimetre)"
        unit1.Abbreviation = "cm"
        unit1.Checked = True
        unit1.Level = 1
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "dm (decimetre)"
        unit1.Abbreviation = "dm"
        unit1.Level = 2
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "m (metre)"
        unit1.Abbreviation = "m"
        unit1.Level = 3
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "dam (decametre)"
        unit1.Abbreviation = "dam"
        unit1.Level = 4
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "hm (hectometre)"
        unit1.Abbreviation = "hm"
        unit1.Level = 5
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "km (kilometre)"
        unit1.Abbreviation = "km"
        unit1.Level = 6
        category.Units.Add(unit1)
        Me.Measures.Add(category)

        category = New MetricMeasuresCategory
        category.Name = "Mass"
        unit1 = New MetricMeasuresUnit
        unit1.Name = "mg (milligram)"
        unit1.Abbreviation = "mg"
        unit1.Level = 0
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "cg (centigram)"
        unit1.Abbreviation = "cg"
        unit1.Level = 1
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "dg (decigram)"
        unit1.Abbreviation = "dg"
        unit1.Level = 2
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "g (gram)"
        unit1.Abbreviation = "g"
        unit1.Level = 3
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "dag (decagram)"
        unit1.Abbreviation = "dag"
        unit1.Level = 4
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "hg (hectogram)"
        unit1.Abbreviation = "hg"
        unit1.Level = 5
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "kg (kilogram)"
        unit1.Abbreviation = "kg"
        unit1.Level = 6
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "t (tonne)"
        unit1.Abbreviation = "t"
        unit1.Level = 9
        category.Units.Add(unit1)
        Me.Measures.Add(category)

        category = New MetricMeasuresCategory
        category.Name = "Capacity"
        unit1 = New MetricMeasuresUnit
        unit1.Name = "mL (millilitre)"
        unit1.Abbreviation = "mL"
        unit1.Level = 0
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "cL (centilitre)"
        unit1.Abbreviation = "cL"
        unit1.Level = 1
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "dL (decilitre)"
        unit1.Abbreviation = "dL"
        unit1.Level = 2
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "L (litre)"
        unit1.Abbreviation = "L"
        unit1.Level = 3
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "daL (decalitre)"
        unit1.Abbreviation = "daL"
        unit1.Level = 4
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "hL (hectolitre)"
        unit1.Abbreviation = "hL"
        unit1.Level = 5
        category.Units.Add(unit1)
        unit1 = New MetricMeasuresUnit
        unit1.Name = "kL (kilolitre)"
        unit1.Abbreviation = "kL"
        unit1.Level = 6
        category.Units.Add(unit1)
        Me.Measures.Add(category)
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The order matters. The litre case must be set before GenerateNewData copies abbreviations
    ''' out of Measures. Solutions need the value sets, and the exercises wrap the value sets before
    ''' their structure can be built.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ChangeLitreFormat()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used after a file is read. The stored value sets only need FormatValues, not new random data
    ''' or recalculated solutions. The exercises are then rebuilt and laid out with the loaded
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetFormattedValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then the layout is redone so fonts, colours and widths follow
    ''' the current appearance settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries. Each entry is a random integer, optionally
    ''' rounded and then scaled by one of the decimal multipliers, paired with one of the prepared
    ''' unit pairs. Both the multiplier table and the unit pair table are indexed with
    ''' GetRandomCounter100. A draw that repeats an earlier entry is retried; after 1000 retries the
    ''' duplicate is accepted and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim min As Long = RangeLow
        Dim max As Long = RangeHigh
        Dim multipliers As Decimal() = AcquireDecimalMultipliers(Decimals, 100)
        Dim value As Decimal

        Dim randomLong As Long
        Dim unitPairs As TCollection(Of MetricUnitPair) = GetUnitPairs()
        Dim valueSet As MetricMeasureValueSet
        Dim f As Boolean
        Dim counter As Integer
        Dim unit As MetricUnitPair
        Dim ranges As TCollection(Of Math.DigitRange)

        ' The low end is adjusted against the high end before the digit ranges used for balanced
        ' draws are built from it.
        min = CheckMinValue(min, max)
        ranges = SetRanges(min, max)

        ' Clears the previous sets and the duplicate count, so each generation starts from
        ' nothing.
        ValueSets.Clear()
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            counter = 0
            Do
                randomLong = GetRandomLong(min, max, Me.Distribution, ranges)
                If Round Then randomLong = RoundToHighestValue(randomLong)
                value = randomLong * multipliers(GetRandomCounter100())
                unit = unitPairs(GetRandomCounter100())
                ' An entry counts as a duplicate only if the value, the source unit and the target
                ' unit all match an earlier entry. For example, 45 cm→m and 45 mm→m are different
                ' entries. For i = 0 the loop does not run and f keeps its previous value, which
                ' is False on the first exercise.
                For j As Integer = 0 To i - 1
                    If value = ValueSets(j).OriginalUnit.Value And _
                    unit.OriginalUnit.Abbreviation = ValueSets(j).OriginalUnit.Abbreviation And _
                    unit.ConvertedUnit.Abbreviation = ValueSets(j).ConvertedUnit.Abbreviation Then
                        f = True
                        Exit For
                    Else
                        f = False
                    End If
                Next
                If Not f Then
                    valueSet = New MetricMeasureValueSet
                    valueSet.OriginalUnit.Value = value
                    valueSet.OriginalUnit.Abbreviation = unit.OriginalUnit.Abbreviation
                    valueSet.OriginalUnit.Level = unit.OriginalUnit.Level
                    valueSet.ConvertedUnit.Abbreviation = unit.ConvertedUnit.Abbreviation
                    valueSet.ConvertedUnit.Level = unit.ConvertedUnit.Level
                    ValueSets.Add(valueSet)
                    Exit Do
                ElseIf counter = 1000 Then
                    'Duplicate values
                    valueSet = New MetricMeasureValueSet
                    valueSet.OriginalUnit.Value = value
                    valueSet.OriginalUnit.Abbreviation = unit.OriginalUnit.Abbreviation
                    valueSet.OriginalUnit.Level = unit.OriginalUnit.Level
                    valueSet.ConvertedUnit.Abbreviation = unit.ConvertedUnit.Abbreviation
                    valueSet.ConvertedUnit.Level = unit.ConvertedUnit.Level
                    ValueSets.Add(valueSet)
                    ' Reached when the 1001st draw (counter 0 through 1000) still collides. The
                    ' duplicate is kept so the exercise count is met, and it is counted so
                    ' ShowDuplicates can warn.
                    DuplicateCount += 1
                End If
                ' Once counter passes 1000, the Do loop ends after the forced add above.
                counter += 1
            Loop Until counter > 1000
        Next

        ' ShowDuplicates is only ever switched on here, never off.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Prepares a table of 100 source/target unit pairs for GenerateNewData to index at random.
    ''' Each pair picks a random category, and categories with no selected units are skipped by
    ''' drawing again. If no unit is selected anywhere, the table is filled with 100 empty pairs
    ''' instead.
    ''' </summary>
    Private Function GetUnitPairs() As TCollection(Of MetricUnitPair)
        Dim unitPairs As New TCollection(Of MetricUnitPair)
        Dim unitLength As TCollection(Of MetricMeasuresUnit) = Nothing
        Dim unitMass As TCollection(Of MetricMeasuresUnit) = Nothing
        Dim unitCapacity As TCollection(Of MetricMeasuresUnit) = Nothing
        Dim direction As Integer
        Dim pair As MetricUnitPair
        Dim count As Integer
        Dim i As Integer

        unitLength = GetSelectedUnits(MetricCategoryEnumeration.Length)
        unitMass = GetSelectedUnits(MetricCategoryEnumeration.Mass)
        unitCapacity = GetSelectedUnits(MetricCategoryEnumeration.Capacity)

        ' With nothing selected, the table is filled with empty pairs so GenerateNewData can still
        ' index it. The loop leaves i at 100, and the function returns before the main loop reads
        ' i.
        If unitLength.Count = 0 And unitMass.Count = 0 And unitCapacity.Count = 0 Then
            For i = 0 To 99
                pair = New MetricUnitPair
                pair = GetEmptyUnitPair()
                unitPairs.Add(pair)
            Next
            Return unitPairs
        End If

        Dim category As Integer
        ' i counts only successful additions, so draws that land on an empty category do not use
        ' up a slot.
        Do While i < 100
            Select Case ConversionDirection
                Case MetricConversionDirectionEnumeration.SmallLarge
                    direction = 0
                Case MetricConversionDirectionEnumeration.LargeSmall
                    direction = 1
                Case MetricConversionDirectionEnumeration.Mixed
                    direction = MyRandom.Next(2)
            End Select

            pair = New MetricUnitPair

            category = MyRandom.Next(3)
            Select Case category
                Case 0
                    If unitLength IsNot Nothing AndAlso unitLength.Count > 0 Then
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, unitLength)
                        unitPairs.Add(pair)
                        i += 1
                    End If
                Case 1
                    If unitMass IsNot Nothing AndAlso unitMass.Count > 0 Then
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, unitMass)
                        unitPairs.Add(pair)
                        i += 1
                    End If
                Case 2
                    If unitCapacity IsNot Nothing AndAlso unitCapacity.Count > 0 Then
                        pair = New MetricUnitPair
                        pair = GetUnitPair(direction, unitCapacity)
                        unitPairs.Add(pair)
                        i += 1
                    End If
            End Select
            count += 1
            ' This caps the loop at 10,000 draws. If the cap is reached, the table holds fewer
            ' than 100 pairs.
            If count = 10000 Then Exit Do
        Loop

        Return unitPairs
    End Function

    ''' <summary>
    ''' Returns copies of the checked units of one category, in catalogue order (ascending Level).
    ''' If the category itself is unchecked, the result is empty. The match compares the enum's name
    ''' text with the category Name, so "Length", "Mass" and "Capacity" must stay spelled alike in
    ''' both. Because the units are copies, later changes to Measures do not alter pairs already
    ''' built.
    ''' </summary>
    Private Function GetSelectedUnits(ByVal categoryName As MetricCategoryEnumeration) As TCollection(Of MetricMeasuresUnit)
        Dim names As New TCollection(Of MetricMeasuresUnit)
        Dim unit As MetricMeasuresUnit
        For Each category As MetricMeasuresCategory In Measures
            If category.Name = categoryName.ToString Then
                If category.Checked Then
                    For Each unitTemp As MetricMeasuresUnit In category.Units
                        If unitTemp.Checked Then
                            unit = New MetricMeasuresUnit
                            unit.Abbreviation = unitTemp.Abbreviation
                            unit.Level = unitTemp.Level
                            names.Add(unit)
                        End If
                    Next
                End If
            End If
        Next
        Return names
    End Function

    ''' <summary>
    ''' Picks a source and a target unit. For direction 0 the source is earlier in the list (the
    ''' smaller unit); for direction 1 the roles swap. With one unit, both sides are that unit. With
    ''' two, the first and second are used. Otherwise num is drawn from 0 to Count-2 and expo from
    ''' num+1 to Count-1, so the two sides always differ. Example: with mm, cm and m, num = 1 forces
    ''' expo = 2, which gives cm→m for direction 0 and m→cm for direction 1.
    ''' </summary>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As TCollection(Of MetricMeasuresUnit)) As MetricUnitPair
        Dim pair As New MetricUnitPair
        Dim num As Integer
        Dim expo As Integer
        If direction = 0 Then
            Select Case units.Count
                Case 1
                    pair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    pair.OriginalUnit.Level = units(0).Level
                    pair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    pair.ConvertedUnit.Level = units(0).Level
                Case 2
                    pair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    pair.OriginalUnit.Level = units(0).Level
                    pair.ConvertedUnit.Abbreviation = units(1).Abbreviation
                    pair.ConvertedUnit.Level = units(1).Level
                Case Else
                    num = MyRandom.Next(units.Count - 1)
                    pair.OriginalUnit.Abbreviation = units(num).Abbreviation
                    pair.OriginalUnit.Level = units(num).Level
                    expo = MyRandom.Next(num + 1, units.Count)
                    pair.ConvertedUnit.Abbreviation = units(expo).Abbreviation
                    pair.ConvertedUnit.Level = units(expo).Level
            End Select
            Return pair
        Else
            Select Case units.Count
                Case 1
                    pair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    pair.ConvertedUnit.Level = units(0).Level
                    pair.OriginalUnit.Abbreviation = units(0).Abbreviation
                    pair.OriginalUnit.Level = units(0).Level
                Case 2
                    pair.ConvertedUnit.Abbreviation = units(0).Abbreviation
                    pair.ConvertedUnit.Level = units(0).Level
                    pair.OriginalUnit.Abbreviation = units(1).Abbreviation
                    pair.OriginalUnit.Level = units(1).Level
                Case Else
                    num = MyRandom.Next(units.Count - 1)
                    pair.ConvertedUnit.Abbreviation = units(num).Abbreviation
                    pair.ConvertedUnit.Level = units(num).Level
                    expo = MyRandom.Next(num + 1, units.Count)
                    pair.OriginalUnit.Abbreviation = units(expo).Abbreviation
                    pair.OriginalUnit.Level = units(expo).Level
            End Select
            Return pair
        End If
    End Function

    ''' <summary>
    ''' Both sides get an empty abbreviation and the same Level of 1. It is used only when no unit
    ''' is selected.
    ''' </summary>
    Private Shared Function GetEmptyUnitPair() As MetricUnitPair
        Dim pair As New MetricUnitPair
        pair.OriginalUnit.Abbreviation = String.Empty
        pair.OriginalUnit.Level = 1
        pair.ConvertedUnit.Abbreviation = String.Empty
        pair.ConvertedUnit.Level = 1
        Return pair
    End Function

    ''' <summary>
    ''' Runs CalculateSolution on each value set. ExerciseSetGenerate calls it after new data is
    ''' drawn.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As MetricMeasureValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Runs FormatValues on each value set. SetupAfterOpen uses it in place of generation after a
    ''' file is read.
    ''' </summary>
    Private Sub SetFormattedValues()
        For Each valueSet As MetricMeasureValueSet In ValueSets
            valueSet.FormatValues()
        Next
    End Sub

    ''' <summary>
    ''' Replaces every item with a new exercise built on ValueSets(i), with ExerciseIndex = i.
    ''' EditItem uses that index to update the answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim newExercise As New MetricMeasureExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exerciseTemp As Exercise In Me.Items
            exerciseTemp.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the appearance and numbering fonts and colours, sizes the answer lines, measures
    ''' each exercise, and then gives every exercise the widest OuterWidth. Example: outer widths of
    ''' 120, 150 and 90 all get MaxWidth 150, so the exercises line up.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exerciseTemp As MetricMeasureExercise In Me.Items
            exerciseTemp.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exerciseTemp.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Answer line sizing runs before CalculateDimensions, so the measured widths include the
        ' answer lines.
        SetAnswerLines()

        For Each exercise As MetricMeasureExercise In Me.Items
            exercise.CalculateDimensions()
        Next

        Dim max As Integer
        For Each exercise As MetricMeasureExercise In Me.Items
            If max < exercise.OuterWidth Then max = exercise.OuterWidth
        Next

        For Each exercise As MetricMeasureExercise In Me.Items
            exercise.MaxWidth = max
        Next
    End Sub

    ''' <summary>
    ''' Every answer line gets the width of the widest answer label, so all exercises end at the
    ''' same point. Visibility follows the AnswerLine property.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim w As Integer
        Dim max As Integer
        Dim a As Boolean = AnswerLine
        For Each exercise In Me.Items
            w = exercise.AcquireAnswerLabelWidth()
            If w > max Then max = w
        Next
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = max
            exercise.SetAnswerLineVisibility(a)
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the symbols and names of the seven capacity units in place, using the positions set
    ''' by LoadMeasures: Measures(2) is Capacity, and units 0 to 6 run from milli to kilo. This
    ''' changes only the catalogue. Existing value sets keep their old symbols until the next
    ''' generation.
    ''' </summary>
    Private Sub ChangeLitreFormat()
        Dim category As MetricMeasuresCategory = Measures(2)
        If LiterFormat = MetricLiterFormatEnumeration.Lowercase Then
            category.Units(0).Abbreviation = "ml"
            category.Units(0).Name = "ml (millilitre)"
            category.Units(1).Abbreviation = "cl"
            category.Units(1).Name = "cl (centilitre)"
            category.Units(2).Abbreviation = "dl"
            category.Units(2).Name = "dl (decilitre)"
            category.Units(3).Abbreviation = "l"
            category.Units(3).Name = "l (litre)"
            category.Units(4).Abbreviation = "dal"
            category.Units(4).Name = "dal (decalitre)"
            category.Units(5).Abbreviation = "hl"
            category.Units(5).Name = "hl (hectolitre)"
            category.Units(6).Abbreviation = "kl"
            category.Units(6).Name = "kl (kilolitre)"
        Else
            category.Units(0).Abbreviation = "mL"
            category.Units(0).Name = "mL (millilitre)"
            category.Units(1).Abbreviation = "cL"
            category.Units(1).Name = "cL (centilitre)"
            category.Units(2).Abbreviation = "dL"
            category.Units(2).Name = "dL (decilitre)"
            category.Units(3).Abbreviation = "L"
            category.Units(3).Name = "L (litre)"
            category.Units(4).Abbreviation = "daL"
            category.Units(4).Name = "daL (decalitre)"
            category.Units(5).Abbreviation = "hL"
            category.Units(5).Name = "hL (hectolitre)"
            category.Units(6).Abbreviation = "kL"
            category.Units(6).Name = "kL (kilolitre)"
        End If

    End Sub

    ''' <summary>
    ''' Reorders ValueSets by a scrambled list of indexes and rebuilds the exercises, so exercise
    ''' order, numbering and answer order follow the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of MetricMeasureValueSet)
        Dim newItems As New ItemCollection
        ' indexes(i) is the old position that moves to new position i. The same index is applied
        ' to value sets and to items, so the two stay aligned.
        Dim indexes As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(indexes(i)).Clone, MetricMeasureValueSet))
            newItems.Add(CType(Me.Items(indexes(i)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As MetricMeasureValueSet In newValueSets
            ValueSets.Add(CType(valueSet.Clone, MetricMeasureValueSet))
        Next
        For Each item As Exercise In newItems
            Me.Items.Add(CType(item.Clone, Exercise))
        Next
        ' Rebuild the exercises so each one wraps its entry in ValueSets, which the set saves.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Writes, inside one namespaced element: the General-category properties, the base set's
    ''' content, the Measures catalogue and then the value sets. ReadElement looks up Measures and
    ''' ValueSets by name, but it reads the categories back by position.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        For Each measure As MetricMeasuresCategory In Me.Measures
            writer = measure.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As MetricMeasureValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the same settings and catalogue as WriteElement but leaves out the value sets, so
    ''' only options are saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        For Each measure As MetricMeasuresCategory In Me.Measures
            writer = measure.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Reads properties and base content, then copies saved category state into the existing
    ''' catalogue by position, and then appends one value set per saved child. It does not clear
    ''' ValueSets first, and it does not build exercises; SetupAfterOpen does that.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        Dim measuresIterator As XPathNodeIterator
        ' Passing True lets the current node itself match. The first Measures element in document
        ' order is taken, and the next line moves onto it before its children are selected.
        measuresIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
        measuresIterator.MoveNext()
        measuresIterator = measuresIterator.Current.SelectChildren(XPathNodeType.Element)
        ' Each saved category child is handed to the category at the same position in Measures, so
        ' the saved order has to match LoadMeasures.
        If measuresIterator.Count > 0 Then
            For Each measure As MetricMeasuresCategory In Measures
                measuresIterator.MoveNext()
                measure.ReadMeasuresXml(measuresIterator)
            Next
        End If

        Dim valueSetsIterator As XPathNodeIterator
        valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        If valueSetsIterator.Count > 0 Then
            Dim valueSet As MetricMeasureValueSet
            Dim valueIterator As XPathNodeIterator
            ' Each child of ValueSets is one saved value set. Its own child elements are passed to
            ' ReadXml.
            Do While valueSetsIterator.MoveNext()
                valueSet = New MetricMeasureValueSet
                valueIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valueIterator)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Restores saved options and the unit selection into the existing catalogue by position,
    ''' without touching any value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

        Dim measuresIterator As XPathNodeIterator
        measuresIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
        measuresIterator.MoveNext()
        measuresIterator = measuresIterator.Current.SelectChildren(XPathNodeType.Element)
        If measuresIterator.Count > 0 Then
            For Each measure As MetricMeasuresCategory In Measures
                measuresIterator.MoveNext()
                measure.ReadMeasuresXml(measuresIterator)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Edits a single exercise. If the edit is confirmed, the answer bank entry at the exercise's
    ''' index is replaced with its new formatted solution. Nothing from a Boolean function gives
    ''' False, so a null item, a non-exercise item or a cancelled edit all return False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return Nothing
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return Nothing

        Dim exercise As MetricMeasureExercise = CType(item, MetricMeasureExercise)

        If exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the unit selector on the catalogue, whatever property id is passed. On Cancel the
    ''' function ends without a Return and so yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Using selector As New MetricMeasuresSelector(Measures)
            Dim result As DialogResult
            result = selector.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                Dim category As TreeNode
                Dim unit As TreeNode
                ' Tree nodes map to categories and units by position. Node i is Measures(i), and
                ' its child j is Units(j).
                For i As Integer = 0 To selector.TreeView1.Nodes.Count - 1
                    category = selector.TreeView1.Nodes(i)
                    Measures(i).Checked = category.Checked
                    Measures(i).IsExpanded = category.IsExpanded
                    For j As Integer = 0 To category.Nodes.Count - 1
                        unit = category.Nodes(j)
                        Measures(i).Units(j).Checked = unit.Checked
                    Next
                Next
                ' A changed selection regenerates the whole set, replacing all current values and
                ' exercises.
                ExerciseSetGenerate()
                Return True
            End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone is shallow. The clone gets its own ValueSets and Measures collections
        ' but shares MyRandom with the original.
        Dim setTemp As MetricMeasure = CType(Me.MemberwiseClone(), MetricMeasure)
        setTemp._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MetricMeasureValueSet))
        ' A fresh catalogue from LoadMeasures gives the copy its own category and unit objects.
        ' The loop then copies names, symbols, levels and check states, so the litre case and the
        ' selection carry over without the two sets sharing objects.
        setTemp._measures = New TCollection(Of MetricMeasuresCategory)
        setTemp.LoadMeasures()
        For i As Integer = 0 To Me.Measures.Count - 1
            setTemp.Measures(i).Name = Me.Measures(i).Name
            setTemp.Measures(i).Checked = Me.Measures(i).Checked
            setTemp.Measures(i).IsExpanded = Me.Measures(i).IsExpanded
            For j As Integer = 0 To Me.Measures(i).Units.Count - 1
                setTemp.Measures(i).Units(j).Checked = Me.Measures(i).Units(j).Checked
                setTemp.Measures(i).Units(j).Name = Me.Measures(i).Units(j).Name
                setTemp.Measures(i).Units(j).Abbreviation = Me.Measures(i).Units(j).Abbreviation
                setTemp.Measures(i).Units(j).Level = Me.Measures(i).Units(j).Level
            Next
        Next
        ' The base clone step runs on the partly copied object. The exercises are rebuilt
        ' afterwards, over the copied value sets.
        setTemp = CType(MyBase.Clone(setTemp), MetricMeasure)
        ' The copy's exercises are rebuilt on its own value sets, so an edit of a copied exercise
        ' is the one that the copy saves.
        setTemp.CreateExercises()
        setTemp.CreateStructure()
        setTemp.RefreshStructure()
        Return setTemp
    End Function

#End Region

End Class
