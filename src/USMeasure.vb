' Generates worksheets of US customary unit conversion exercises, such as inches to feet or cups
' to gallons, and exposes their options through a property grid and a unit-selection dialog.
' ExerciseSetGenerate runs the full pipeline: GenerateNewData draws random values and unit pairs
' from the checked units in Measures into ValueSets, SetSolutions solves each value set,
' CreateExercises wraps each value set in an exercise, and CreateStructure and RefreshStructure
' lay the exercises out. ValueSets and Measures are the state shared by that pipeline, by the XML
' readers and writers, and by Shuffle and Clone. Opening a saved set fills both collections
' through ReadElement, and SetupAfterOpen then rebuilds everything except the random data.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters

Public Class USMeasure
    Inherits ExerciseSet

#Region "Instance Variables"
    ''' <summary>
    ''' Generator for the per-pair direction in Mixed mode, for the category draw in GetUnitPairs
    ''' and for the unit index draws in GetUnitPair. The values and the choice of pair for each
    ''' exercise come from Utilities instead.
    ''' </summary>
    Private MyRandom As New Random
    ''' <summary>
    ''' Holds one value set per exercise. CreateExercises makes exercise i wrap entry i, and
    ''' EditItem later passes that same index to the answer bank, so ValueSets and Items must stay
    ''' in step.
    ''' </summary>
    Private _valueSets As New TCollection(Of USMeasureValueSet)
    ''' <summary>
    ''' Only the text shown in the "Units of Measure" grid row lives here. The actual unit selection
    ''' is kept in the Checked flags inside Measures.
    ''' </summary>
    Private _selectMeasures As String = String.Empty
    ''' <summary>
    ''' LoadMeasures fills this collection in a fixed category and unit order. ReadElement,
    ''' ReadOptions and EditItem(propertyId) all match saved XML nodes or dialog tree nodes to it by
    ''' position, so that order must not change.
    ''' </summary>
    Private _measures As New TCollection(Of MeasuresCategory)
    ''' <summary>
    ''' With the RangeLow default below, a new set produces two-digit values from 10 to 99 before
    ''' any decimal multiplier is applied.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Decimals is stored as text, "0" by default. GenerateNewData passes it to
    ''' Utilities.AcquireDecimalMultipliers, which turns it into the factors applied to each drawn
    ''' value.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' This is the set-wide default direction. GetUnitPairs copies the direction actually used,
    ''' including each random choice in Mixed mode, onto every pair it builds.
    ''' </summary>
    Private _conversionDirection As USMeasureConversionDirectionEnumeration = USMeasureConversionDirectionEnumeration.SmallLarge
    ''' <summary>
    ''' SetSolutions copies this into every value set before solving. GenerateNewData also reads it,
    ''' adjusting values only for NoRemainders on small-to-large pairs.
    ''' </summary>
    Private _remainderOptions As USMeasureRemaindersEnumeration = USMeasureRemaindersEnumeration.Remainders
#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets() As TCollection(Of USMeasureValueSet)
        Get
            ' Returns the live collection rather than a copy, so callers that clear or add entries
            ' change what is saved, solved and shown.
            Return _valueSets
        End Get
    End Property

    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property SelectMeasures() As String
        Get
            Return _selectMeasures
        End Get
        Set(ByVal Value As String)
            ' The incoming value is discarded, so the stored text is always empty. Units are
            ' chosen through the MeasuresSelector dialog in EditItem(propertyId) instead.
            Value = String.Empty
            _selectMeasures = Value
        End Set
    End Property

    Public ReadOnly Property Measures() As TCollection(Of MeasuresCategory)
        Get
            Return _measures
        End Get
    End Property

    ''' <summary>
    ''' The validator checks each bound against 1 to 9999999 on its own. The ordering between
    ''' RangeLow and RangeHigh is left to Utilities.CheckMinValue in GenerateNewData.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 1L, 9999999L)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' The display strings label the enumeration values in declaration order. GetProperties counts
    ''' them to set the height of the radio-button row.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' A custom decimals editor and a generic converter handle this in the grid. The resulting text
    ''' reaches generation only through AcquireDecimalMultipliers.
    ''' </summary>
    <Browsable(True), _
    Editor(GetType(EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' The three display strings label SmallLarge, LargeSmall and Mixed in that order. Mixed makes
    ''' GetUnitPairs draw a direction separately for each pair.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Small to Large", "Large to Small", "Mixed"})> _
    Public Property ConversionDirection() As USMeasureConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal Value As USMeasureConversionDirectionEnumeration)
            _conversionDirection = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Remainders", "No Remainders", "Decimal Remainders"})> _
    Public Property RemainderOptions() As USMeasureRemaindersEnumeration
        Get
            Return _remainderOptions
        End Get
        Set(ByVal Value As USMeasureRemaindersEnumeration)
            _remainderOptions = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds this set's section of the property grid between the base class's initial and final
    ''' rows. Each row binds to a property of this object by name, so renaming a property breaks its
    ''' row. Answer Lines is tagged DocumentRefresh, while every option that changes the generated
    ''' numbers is tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim myEnum As PropertyEnumerator = Nothing
        Dim newEnum As PropertyEnumerator = Nothing

        ' The enumerator returned here is the parent for every row appended below.
        ' GetFinalProperties runs last, so the base rows surround this set's rows.
        myEnum = MyBase.GetInitialProperties(propGrid)

        ' Exercise Options
        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        ' Answer Lines binds to the inherited AnswerLine property. It is shown as a checkbox, and
        ' SetAnswerLines reads it to toggle the answer lines.
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        newEnum.Property.Value.Look = New PropertyCheckboxLook()
        newEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        newEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' The row binds to SelectMeasures, whose text always stays empty. The edit-button feel
        ' makes it act as a button rather than a typed value.
        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.ButtonEditElementExtra1, "Units of Measure", Me, "SelectMeasures", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newEnum.Property.Comment = "Selects the active units of measure."

        ' Both bounds are formatted with the current culture's "N0" pattern, with grouping and no
        ' decimals. In en-US this gives "1 to 9,999,999", matching the validator limits on
        ' RangeHigh and RangeLow.
        Dim rangeLowText As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeHighText As String = (9999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim temp As String = rangeLowText & " to " & rangeHighText

        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        newEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & temp
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        newEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & temp
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' The height is set to the number of displayed values, so each option gets its own line.
        ' With "Normal" and "Balanced" the row is two lines tall.
        newEnum.Property.HeightMultiplier = newEnum.Property.Value.GetDisplayedValues.Length
        newEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' This row uses the numeric id 8001 rather than a PropertyIdEnumeration member. No feel is
        ' set here; the Decimals property carries its own Editor and TypeConverter attributes.
        newEnum = propGrid.AppendProperty(myEnum, 8001, "Decimals", Me, "Decimals", "")
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newEnum.Property.Comment = "Sets the number of decimal places in each number."

        ' Conversion Direction and Remainder Options use the list feel, so their
        ' PropertyValueDisplayedAs strings appear as drop-down choices.
        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.General, "Conversion Direction", Me, "ConversionDirection", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        newEnum.Property.Comment = "Sets the direction of the conversion."
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(myEnum, PropertyIdEnumeration.General, "Remainder Options", Me, "RemainderOptions", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        newEnum.Property.Comment = "Sets the remainder options."
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        MyBase.GetFinalProperties(propGrid)
    End Sub

    ' Constructor
    Public Sub New()
        ' Base construction must run before the fields below are overwritten. ElementName becomes
        ' the start tag written by WriteElement.
        MyBase.New()
        Me.ElementName = "USMeasure"

        Name = "US Weights and Measures"
        Instructions.Text = "Convert the given measures to new units."
        ' HasAnswerBank marks the set as keeping an answer bank, which EditItem updates after an
        ' exercise is edited.
        HasAnswerBank = True

        ' Load sorting options
        Me.LoadMeasures()
    End Sub

#Region "Create Measures - DONE"
    ''' <summary>
    ''' Builds the default catalogue of five categories: Weight, Liquid Volume, Dry Volume, Linear
    ''' and Cooking. Within each category, units are added from smallest to largest. GetUnitPair
    ''' depends on that order, because it always pairs an earlier list entry with a later one. Only
    ''' Linear starts checked and expanded, with in, ft and yd checked, so a brand-new set converts
    ''' only among those three units.
    ''' </summary>
    Private Sub LoadMeasures()
        Dim tempCategory As MeasuresCategory
        Dim tempUnit As MeasuresUnit

        ' Create Weight Category
        tempCategory = New MeasuresCategory()
        tempCategory.Name = "Weight"
        tempCategory.Checked = False
        ' Create Weight Units
        ' Ounces
        tempUnit = New MeasuresUnit
        ' Name is the descriptive text. Abbreviation is the key that GetSelectedUnits copies and
        ' that GetNoRemainderValue matches on, so the abbreviation strings must match the cases
        ' there exactly.
        tempUnit.Name = "oz (ounce)"
        tempUnit.Abbreviation = "oz"
        tempUnit.Checked = False
        ' Each unit records its category's name. GetSelectedUnits copies this onto the units it
        ' returns, and generation carries it into each value set's original unit.
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Pounds
        tempUnit = New MeasuresUnit
        tempUnit.Name = "lb (pound)"
        tempUnit.Abbreviation = "lb"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Tons
        tempUnit = New MeasuresUnit
        ' The weight chain is oz to lb to t. In GetNoRemainderValue, oz to t uses 32000, which is
        ' the product of the oz-to-lb factor 16 and the lb-to-t factor 2000.
        tempUnit.Name = "t (ton)"
        tempUnit.Abbreviation = "t"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Add Weight Category
        Me.Measures.Add(tempCategory)

        ' Create Liquid Volume Category
        tempCategory = New MeasuresCategory()
        tempCategory.Name = "Liquid Volume"
        tempCategory.Checked = False
        ' Create Liquid Volume Units
        ' Fluid Ounces
        tempUnit = New MeasuresUnit
        tempUnit.Name = "fl oz (fluid ounce)"
        tempUnit.Abbreviation = "fl oz"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Cup
        tempUnit = New MeasuresUnit
        tempUnit.Name = "c (cup)"
        tempUnit.Abbreviation = "c"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Pint
        tempUnit = New MeasuresUnit
        tempUnit.Name = "pt (pint)"
        tempUnit.Abbreviation = "pt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Quart
        tempUnit = New MeasuresUnit
        tempUnit.Name = "qt (quart)"
        tempUnit.Abbreviation = "qt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Gallon
        tempUnit = New MeasuresUnit
        tempUnit.Name = "gal (gallon)"
        tempUnit.Abbreviation = "gal"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Add Liquid Volume Category
        Me.Measures.Add(tempCategory)

        ' Create Dry Volume Category
        tempCategory = New MeasuresCategory()
        tempCategory.Name = "Dry Volume"
        tempCategory.Checked = False
        ' Create Dry Volume Units
        ' Pint
        tempUnit = New MeasuresUnit
        ' Pint and quart appear again here as separate objects with their own Checked flags.
        ' GetNoRemainderValue keys only on abbreviations, so pt to qt uses the factor 2 whether
        ' the pair comes from Liquid Volume, Dry Volume or Cooking.
        tempUnit.Name = "pt (pint)"
        tempUnit.Abbreviation = "pt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Quart
        tempUnit = New MeasuresUnit
        tempUnit.Name = "qt (quart)"
        tempUnit.Abbreviation = "qt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Peck
        tempUnit = New MeasuresUnit
        tempUnit.Name = "pk (peck)"
        tempUnit.Abbreviation = "pk"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Bushel
        tempUnit = New MeasuresUnit
        tempUnit.Name = "bu (bushel)"
        tempUnit.Abbreviation = "bu"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Add Dry Volume Category
        Me.Measures.Add(tempCategory)

        ' Create Linear Measures Category
        tempCategory = New MeasuresCategory()
        tempCategory.Name = "Linear"
        ' Setting IsExpanded here only sets the stored state. EditItem(propertyId) later copies
        ' each category's tree-node expansion back into it.
        tempCategory.Checked = True
        tempCategory.IsExpanded = True
        ' Create Linear Units
        ' Inches
        tempUnit = New MeasuresUnit
        tempUnit.Name = "in (inch)"
        tempUnit.Abbreviation = "in"
        tempUnit.Checked = True
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Foot
        tempUnit = New MeasuresUnit
        tempUnit.Name = "ft (foot)"
        tempUnit.Abbreviation = "ft"
        tempUnit.Checked = True
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Yard
        tempUnit = New MeasuresUnit
        tempUnit.Name = "yd (yard)"
        tempUnit.Abbreviation = "yd"
        tempUnit.Checked = True
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Rod
        tempUnit = New MeasuresUnit
        ' Rod and mile are listed but unchecked by default. They join the draws only after the
        ' dialog checks them, and then they sit above yd in the small-to-large order.
        tempUnit.Name = "rd (rod)"
        tempUnit.Abbreviation = "rd"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Mile
        tempUnit = New MeasuresUnit
        tempUnit.Name = "mi (mile)"
        tempUnit.Abbreviation = "mi"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Add Linear Measures Category
        Me.Measures.Add(tempCategory)

        ' Create Cooking Measures Category
        tempCategory = New MeasuresCategory()
        tempCategory.Name = "Cooking"
        tempCategory.Checked = False
        ' Create Cooking Units
        ' Drop
        tempUnit = New MeasuresUnit
        ' The cooking units run drop, pinch, ds, tsp, tbsp, fl oz, gi, c, pt, qt, gal. The factors
        ' in GetNoRemainderValue grow along this list, for example drop to pinch 6 and drop to gal
        ' 73728.
        tempUnit.Name = "drop"
        tempUnit.Abbreviation = "drop"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Pinch
        tempUnit = New MeasuresUnit
        tempUnit.Name = "pinch"
        tempUnit.Abbreviation = "pinch"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Dash
        tempUnit = New MeasuresUnit
        tempUnit.Name = "ds (dash)"
        tempUnit.Abbreviation = "ds"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Teaspoon
        tempUnit = New MeasuresUnit
        tempUnit.Name = "tsp (teaspoon)"
        tempUnit.Abbreviation = "tsp"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Tablespoon
        tempUnit = New MeasuresUnit
        tempUnit.Name = "tbsp (tablespoon)"
        tempUnit.Abbreviation = "tbsp"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Fluid Ounces
        tempUnit = New MeasuresUnit
        tempUnit.Name = "fl oz (fluid ounce)"
        tempUnit.Abbreviation = "fl oz"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Gills
        tempUnit = New MeasuresUnit
        tempUnit.Name = "gi (gill)"
        tempUnit.Abbreviation = "gi"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Cup
        tempUnit = New MeasuresUnit
        tempUnit.Name = "c (cup)"
        tempUnit.Abbreviation = "c"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Pint
        tempUnit = New MeasuresUnit
        tempUnit.Name = "pt (pint)"
        tempUnit.Abbreviation = "pt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Quart
        tempUnit = New MeasuresUnit
        tempUnit.Name = "qt (quart)"
        tempUnit.Abbreviation = "qt"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Gallon
        tempUnit = New MeasuresUnit
        tempUnit.Name = "gal (gallon)"
        tempUnit.Abbreviation = "gal"
        tempUnit.Checked = False
        tempUnit.Category = tempCategory.Name
        tempCategory.Units.Add(tempUnit)
        ' Add Cooking Measures Category
        Me.Measures.Add(tempCategory)
    End Sub
#End Region

    ' Set Solutions, Create Exercises, Create Structure - DONE
    Public Overrides Sub ExerciseSetGenerate()
        ' Generate Exercise
        Me.GenerateNewData()
        ' Solutions must be computed from the fresh ValueSets before CreateExercises wraps them.
        ' CreateStructure then needs those exercises to exist before the base call runs.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' After a file is opened, ValueSets come from ReadElement, so no new data is generated.
        ' Solutions, exercises and layout are rebuilt from the saved values, and RefreshStructure
        ' applies fonts and widths before the base setup runs with the given width.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        ' The base refresh runs first. RefreshStructure then reapplies this set's fonts, colors,
        ' numbering and shared widths to the existing exercises.
        MyBase.Refresh()
        ' Refresh Structure - Sets format and exercise numbers, MaxWidth
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#Region "Generation of data - DONE"
    ' Generation of data - DONE
    Public Overrides Sub GenerateNewData()
        ' Fills ValueSets with NumberOfExercises entries. Each entry gets a random value from the
        ' range, scaled by a decimal multiplier and given a random unit pair. Under NoRemainders,
        ' small-to-large pairs have their value adjusted so the conversion comes out whole. A
        ' candidate that repeats an earlier entry's value, original unit and converted unit is
        ' redrawn, for up to 1000 retries per exercise.
        Dim value, MaxValue As Long
        Dim tempValue As Decimal
        Dim tempFactorArray() As Decimal

        ' Get Range Low and High
        value = Me.RangeLow
        MaxValue = Me.RangeHigh

        ' The multiplier array is built from the Decimals text with a count of 100. One entry is
        ' picked at random for each exercise and multiplied into the drawn value.
        tempFactorArray = Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

        ' Declare Unit Pair
        Dim newUnitPair As UnitPair

        ' Get Unit Pairs
        Dim unitPairs As TCollection(Of UnitPair) = GetUnitPairs()

        ' Check for minvalue and empty
        value = Utilities.CheckMinValue(value, MaxValue)

        ' Create Distribution of Valid Digits
        Dim mydig As TCollection(Of DigitRange) = Utilities.SetRanges(value, MaxValue)

        ' FoundMatch carries the outcome of the duplicate scan for the current candidate.
        ' tempCounter counts the attempts made for the current exercise.
        Dim FoundMatch As Boolean
        Dim tempCounter As Integer

        ' Clear Valuesets
        ValueSets.Clear()

        ' Reset Duplicate Count variable
        DuplicateCount = 0

        ' Set Value Sets
        For i As Integer = 0 To Me.NumberOfExercises - 1
            ' Each exercise gets at most 1001 attempts, numbered 0 through 1000. The Do loop exits
            ' early with Exit Do as soon as a candidate is accepted.
            tempCounter = 0
            Do
                ' Initialize tempValue
                tempValue = Utilities.GetRandomLong(value, MaxValue, Me.Distribution, mydig)
                ' The same random-counter call supplies both the multiplier index and the
                ' unit-pair index. The unit-pair collection from GetUnitPairs normally holds 100
                ' entries.
                tempValue = tempValue * tempFactorArray(Utilities.GetRandomCounter100)
                ' Pick a random unit pair
                newUnitPair = unitPairs(Utilities.GetRandomCounter100)

                ' Values created based on No remainder rules
                If Me.RemainderOptions = USMeasureRemaindersEnumeration.NoRemainders _
                AndAlso newUnitPair.ConversionDirection = USMeasureConversionDirectionEnumeration.SmallLarge Then
                    ' The adjustment is applied before the duplicate check, so duplicates are
                    ' compared on the adjusted value. Large-to-small pairs keep their drawn value,
                    ' because the remainder rules only apply to the small-to-large branch.
                    tempValue = GetNoRemainderValue(newUnitPair.OriginalUnit.Abbreviation, newUnitPair.ConvertedUnit.Abbreviation, tempValue)
                End If

                ' Check for a duplicate
                For k As Integer = 0 To i - 1
                    ' A candidate counts as a duplicate only when all three fields match an
                    ' earlier entry: the value, the original abbreviation and the converted
                    ' abbreviation. The same value with a different pair, such as 24 in to ft and
                    ' 24 in to yd, is accepted.
                    If tempValue = ValueSets.Item(k).OriginalUnit.Value _
                    And newUnitPair.OriginalUnit.Abbreviation = ValueSets.Item(k).OriginalUnit.Abbreviation _
                    And newUnitPair.ConvertedUnit.Abbreviation = ValueSets.Item(k).ConvertedUnit.Abbreviation Then
                        FoundMatch = True
                        ' If there is a match, break for loop
                        Exit For
                    Else
                        FoundMatch = False
                    End If
                Next

                ' No match - Add unitPair to valueset collection
                If FoundMatch = False Then
                    ' Only the original unit receives the value and the category. The converted
                    ' unit gets just its abbreviation and level, and CalculateSolution in
                    ' SetSolutions produces the converted amount.
                    Dim newValueSet As New USMeasureValueSet()
                    newValueSet.OriginalUnit.Value = tempValue
                    newValueSet.OriginalUnit.Abbreviation = newUnitPair.OriginalUnit.Abbreviation
                    newValueSet.OriginalUnit.Level = newUnitPair.OriginalUnit.Level
                    newValueSet.OriginalUnit.Category = newUnitPair.OriginalUnit.Category
                    newValueSet.ConvertedUnit.Abbreviation = newUnitPair.ConvertedUnit.Abbreviation
                    newValueSet.ConvertedUnit.Level = newUnitPair.ConvertedUnit.Level
                    ValueSets.Add(newValueSet)
                    Exit Do
                Else
                    ' After 1000 tries, increment Duplicate Count variable
                    If tempCounter = 1000 Then
                        ' On the attempt where tempCounter is 1000, the duplicate candidate is
                        ' added anyway and counted. The increment that follows makes the counter
                        ' 1001, which ends the Do loop, so every exercise still gets exactly one
                        ' value set.
                        Dim newValueSet As New USMeasureValueSet()
                        newValueSet.OriginalUnit.Value = tempValue
                        newValueSet.OriginalUnit.Abbreviation = newUnitPair.OriginalUnit.Abbreviation
                        newValueSet.OriginalUnit.Level = newUnitPair.OriginalUnit.Level
                        newValueSet.OriginalUnit.Category = newUnitPair.OriginalUnit.Category
                        newValueSet.ConvertedUnit.Abbreviation = newUnitPair.ConvertedUnit.Abbreviation
                        newValueSet.ConvertedUnit.Level = newUnitPair.ConvertedUnit.Level
                        ValueSets.Add(newValueSet)
                        DuplicateCount += 1
                    End If
                End If
                tempCounter += 1
            Loop While tempCounter <= 1000
        Next
        ' ShowDuplicates is only ever set to True here, never cleared, and only when at least one
        ' exercise had to accept a repeated value.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

#Region "Create Remainders"
    ' Get No Remainder value
    Private Shared Function GetNoRemainderValue(ByVal firstUnit As String, ByVal secondUnit As String, ByVal value As Decimal) As Decimal
        ' For a known small-to-large pair, the value is rounded down to a multiple of the
        ' conversion factor, raised to 1 if that leaves 0, and then multiplied by the factor. The
        ' result is therefore a whole number of the larger unit. Example for in to ft: 50 Mod 12
        ' is 2, 50 - 2 = 48, and 48 * 12 = 576 in, which is 48 ft. A value of 7 gives 7 - 7 = 0,
        ' which becomes 1, giving 12 in, or 1 ft. Pairs with no case here return the value
        ' unchanged.
        Dim remainder, answer As Decimal
        answer = value

        ' The outer Select matches the original unit's abbreviation and the inner Select matches
        ' the converted unit's. Only pairs where the second unit is larger have cases, which
        ' matches GenerateNewData calling this only for SmallLarge pairs.
        Select Case firstUnit
            Case "in"
                Select Case secondUnit
                    Case "ft"
                        ' Mod on a Decimal keeps any fraction. For example, 12.5 Mod 12 gives 0.5,
                        ' so a decimal value also rounds down to a multiple of 12 here.
                        remainder = value Mod 12
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 12
                    Case "yd"
                        remainder = value Mod 36
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 36
                    Case "rd"
                        remainder = value Mod 198
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 198
                    Case "mi"
                        remainder = value Mod 63360
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 63360
                End Select
            Case "ft"
                Select Case secondUnit
                    Case "yd"
                        remainder = value Mod 3
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 3
                    Case "rd"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        ' A rod is 16.5 ft, so the value is rounded down to a multiple of 16 and
                        ' then scaled by 16.5. Example: 40 Mod 16 is 8, 40 - 8 = 32, and 32 * 16.5
                        ' = 528 ft, which is 32 rods. A small value such as 5 gives 1 * 16.5 =
                        ' 16.5 ft, or 1 rod.
                        answer = answer * 16.5
                    Case "mi"
                        remainder = value Mod 5280
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 5280
                End Select
            Case "yd"
                Select Case secondUnit
                    Case "rd"
                        remainder = value Mod 5
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        ' A rod is 5.5 yd. Example: 23 Mod 5 is 3, 23 - 3 = 20, and 20 * 5.5 = 110
                        ' yd, which is exactly 20 rods.
                        answer = answer * 5.5
                    Case "mi"
                        remainder = value Mod 1760
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 1760
                End Select
            Case "rd"
                Select Case secondUnit
                    Case "mi"
                        remainder = value Mod 320
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 320
                End Select
            Case "oz"
                Select Case secondUnit
                    Case "lb"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                    Case "t"
                        remainder = value Mod 32000
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        ' This uses 32000 oz per ton. Example: 40000 Mod 32000 is 8000, 40000 -
                        ' 8000 = 32000, and 32000 * 32000 gives a very large ounce value, while
                        ' any value below 32000 becomes 1 * 32000 = 32000 oz, or 1 t.
                        answer = answer * 32000
                End Select
            Case "lb"
                Select Case secondUnit
                    Case "t"
                        remainder = value Mod 2000
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2000
                End Select
            Case "drop"
                Select Case secondUnit
                    Case "pinch"
                        remainder = value Mod 6
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 6
                    Case "ds"
                        remainder = value Mod 12
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 12
                    Case "tsp"
                        remainder = value Mod 96
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 96
                    Case "tbsp"
                        remainder = value Mod 288
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 288
                    Case "fl oz"
                        remainder = value Mod 576
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 576
                    Case "gi"
                        remainder = value Mod 2304
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2304
                    Case "c"
                        remainder = value Mod 4608
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4608
                    Case "pt"
                        remainder = value Mod 9216
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 9216
                    Case "qt"
                        remainder = value Mod 18432
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 18432
                    Case "gal"
                        remainder = value Mod 73728
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 73728
                End Select
            Case "pinch"
                Select Case secondUnit
                    Case "ds"
                        remainder = value Mod 2
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2
                    Case "tsp"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                    Case "tbsp"
                        remainder = value Mod 48
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 48
                    Case "fl oz"
                        remainder = value Mod 96
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 96
                    Case "gi"
                        remainder = value Mod 384
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 384
                    Case "c"
                        remainder = value Mod 768
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 768
                    Case "pt"
                        remainder = value Mod 1536
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 1536
                    Case "qt"
                        remainder = value Mod 3072
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 3072
                    Case "gal"
                        remainder = value Mod 12288
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 12288
                End Select
            Case "ds"
                Select Case secondUnit
                    Case "tsp"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    Case "tbsp"
                        remainder = value Mod 24
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 24
                    Case "fl oz"
                        remainder = value Mod 48
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 48
                    Case "gi"
                        remainder = value Mod 192
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 192
                    Case "c"
                        remainder = value Mod 384
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 384
                    Case "pt"
                        remainder = value Mod 768
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 768
                    Case "qt"
                        remainder = value Mod 1536
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 1536
                    Case "gal"
                        remainder = value Mod 6144
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 6144
                End Select
            Case "tsp"
                Select Case secondUnit
                    Case "tbsp"
                        remainder = value Mod 3
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 3
                    Case "fl oz"
                        remainder = value Mod 6
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 6
                    Case "gi"
                        remainder = value Mod 24
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 24
                    Case "c"
                        remainder = value Mod 48
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 48
                    Case "pt"
                        remainder = value Mod 96
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 96
                    Case "qt"
                        remainder = value Mod 192
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 192
                    Case "gal"
                        remainder = value Mod 768
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 768
                End Select
            Case "tbsp"
                Select Case secondUnit
                    Case "fl oz"
                        remainder = value Mod 2
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2
                    Case "gi"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    Case "c"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                    Case "pt"
                        remainder = value Mod 32
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 32
                    Case "qt"
                        remainder = value Mod 64
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 64
                    Case "gal"
                        remainder = value Mod 256
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 256
                End Select
            Case "fl oz"
                Select Case secondUnit
                    Case "gi"
                        remainder = value Mod 4
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4
                    Case "c"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    Case "pt"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                    Case "qt"
                        remainder = value Mod 32
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 32
                    Case "gal"
                        remainder = value Mod 128
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 128
                End Select
            Case "gi"
                Select Case secondUnit
                    Case "c"
                        remainder = value Mod 2
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2
                    Case "pt"
                        remainder = value Mod 4
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4
                    Case "qt"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    Case "gal"
                        remainder = value Mod 32
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 32
                End Select
            Case "c"
                Select Case secondUnit
                    Case "pt"
                        remainder = value Mod 2
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2
                    Case "qt"
                        remainder = value Mod 4
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4
                    Case "gal"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                End Select
            Case "pt"
                Select Case secondUnit
                    Case "qt"
                        remainder = value Mod 2
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 2
                    Case "gal"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    ' Pint to peck and bushel only appear in Dry Volume. pt to pk uses 16 and pt
                    ' to bu uses 64, because a peck is 8 qt and a bushel is 4 pk.
                    Case "pk"
                        remainder = value Mod 16
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 16
                    Case "bu"
                        remainder = value Mod 64
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 64
                End Select
            Case "qt"
                Select Case secondUnit
                    Case "gal"
                        remainder = value Mod 4
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4
                    Case "pk"
                        remainder = value Mod 8
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 8
                    Case "bu"
                        remainder = value Mod 32
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 32
                End Select
            Case "pk"
                Select Case secondUnit
                    Case "bu"
                        remainder = value Mod 4
                        answer = value - remainder
                        If answer = 0 Then answer = 1
                        answer = answer * 4
                End Select
            ' An original unit with no case returns the value as given. The same happens for a
            ' known original unit paired with an unlisted converted unit, because answer was set
            ' to value on entry.
            Case Else ' Leave value the same
                answer = value
        End Select
        Return answer
    End Function
#End Region

#Region "Get Random Unit Pairs"
    ''' <summary>
    ''' Builds the pool of 100 unit pairs that GenerateNewData picks from. Each pass draws a
    ''' direction and then one of the five categories at random. When that category has checked
    ''' units, GetUnitPair makes a pair from them; a draw that lands on an empty category adds
    ''' nothing, and the loop tries again. Categories with any checked unit are therefore drawn
    ''' about equally often, whatever their unit counts.
    ''' </summary>
    Private Function GetUnitPairs() As TCollection(Of UnitPair)
        ' Highest index of the empty unit pairs to create
        Const maxUnitPairs As Integer = 99

        ' Instantiate a UnitPair collection to hold the newly created unit pairs
        Dim unitPairCollection As New TCollection(Of UnitPair)

        ' Create Unit Collections
        Dim weightUnits As TCollection(Of MeasuresUnit) = Nothing
        Dim liquidVolumeUnits As TCollection(Of MeasuresUnit) = Nothing
        Dim dryVolumeUnits As TCollection(Of MeasuresUnit) = Nothing
        Dim linearUnits As TCollection(Of MeasuresUnit) = Nothing
        Dim cookingUnits As TCollection(Of MeasuresUnit) = Nothing

        ' Load Units based on selectedMeasures
        weightUnits = GetSelectedUnits("Weight")
        ' GetSelectedUnits returns an empty collection rather than Nothing for a category that is
        ' unchecked or has no checked units. The Count tests below rely on that.
        liquidVolumeUnits = GetSelectedUnits("Liquid Volume")
        dryVolumeUnits = GetSelectedUnits("Dry Volume")
        linearUnits = GetSelectedUnits("Linear")
        cookingUnits = GetSelectedUnits("Cooking")

        ' Verify that the user has selected at least one unit
        If weightUnits.Count = 0 And liquidVolumeUnits.Count = 0 And _
        dryVolumeUnits.Count = 0 And linearUnits.Count = 0 And _
        cookingUnits.Count = 0 Then
            ' No units have been selected, so create a collection of empty units, return the collection and exit the function
            Dim k As Integer
            ' With no units selected at all, the 100 pairs (indices 0 to maxUnitPairs) are blank
            ' pairs from GetEmptyUnitPair. Generation still has a full pool to index into and
            ' still produces exercises.
            For k = 0 To maxUnitPairs
                Dim newUnitPair As New UnitPair
                newUnitPair = GetEmptyUnitPair()
                unitPairCollection.Add(newUnitPair)
            Next
            Return unitPairCollection
        End If

        ' count only rises when a pair is actually added. It ends the loop at 100 pairs, the same
        ' size as the blank pool built above.
        Dim direction, count As Integer

        ' Loop until 100 unit pairs have been added
        Do While count < 100
            ' GetUnitPair treats 0 as small-to-large and any other value as large-to-small. The
            ' Mixed draw of 0 or 1 therefore covers both branches, chosen again for every pair.
            Select Case Me.ConversionDirection
                Case USMeasureConversionDirectionEnumeration.SmallLarge
                    direction = CType(USMeasureConversionDirectionEnumeration.SmallLarge, Integer)
                Case USMeasureConversionDirectionEnumeration.LargeSmall
                    direction = CType(USMeasureConversionDirectionEnumeration.LargeSmall, Integer)
                Case USMeasureConversionDirectionEnumeration.Mixed
                    ' Generate a random number between 0 & 1
                    direction = MyRandom.Next(2)
            End Select

            Dim conversionUnitType As Integer
            Dim newUnitPair As New UnitPair

            ' Generate a random number between 0 & 4
            conversionUnitType = MyRandom.Next(5)
            ' Next(5) returns 0 to 4, one value per category in the order Weight, Liquid Volume,
            ' Dry Volume, Linear, Cooking.
            Select Case conversionUnitType
                Case 0
                    If Not weightUnits Is Nothing Then
                        If weightUnits.Count > 0 Then
                            newUnitPair = New UnitPair()
                            newUnitPair = GetUnitPair(direction, weightUnits)
                            ' Set conversionDirection
                            newUnitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                            'Add Unit Pair to Unit Pair Collection
                            unitPairCollection.Add(newUnitPair)
                            count += 1
                        End If
                    End If
                Case 1
                    If Not liquidVolumeUnits Is Nothing Then
                        If liquidVolumeUnits.Count > 0 Then
                            newUnitPair = New UnitPair()
                            newUnitPair = GetUnitPair(direction, liquidVolumeUnits)
                            ' Set conversionDirection
                            newUnitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                            'Add Unit Pair to Unit Pair Collection
                            unitPairCollection.Add(newUnitPair)
                            count += 1
                        End If
                    End If
                Case 2
                    If Not dryVolumeUnits Is Nothing Then
                        If dryVolumeUnits.Count > 0 Then
                            newUnitPair = New UnitPair()
                            newUnitPair = GetUnitPair(direction, dryVolumeUnits)
                            ' Set conversionDirection
                            newUnitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                            'Add Unit Pair to Unit Pair Collection
                            unitPairCollection.Add(newUnitPair)
                            count += 1
                        End If
                    End If
                Case 3
                    If Not linearUnits Is Nothing Then
                        If linearUnits.Count > 0 Then
                            newUnitPair = New UnitPair()
                            newUnitPair = GetUnitPair(direction, linearUnits)
                            ' Set conversionDirection
                            newUnitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                            'Add Unit Pair to Unit Pair Collection
                            unitPairCollection.Add(newUnitPair)
                            count += 1
                        End If
                    End If
                Case 4
                    If Not cookingUnits Is Nothing Then
                        If cookingUnits.Count > 0 Then
                            newUnitPair = New UnitPair()
                            newUnitPair = GetUnitPair(direction, cookingUnits)
                            ' Set conversionDirection
                            newUnitPair.ConversionDirection = CType(direction, USMeasureConversionDirectionEnumeration)

                            'Add Unit Pair to Unit Pair Collection
                            unitPairCollection.Add(newUnitPair)
                            count += 1
                        End If
                    End If
            End Select
            ' Increment the loop thread counter to prevent endless loops
            Dim i As Integer
            ' A local declared inside a VB loop body without an initializer keeps its value
            ' between iterations, so i counts every pass, not just successful ones. After 10000
            ' passes the loop stops even if fewer than 100 pairs were built.
            i += 1
            If i = 10000 Then
                Exit Do
            End If
        Loop
        Return unitPairCollection
    End Function

    ''' <summary>
    ''' Returns copies of the checked units in the named category, keeping their Measures order.
    ''' Only units whose category is also checked are returned. Each copy carries Abbreviation,
    ''' Level and Category, but not Name or Checked, so changes made to the returned units do not
    ''' affect Measures.
    ''' </summary>
    Private Function GetSelectedUnits(ByVal categoryName As String) As TCollection(Of MeasuresUnit)
        Dim selectedUnits As New TCollection(Of MeasuresUnit)
        Dim newUnit As MeasuresUnit
        For Each measuresCollection As MeasuresCategory In Me.Measures
            If measuresCollection.Name = categoryName Then
                If measuresCollection.Checked = True Then
                    For Each localUnit As MeasuresUnit In measuresCollection.Units
                        If localUnit.Checked = True Then
                            ' Create New Unit based on localUnit
                            newUnit = New MeasuresUnit()
                            newUnit.Abbreviation = localUnit.Abbreviation
                            newUnit.Level = localUnit.Level
                            newUnit.Category = localUnit.Category
                            ' Loads selected units to collection
                            selectedUnits.Add(newUnit)
                        End If
                    Next
                End If
            End If
        Next
        Return selectedUnits
    End Function

    ''' <summary>
    ''' Builds one pair from a category's selected units, always taking the smaller unit from an
    ''' earlier index and the larger from a later one. Direction 0 makes the smaller unit the
    ''' original; any other value swaps the roles so the larger unit is converted into the smaller.
    ''' Category is set only on the original unit.
    ''' </summary>
    Private Function GetUnitPair(ByVal direction As Integer, ByVal units As TCollection(Of MeasuresUnit)) As UnitPair
        Dim pair As New UnitPair()

        ' conversionDirection = SmallLarge
        If direction = 0 Then
            ' With a single selected unit, the original and converted units are the same, which
            ' gives a conversion from a unit to itself. With two units, index 0 and index 1 are
            ' always used.
            Select Case units.Count
                Case 1
                    pair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.OriginalUnit.Level = units.Item(0).Level
                    pair.OriginalUnit.Category = units.Item(0).Category
                    pair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(0).Level
                Case 2
                    pair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.OriginalUnit.Level = units.Item(0).Level
                    pair.OriginalUnit.Category = units.Item(0).Category
                    pair.ConvertedUnit.Abbreviation = units.Item(1).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(1).Level
                ' firstIndex falls in 0 to Count - 2 and secondIndex in firstIndex + 1 to Count -
                ' 1, so the second unit always comes later in the list. Example with in, ft, yd:
                ' firstIndex is 0 or 1; if it is 0, secondIndex is 1 or 2.
                Case Else
                    ' Generate a random number between 0 & units.Count - 2
                    Dim firstIndex As Integer = MyRandom.Next(units.Count - 1)
                    pair.OriginalUnit.Abbreviation = units.Item(firstIndex).Abbreviation
                    pair.OriginalUnit.Level = units.Item(firstIndex).Level
                    pair.OriginalUnit.Category = units.Item(firstIndex).Category

                    ' Generate a random number between firstIndex + 1 & units.Count - 1
                    Dim secondIndex As Integer = MyRandom.Next(firstIndex + 1, units.Count)
                    pair.ConvertedUnit.Abbreviation = units.Item(secondIndex).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(secondIndex).Level
            End Select
            Return pair
        Else ' conversionDirection = LargeSmall
            ' This mirrors the branch above: the earlier, smaller unit becomes the converted unit
            ' and the later unit becomes the original. With in, ft, yd, a draw of indices 0 and 2
            ' gives yd to in.
            Select Case units.Count
                Case 1
                    pair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(0).Level
                    pair.OriginalUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.OriginalUnit.Level = units.Item(0).Level
                    pair.OriginalUnit.Category = units.Item(0).Category
                Case 2
                    pair.ConvertedUnit.Abbreviation = units.Item(0).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(0).Level
                    pair.OriginalUnit.Abbreviation = units.Item(1).Abbreviation
                    pair.OriginalUnit.Level = units.Item(1).Level
                    pair.OriginalUnit.Category = units.Item(1).Category
                Case Else
                    ' Generate a random number between 0 & units.Count - 2
                    Dim firstIndex As Integer = MyRandom.Next(units.Count - 1)
                    pair.ConvertedUnit.Abbreviation = units.Item(firstIndex).Abbreviation
                    pair.ConvertedUnit.Level = units.Item(firstIndex).Level

                    ' Generate a random number between firstIndex + 1 & units.Count - 1
                    Dim secondIndex As Integer = MyRandom.Next(firstIndex + 1, units.Count)
                    pair.OriginalUnit.Abbreviation = units.Item(secondIndex).Abbreviation
                    pair.OriginalUnit.Level = units.Item(secondIndex).Level
                    pair.OriginalUnit.Category = units.Item(secondIndex).Category
            End Select
            Return pair
        End If
    End Function

    ''' <summary>
    ''' Builds a blank pair with empty abbreviations and Level 1 on both sides, used for the pool
    ''' when no unit is selected. No Category is set.
    ''' </summary>
    Private Shared Function GetEmptyUnitPair() As UnitPair
        Dim pair As New UnitPair
        pair.OriginalUnit.Abbreviation = String.Empty
        pair.OriginalUnit.Level = 1
        pair.ConvertedUnit.Abbreviation = String.Empty
        pair.ConvertedUnit.Level = 1
        Return pair
    End Function
#End Region

#End Region

#Region "Set Solution and Solution Format"
    ''' <summary>
    ''' The set's current RemainderOptions is copied into each value set before it is solved, so a
    ''' changed option takes effect at the next solve without redrawing any values.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As USMeasureValueSet In ValueSets
            valueSet.RemainderOptions = Me.RemainderOptions
            valueSet.CalculateSolution()
        Next
    End Sub
#End Region

#Region "Create Exercises, Structure, and Refresh Structures - DONE"
    ' Create exercises - DONE
    Public Sub CreateExercises()
        ' First, clear the items collection
        Me.Items.Clear()
        ' Next, create the exercise based on the ValueSet
        Dim newExercise As USMeasureExercise
        ' ExerciseIndex records the position in ValueSets. EditItem uses it to update the matching
        ' answer-bank entry, so Items must be rebuilt whenever ValueSets is reordered.
        For i As Integer = 0 To ValueSets.Count - 1
            newExercise = New USMeasureExercise(ValueSets(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub

    ' Create Structure - DONE
    Public Sub CreateStructure()
        ' Every item is built in turn, including its answer line. This must follow CreateExercises
        ' and precede RefreshStructure, which formats the structures built here.
        For Each localExercise As Exercise In Me.Items
            ' Sets the structure for each exercise, including the answer line
            localExercise.CreateStructure()
        Next
    End Sub

    ' Refresh Structure - DONE
    Public Sub RefreshStructure()
        ' The loops below iterate Items as USMeasureExercise, so every item must be of that type,
        ' which CreateExercises guarantees. The steps run in order: format and number each
        ' exercise, size and toggle the answer lines, measure, then give every exercise the widest
        ' outer width.
        Dim localExercise As USMeasureExercise
        Dim maxTextWidth As Integer

        ' Create Outer Rectange and format
        For Each localExercise In Me.Items
            ' Fonts and colors come from the inherited Appearance and Numbering settings, so a
            ' change there appears after Refresh, with no regeneration.
            localExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            localExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Set Answer Line Visibility
        SetAnswerLines()

        ' Set Measurements
        For Each localExercise In Me.Items
            ' Answer-line width and visibility are set just above, before measuring, so the
            ' dimensions computed here can include them.
            localExercise.CalculateDimensions()
        Next

        ' Find MaxWidth
        For Each localExercise In Me.Items
            ' maxTextWidth starts at 0. An empty Items collection leaves it at 0 and the final
            ' loop does nothing.
            If maxTextWidth < localExercise.OuterWidth Then
                maxTextWidth = localExercise.OuterWidth
            End If
        Next

        ' Set MaxWidth
        For Each localExercise In Me.Items
            localExercise.MaxWidth = maxTextWidth
        Next
    End Sub

    ''' <summary>
    ''' Gives every exercise the same answer-line width, the widest answer label in the set, so the
    ''' lines align. Visibility follows the set's AnswerLine option. If no label is wider than 0,
    ''' the shared width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim currentExercise As Exercise
        ' Set Max Answer Line Width
        Dim tempAnswerLabelWidth As Integer
        Dim maxAnswerLabelWidth As Integer
        ' Used to Toggle Display setting of Answer Line
        Dim tempAnswerLine As Boolean = AnswerLine

        ' Set Max Width
        For Each currentExercise In Me.Items
            ' The first pass only measures and the second applies, because the shared width is
            ' known only after every exercise has been checked.
            tempAnswerLabelWidth = currentExercise.AcquireAnswerLabelWidth()
            If tempAnswerLabelWidth > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = tempAnswerLabelWidth
            End If
        Next

        ' Set Visibility and Width
        For Each currentExercise In Me.Items
            currentExercise.AnswerLineWidth = maxAnswerLabelWidth
            currentExercise.SetAnswerLineVisibility(tempAnswerLine)
        Next
    End Sub
#End Region

#Region "Shuffle Item - DONE"
    ' Shuffles Items and ValueSets - code can be copied over for future IClass, IScheme, 
    ' and IExerciseSet implementations.  Limited to two level cascade in Scheme and IExerciseSet.
    ' !!!! Typically do NOT need to override this method for future IClass implementations.
    Public Overrides Sub Shuffle()
        ' Create temporary collections
        Dim rndCollection As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        ' rndCollection is a shuffled list of positions 0 to Count - 1. Entry i of both temporary
        ' collections is the clone found at position rndCollection(i), so ValueSets and Items are
        ' reordered with the same permutation.
        Dim tempValueSets As New TCollection(Of USMeasureValueSet)
        Dim tempItems As New ItemCollection

        ' Clones are taken before the originals are cleared, because clearing would otherwise
        ' leave nothing to copy from.
        For i As Integer = 0 To Me.ValueSets.Count - 1
            ' Load scrambled values of items to tempItems collection
            tempValueSets.Add(CType(Me.ValueSets.Item(rndCollection.Item(i)).Clone(), USMeasureValueSet))
            tempItems.Add(CType(Me.Items.Item(rndCollection.Item(i)).Clone(), Exercise))
        Next

        ' Clear item collection
        Me.ValueSets.Clear()
        ' Both collections are emptied and then refilled from the temporary clones in shuffled
        ' order.
        Me.Items.Clear()

        ' Load values of tempItems collection to Items collection
        For Each tempValueSet As USMeasureValueSet In tempValueSets
            Me.ValueSets.Add(CType(tempValueSet.Clone(), USMeasureValueSet))
        Next
        For Each tempItem As Exercise In tempItems
            Me.Items.Add(CType(tempItem.Clone(), Exercise))
        Next

        ' Rebuild the exercises so each one wraps its entry in ValueSets, which the set saves.
        Me.CreateExercises()
        ' Rebuilding the structure and refreshing the layout gives the reordered exercises fresh
        ' numbering and shared widths.
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub
#End Region

#Region "XmlElement and Options File - DONE"
    ''' <summary>
    ''' Writes the saved form of the set. The set's element holds, in order, the General properties,
    ''' the base ExerciseSet content, a Measures element with one child per category and a ValueSets
    ''' element with one child per value set. ReadElement expects the Measures children in the same
    ''' order as the Measures collection.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Write the Start Tag of USMeasure
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Write Properties Element
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write ExerciseSet properties
        writer = MyBase.WriteElement(writer)

        ' Write Measures
        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        ' Categories are written in collection order, and that order is what ReadElement relies on
        ' when matching children to categories by position.
        For Each category As MeasuresCategory In Me.Measures
            writer = category.WriteXml(writer)
        Next
        ' Write End Element
        writer.WriteEndElement()

        ' Write Valuesets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueset As USMeasureValueSet In ValueSets
            writer = valueset.WriteXml(writer)
        Next

        ' Write End Element
        writer.WriteEndElement()

        ' Write End Element
        writer.WriteEndElement()

        ' Return XmlWriter
        Return writer
    End Function

    ''' <summary>
    ''' The options form holds the same properties and Measures selection as WriteElement but no
    ''' ValueSets, so it stores settings without any generated exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Write Start Tag
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Write the Properties Element
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write Exercise Default Properties
        writer = MyBase.WriteOptions(writer)

        ' Write Measures
        writer.WriteStartElement("Measures", "http://www.zallalor.com")
        For Each category As MeasuresCategory In Me.Measures
            writer = category.WriteXml(writer)
        Next
        ' Write End Element
        writer.WriteEndElement()

        ' Write End Element
        writer.WriteEndElement()

        ' Return XmlWriter
        Return writer

    End Function

    ''' <summary>
    ''' Reads back what WriteElement wrote. The General properties and base content come first. The
    ''' Measures children are then applied by position to the categories built by LoadMeasures, and
    ''' each ValueSets child becomes a new value set appended to ValueSets. Nothing is cleared
    ''' first, so ValueSets is expected to be empty, as it is after construction.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Read the Element properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Read the ExerciseSet properties
        MyBase.ReadElement(iterator)

        Dim childNodes As XPathNodeIterator
        Dim baseIterator As XPathNodeIterator

        ' Read Measures
        baseIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
        ' SelectDescendants matches the first Measures element, including the current node itself.
        ' MoveNext positions the iterator on it before its element children are taken.
        baseIterator.MoveNext()
        childNodes = baseIterator.Current.SelectChildren(XPathNodeType.Element)
        ' Each category advances the child iterator by one node and reads from it, so the saved
        ' categories must be in the same order as the catalogue from LoadMeasures. This step runs
        ' only when the saved element has children.
        If childNodes.Count > 0 Then
            For Each category As MeasuresCategory In Me.Measures
                childNodes.MoveNext()
                category.ReadXml(childNodes)
            Next
        End If

        ' Read valuesets
        Dim currentIterator As XPathNodeIterator
        Dim myValueSet As USMeasureValueSet

        baseIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        baseIterator.MoveNext()
        childNodes = baseIterator.Current.SelectChildren(XPathNodeType.Element)

        ' Each child element of ValueSets holds one value set. Its own child elements are handed
        ' to ReadXml, and the result is appended in file order, which keeps the saved exercise
        ' order.
        If childNodes.Count > 0 Then
            Do While childNodes.MoveNext
                myValueSet = New USMeasureValueSet()
                currentIterator = childNodes.Current.SelectChildren(XPathNodeType.Element)
                myValueSet.ReadXml(currentIterator)
                ValueSets.Add(myValueSet)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Applies a saved options element: the General properties, the base options and then the
    ''' Measures selection, matched by position exactly as in ReadElement. Existing ValueSets are
    ''' left untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Read the Element properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Read Element and ExerciseSet properties
        MyBase.ReadOptions(iterator)

        Dim childNodes As XPathNodeIterator
        Dim currentIterator As XPathNodeIterator

        ' Read Measures
        currentIterator = iterator.Current.SelectDescendants("Measures", "http://www.zallalor.com", True)
        currentIterator.MoveNext()
        childNodes = currentIterator.Current.SelectChildren(XPathNodeType.Element)
        If childNodes.Count > 0 Then
            For Each category As MeasuresCategory In Me.Measures
                childNodes.MoveNext()
                category.ReadXml(childNodes)
            Next
        End If
    End Sub
#End Region

#Region "Edit Item - DONE"
    ''' <summary>
    ''' Edits one exercise in place. Only items of the Exercise type are handled, and they are cast
    ''' directly to USMeasureExercise. When the edit reports a change, the answer-bank entry at the
    ''' exercise's index is replaced with the new formatted solution and True is returned. In every
    ''' other case the function ends with its default result, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim modified As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = ZallaLor.MathResourceStudio.Enums.ItemTypeEnumeration.Exercise Then
            Dim usMeasureExerciseTemp As USMeasureExercise

            ' DirectCast needs the item to really be a USMeasureExercise. Exercises created by
            ' CreateExercises always are.
            usMeasureExerciseTemp = DirectCast(item, USMeasureExercise)

            modified = usMeasureExerciseTemp.Edit()

            If modified = True Then
                ' ExerciseIndex is the exercise's position from CreateExercises or Clone, so the
                ' answer-bank entry changed here matches the exercise that was edited.
                AnswerBank.ChangeAnswerBank(usMeasureExerciseTemp.ExerciseIndex, usMeasureExerciseTemp.AcquireFormattedSolution)

                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the MeasuresSelector on the current Measures, whatever the propertyId. On OK, every
    ''' category and unit takes its Checked state from the matching tree node, and each category
    ''' also takes its expansion. The set is then regenerated and True is returned. Cancelling
    ''' leaves Measures as it was and returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        ' Create New Dialog
        Using dlg As New MeasuresSelector(Me.Measures)
            Dim result As DialogResult
            result = dlg.ShowDialog()
            ' Retrieve data
            If result = DialogResult.OK Then
                ' Tree node i is applied to category i and child node j to unit j, so the dialog's
                ' tree must list categories and units in the same order as Measures.
                For i As Integer = 0 To dlg.TreeView1.Nodes.Count - 1
                    Dim localCategoryNode As TreeNode = dlg.TreeView1.Nodes.Item(i)
                    Measures(i).Checked = localCategoryNode.Checked
                    Measures(i).IsExpanded = localCategoryNode.IsExpanded
                    For j As Integer = 0 To localCategoryNode.Nodes.Count - 1
                        Dim localNode As TreeNode = localCategoryNode.Nodes.Item(j)
                        Me.Measures(i).Units.Item(j).Checked = localNode.Checked
                    Next
                Next
                ' The new selection only affects output once the values and unit pairs are
                ' redrawn, so the whole set is regenerated.
                Me.ExerciseSetGenerate()
                Return True
            End If
        End Using
    End Function
#End Region

    ' Deep Cloning
    Public Overrides Function Clone() As Object
        ' Create shallow copy
        Dim clonedMeasure As USMeasure = DirectCast(MemberwiseClone(), USMeasure)
        ' Create deep copy
        clonedMeasure._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of USMeasureValueSet))
        ' The memberwise copy already shares every reference field with the original. Only
        ' ValueSets is replaced with its own clone before the base class finishes the copy.
        clonedMeasure = DirectCast(MyBase.Clone(clonedMeasure), USMeasure)
        ' The copy's exercises are rebuilt on its own value sets, so an edit of a copied exercise
        ' is the one that the copy saves.
        clonedMeasure.CreateExercises()
        ' The copy's structure and layout are then built on its own exercises, with fresh widths
        ' and numbering.
        clonedMeasure.CreateStructure()
        clonedMeasure.RefreshStructure()
        ' Return deep copy
        Return clonedMeasure
    End Function
End Class
