' Builds a worksheet set of percent exercises. Each exercise pairs a number with a percent, and
' one of the percent, the number or the answer is hidden. GenerateNewData fills ValueSets with
' random, mostly distinct pairs drawn from the configured ranges. SetSolutions and SetHiddenValues
' then stamp each value set, and CreateExercises wraps each value set in a
' PercentAdvancedExercise. The layout passes (CreateStructure, RefreshStructure) run only after
' that. ValueSets is the state that every step shares, and it is the part that WriteElement and
' ReadElement save and restore alongside the grid-edited properties.
Imports ZallaLor.MathResourceStudio.MyCollections

Public Class PercentAdvanced
    Inherits DocData.ExerciseSet

#Region " Fields "

    ''' <summary>
    ''' Which part of each question is hidden. SetHiddenValues turns it into a per-value-set
    ''' integer, and the Random choice picks one of three per set.
    ''' </summary>
    Private _hiddenValue As PercentAdvancedHiddenValueType = PercentAdvancedHiddenValueType.Answer
    Private _hiddenValueStyle As Enums.HiddenValueDisplayStyleEnumeration = Enums.HiddenValueDisplayStyleEnumeration.Line

    ''' <summary>
    ''' The generated number/percent pairs. CreateExercises builds one exercise per entry, in order,
    ''' and XML persistence saves and restores this collection rather than the exercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentAdvancedValueSet)

    Private _percents As String = CStr(10)
    Private _percentRangeHigh As Integer = 100
    Private _percentRangeLow As Integer = 10
    ''' <summary>
    ''' Decimal settings are kept as strings and handed to Math.Utilities.AcquireDecimalMultipliers
    ''' in GenerateNewData.
    ''' </summary>
    Private _percentDecimals As String = CStr(0)
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 1
    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
    Private _decimals As String = CStr(0)
    Private _round As Boolean
    Private _currency As Boolean
#End Region

#Region " Properties "

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random"), ComponentModel.Browsable(True)> _
    Public Property HiddenValue() As PercentAdvancedHiddenValueType
        Get
            Return Me._hiddenValue
        End Get
        Set(ByVal value As PercentAdvancedHiddenValueType)
            Me._hiddenValue = value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Line", "Box", "Blank"), ComponentModel.Browsable(True)> _
    Public Property HiddenValueStyle() As Enums.HiddenValueDisplayStyleEnumeration
        Get
            Return Me._hiddenValueStyle
        End Get
        Set(ByVal value As Enums.HiddenValueDisplayStyleEnumeration)
            Me._hiddenValueStyle = value
        End Set
    End Property

    Public ReadOnly Property ValueSets() As TCollection(Of PercentAdvancedValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
     ComponentModel.Editor(GetType(Properties.Editors.EditorPercent), GetType(Drawing.Design.UITypeEditor)), _
     ComponentModel.Browsable(True)> _
    Public Property Percents() As String
        Get
            Return Me._percents
        End Get
        Set(ByVal value As String)
            Me._percents = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999), _
     ComponentModel.Browsable(True)> _
    Public Property PercentRangeHigh() As Integer
        Get
            Return Me._percentRangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._percentRangeHigh = value
        End Set
    End Property
    <ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)> _
    Public Property PercentRangeLow() As Integer
        Get
            Return Me._percentRangeLow
        End Get
        Set(ByVal value As Integer)
            Me._percentRangeLow = value
        End Set
    End Property
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
     ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor)), _
     ComponentModel.Browsable(True)> _
    Public Property PercentDecimals() As String
        Get
            Return Me._percentDecimals
        End Get
        Set(ByVal value As String)
            Me._percentDecimals = value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999999999), _
     ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999999999), _
     ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
    End Property
    <ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As Enums.DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
     ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor)), _
     ComponentModel.Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), _
     ComponentModel.Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return Me._round
        End Get
        Set(ByVal value As Boolean)
            Me._round = value
        End Set
    End Property
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), _
     ComponentModel.Browsable(True)> _
    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal value As Boolean)
            Me._currency = value
        End Set
    End Property

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnumTop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        propEnumTop = Me.GetInitialProperties(propGrid)
        propEnum = propGrid.AppendProperty(propEnumTop, Enums.PropertyIdEnumeration.General, "Hidden Value", Me, "HiddenValue", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the hidden values in the questions."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum = propGrid.AppendProperty(propEnumTop, Enums.PropertyIdEnumeration.General, "Hidden Value Style", Me, "HiddenValueStyle", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the display style of the hidden values."
        propEnum.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate

#Region " Percent "

        ' Mirrors the 0 to 9999 validator on the percent range properties, formatted for the
        ' current culture; for example, "N0" gives "0 to 9,999" under an English culture.
        Dim validInstructions As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendSubCategory(propEnumTop, Enums.PropertyIdEnumeration.General, "Percent")
        Dim propEnumPercent As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.General, "Range High", Me, "PercentRangeHigh", "")
        propEnumPercent.Property.Comment = "Sets the high end of the percent value range. Valid values: " & validInstructions
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.General, "Range Low", Me, "PercentRangeLow", "")
        propEnumPercent.Property.Comment = "Sets the low end of the percent value range. Valid values: " & validInstructions
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.General, "Decimals", Me, "PercentDecimals", "")
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent.Property.Comment = "Sets the number of decimal places in the percent value. For a specific percent (e.g., 17.5%), set the high and low range to the same value and set the decimals to the appropiate place."

#End Region

#Region " Number "

        ' Same as above for the number range, matching its 0 to 999999999 validator.
        validInstructions = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        propEnum = propGrid.AppendSubCategory(propEnumTop, Enums.PropertyIdEnumeration.General, "Number")
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnumPercent.Property.Comment = "Sets the high end of the number value range. Valid values: " & validInstructions
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnumPercent.Property.Comment = "Sets the low end of the number value range. Valid values: " & validInstructions
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propEnumPercent.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnumPercent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per displayed choice, so the two-choice radio list (Normal, Balanced) gets
        ' double height.
        propEnumPercent.Property.HeightMultiplier = propEnumPercent.Property.Value.GetDisplayedValues.Length
        propEnumPercent.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        propEnumPercent = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent.Property.Comment = "Sets the number of decimal places in each number."
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        propEnumPercent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnumPercent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnumPercent.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent = propGrid.AppendProperty(propEnum, Enums.PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        propEnumPercent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnumPercent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnumPercent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        propEnumPercent.Property.Comment = "Determines whether exercises are formatted as currency."

#End Region

        ' Runs last, so whatever the base class appends comes after the Percent and Number
        ' sub-categories.
        Me.GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()

        Me.ElementName = "PercentAdvanced"
        Me.Name = "Percent - Advanced"
        Me.Instructions.Text = "Calculate the given percent of each value."
        ' Required for EditItem, which writes edited solutions back into AnswerBank.
        Me.HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Full regeneration: new pairs first, then solutions and hidden parts computed from them.
    ''' Exercises and their structure are built last, because CreateExercises reads ValueSets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        SetHiddenValues()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub
    ''' <summary>
    ''' Skips GenerateNewData and SetHiddenValues, so the value sets read by ReadElement are kept as
    ''' loaded. Solutions and exercises are rebuilt from them, and layout is refreshed for the given
    ''' width via the base call.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub
    ''' <summary>
    ''' The base refresh runs before RefreshStructure, so the exercise layout is redone after it.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()
        RefreshStructure()

    End Sub
    ''' <summary>
    ''' Redoes only what depends on HiddenValue and HiddenValueStyle, the two properties tagged
    ''' ExerciseSetUpdate in GetProperties; the numbers in ValueSets are left unchanged.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetSolutions()
        SetHiddenValues()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises pairs. Each pair draws a number from
    ''' RangeLow..RangeHigh, optionally rounded and scaled by a random decimal multiplier, and a
    ''' percent from the table built by AcquirePercentValues, scaled the same way. Each exercise
    ''' tries up to 1001 times (tryCount 0 to 1000) to avoid a pair whose Number and Percent both
    ''' equal an earlier set's. On the last try the duplicate is kept and counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim rangeLow As Int64 = Me.RangeLow
        Dim rangeHigh As Int64 = Me.RangeHigh
        ' Multipliers for the percent value, built from PercentDecimals; the next line builds
        ' those for the number, from Decimals.
        Dim numberMultipliers() As Decimal = Math.Utilities.AcquireDecimalMultipliers(Me.PercentDecimals, 100)
        Dim multipliers() As Decimal = Math.Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)
        ' A 101-entry table of percents drawn once per generation; each exercise picks a random
        ' entry from it.
        Dim percentValues() As Integer = Me.AcquirePercentValues(Me.PercentRangeLow, Me.PercentRangeHigh)
        Dim rValue As Decimal
        Dim digitRanges As TCollection(Of Math.DigitRange)
        Dim duplicate As Boolean
        Dim tryCount As Integer
        Dim numberRV As Int64
        Dim percentDecimal As Decimal

        ' Both bounds go through CheckMinValue and SetRanges before any draws, and the digit
        ' ranges are reused for every GetRandomLong call.
        rangeLow = Math.Utilities.CheckMinValue(rangeLow, rangeHigh)
        digitRanges = Math.Utilities.SetRanges(rangeLow, rangeHigh)

        Me.ValueSets.Clear()
        ' Reset so ShowDuplicates reflects only this generation.
        Me.DuplicateCount = 0

        Dim exerciseCount As Integer
        Dim valueSet As PercentAdvancedValueSet

        For exerciseCount = 0 To Me.NumberOfExercises - 1

            tryCount = 0

            Do
                numberRV = Math.Utilities.GetRandomLong(rangeLow, rangeHigh, Me.Distribution, digitRanges)

                If Me.Round Then numberRV = Math.Utilities.RoundToHighestValue(numberRV)
                If Me.Currency Then
                    ' Currency ignores Decimals and treats the drawn integer as hundredths, for
                    ' example 1234 becomes 12.34. The product is a Double and is converted to
                    ' Decimal afterwards.
                    rValue = CDec(numberRV * 0.01)
                Else
                    rValue = CDec(numberRV) * multipliers(Math.Utilities.GetRandomCounter100)
                End If

                percentDecimal = CDec(percentValues(Math.Utilities.GetRandomCounter100))
                percentDecimal = percentDecimal * numberMultipliers(Math.Utilities.GetRandomCounter100)

                ' Compares against all sets added so far for earlier exercises. For the first
                ' exercise the loop body never runs, so duplicate keeps its previous value (False
                ' at first).
                For i As Integer = 0 To exerciseCount - 1
                    If rValue = Me.ValueSets(i).Number And percentDecimal = Me.ValueSets(i).Percent Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If duplicate = False Then
                    valueSet = New PercentAdvancedValueSet
                    valueSet.Number = rValue
                    valueSet.Percent = percentDecimal
                    Me.ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' If we've checked the values 1000 times
                    ' then stop and allow a duplicate
                    If tryCount = 1000 Then
                        valueSet = New PercentAdvancedValueSet
                        valueSet.Number = rValue
                        valueSet.Percent = percentDecimal
                        Me.ValueSets.Add(valueSet)
                        Me.DuplicateCount += 1
                    End If
                End If
                tryCount += 1

            Loop While tryCount <= 1000
        Next

        ' Only ever switches ShowDuplicates on; a clean generation does not turn it back off here.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub
    ''' <summary>
    ''' Draws 101 percents (indexes 0 to 100 of a VB array declared with bound 100). Each draw uses
    ''' the current Distribution and a range whose low bound has first been passed through
    ''' CheckMinValue against the high bound.
    ''' </summary>
    Private Function AcquirePercentValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As Integer()

        Dim lowRange As Integer = rangeLow
        Dim highRange As Integer = rangeHigh
        Dim percentValues(100) As Integer
        Dim percentValue As Integer
        Dim digitRanges As TCollection(Of Math.DigitRange)

        lowRange = Math.Utilities.CheckMinValue(lowRange, highRange)
        digitRanges = Math.Utilities.SetRanges(lowRange, highRange)

        For i As Integer = 0 To 100
            percentValue = Math.Utilities.GetDistributedRandomInteger(lowRange, highRange, Me.Distribution, digitRanges)
            percentValues(i) = percentValue
        Next

        Return percentValues
    End Function
    ''' <summary>
    ''' Copies Currency onto each set before CalculateSolution runs, so the solution is computed
    ''' with the current flag. It also copies the display style as an integer; it does not change
    ''' Number or Percent.
    ''' </summary>
    Private Sub SetSolutions()

        Dim valueSet As PercentAdvancedValueSet
        For Each valueSet In Me.ValueSets
            valueSet.Currency = Me.Currency
            valueSet.CalculateSolution()
            valueSet.HiddenValueStyle = CInt(Me.HiddenValueStyle)
        Next

    End Sub
    ''' <summary>
    ''' Random yields 0, 1 or 2 per set, the same three codes that SetHiddenValueLabelWidths maps to
    ''' percent, number and answer. Any other choice stores the enum's integer value on every set.
    ''' </summary>
    Private Sub SetHiddenValues()

        Dim rnd As New Random
        Dim valueSet As PercentAdvancedValueSet

        For Each valueSet In Me.ValueSets
            If Me.HiddenValue = PercentAdvancedHiddenValueType.Random Then
                valueSet.HiddenValue = rnd.Next(3)
            Else
                valueSet.HiddenValue = CInt(Me.HiddenValue)
            End If
        Next

    End Sub
    ''' <summary>
    ''' ExerciseIndex is each exercise's position in ValueSets; EditItem uses it to address the
    ''' matching AnswerBank entry.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        Dim i As Integer
        Dim exercise As PercentAdvancedExercise

        For i = 0 To Me.ValueSets.Count - 1
            exercise = New PercentAdvancedExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next

    End Sub
    ''' <summary>
    ''' Items is iterated as Items.Exercise, so every item must be an exercise, which
    ''' CreateExercises guarantees.
    ''' </summary>
    Public Sub CreateStructure()

        Dim item As Items.Exercise

        For Each item In Me.Items
            item.CreateStructure()
        Next

    End Sub
    ''' <summary>
    ''' Exercises are iterated as PercentAdvancedExercise. Formatting and numbering are applied to
    ''' all of them before label widths are set, and CalculateDimensions runs in a separate pass
    ''' only after every hidden-value width has been assigned, because those widths depend on the
    ''' whole set.
    ''' </summary>
    Public Sub RefreshStructure()

        ' One factor is computed for the whole set and given to every exercise.
        Dim alignmentFactor As Integer = AcquireCurrencyAlignmentFactor()
        Dim exercise As PercentAdvancedExercise

        For Each exercise In Me.Items
            exercise.CurrencyAlignmentFactor = alignmentFactor
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        Me.SetHiddenValueLabelWidths()

        For Each exercise In Me.Items
            exercise.CalculateDimensions()
        Next

    End Sub
    ''' <summary>
    ''' First pass: the widest percent, number and answer labels across all exercises. Second pass:
    ''' each exercise receives only the width for the part it hides, so the blanks in one column
    ''' share a width. With no items every width stays 0 and nothing is set.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()

        Dim answerLabelWidth As Integer
        Dim percentLabelWidth As Integer
        Dim numberLabelWidth As Integer
        Dim labelWidth As Integer
        Dim exercise As PercentAdvancedExercise

        For Each exercise In Me.Items
            labelWidth = exercise.AcquirePercentLabelWidth
            If labelWidth > percentLabelWidth Then
                percentLabelWidth = labelWidth
            End If

            labelWidth = exercise.AcquireNumberLabelWidth
            If labelWidth > numberLabelWidth Then
                numberLabelWidth = labelWidth
            End If

            labelWidth = exercise.AcquireAnswerLabelWidth
            If labelWidth > answerLabelWidth Then
                answerLabelWidth = labelWidth
            End If

        Next

        For Each exercise In Me.Items
            Select Case exercise.AcquireHiddenValue
                Case 0
                    exercise.SetPercentLabelWidth(percentLabelWidth)
                Case 1
                    exercise.SetNumberLabelWidth(numberLabelWidth)
                Case 2
                    exercise.SetAnswerLabelWidth(answerLabelWidth)
            End Select
        Next

    End Sub


    ''' <summary>
    ''' Reorders value sets and exercises by one scrambled index list, so both collections follow
    ''' the same permutation. Indexing Items by ValueSets.Count relies on CreateExercises having
    ''' made one item per value set.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim valueSetList As New TCollection(Of PercentAdvancedValueSet)
        Dim itemList As New Items.ItemCollection
        Dim scrambledList As TCollection(Of Integer)
        Dim valueSetShuffle As PercentAdvancedValueSet
        Dim itemShuffle As Items.Exercise
        Dim i As Integer

        scrambledList = Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For i = 0 To Me.ValueSets.Count - 1
            ' Clones are taken before the Clear calls below, so the shuffled lists do not depend
            ' on the cleared collections.
            valueSetList.Add(CType(Me.ValueSets(scrambledList.Item(i)).Clone, PercentAdvancedValueSet))
            itemList.Add(CType(Me.Items.Item(scrambledList.Item(i)).Clone, Items.Exercise))
        Next

        ' Clear the collections and rebuild them using the shuffled lists
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSetShuffle In valueSetList
            Me.ValueSets.Add(CType(valueSetShuffle.Clone, PercentAdvancedValueSet))
        Next

        For Each itemShuffle In itemList
            Me.Items.Add(CType(itemShuffle.Clone, Items.Exercise))
        Next

        ' Build the exercises again from the shuffled value sets so each exercise refers to the
        ' value set it shows.
        CreateExercises()
        ' Rebuilding structure and layout gives the renumbered exercises their formatting and
        ' label widths again.
        CreateStructure()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Writes the set's element, its General properties and the base data, then a ValueSets wrapper
    ''' holding each set's XML in collection order. ReadElement looks for that wrapper by name and
    ''' namespace.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim lItem As PercentAdvancedValueSet
        For Each lItem In Me.ValueSets
            writer = lItem.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Unlike WriteElement, no value sets are written, so options carry settings but no generated
    ''' data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads the General properties and the base data. It then takes the first ValueSets descendant
    ''' and builds one value set from each child element's children, adding them in document order.
    ''' The sets are appended to ValueSets, which is not cleared here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator
            Dim valueIterator As System.Xml.XPath.XPathNodeIterator
            valueIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueIterator.MoveNext()

            valueIterator = valueIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If valueIterator.Count > 0 Then

                While valueIterator.MoveNext

                    Dim valueSet As PercentAdvancedValueSet
                    valueSet = New PercentAdvancedValueSet
                    valueSetIterator = valueIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    Me.ValueSets.Add(valueSet)

                End While

            End If

        End If


    End Sub

    ''' <summary>
    ''' Counterpart of WriteOptions: properties and base options only.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' After a successful edit, the answer bank entry at ExerciseIndex is replaced with the
    ''' exercise's formatted solution. When the item is Nothing, not an exercise, or the edit is
    ''' declined, the function ends without Return and yields the Boolean default, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        Dim exercise As PercentAdvancedExercise

        If item IsNot Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            exercise = CType(item, PercentAdvancedExercise)
            If exercise.Edit Then
                Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone copies the _valueSets reference, so the copy is given the result of
    ''' ValueSets.Clone instead. The base Clone overload then finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim newSet As PercentAdvanced = CType(Me.MemberwiseClone(), PercentAdvanced)
        newSet._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of PercentAdvancedValueSet))

        newSet = CType(Me.Clone(newSet), PercentAdvanced)

        Return newSet

    End Function

End Class
