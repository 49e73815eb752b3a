' Builds a worksheet of rounding exercises: whole numbers are drawn at random from a range, scaled
' into decimal or currency values, each given a place to round to, and rounded by the common or
' unbiased method. Per-number state lives in ValueSets, and CreateExercises wraps each value set
' in an exercise in Items at the same index, which EditItem and Shuffle rely on. Each entry point
' reruns a different tail of that pipeline: full generation draws new numbers, ExerciseSetUpdate
' keeps them, the secondary update only re-rounds, and SetupAfterOpen reuses the saved round-to
' points. Settings appear in the property grid and are saved to XML together with the round-to
' choices and the value sets.
#Region "Imports"

Imports System.Xml.XPath
Imports System.Xml
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters

#End Region

Public Class RoundingNumbers
    Inherits ExerciseSet

#Region "Public Fields"

    ''' <summary>
    ''' Backing fields for the grid-editable settings; the range defaults of 1000 to 9999 produce
    ''' four-digit numbers until the user changes them.
    ''' </summary>
    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
    ''' <summary>
    ''' Holds one value set per exercise, in exercise order; GenerateValues refills it, ReadElement
    ''' appends to it and Shuffle reorders it.
    ''' </summary>
    Private _valueSets As New TCollection(Of RoundingNumbersValueSet)
    Private _selectRounding As String = String.Empty
    ''' <summary>
    ''' Lists the round-to options in a fixed order; saved selections, the selector dialog's check
    ''' list and the value sets all refer to these entries by position.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)
    Private _roundingMethod As RoundingMethodEnumeration = RoundingMethodEnumeration.Common
    Private _rangeHigh As Long = 9999
    Private _rangeLow As Long = 1000
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Kept as text and turned into per-number decimal counts by Utilities.GetDecimalPlaces inside
    ''' SetDecimalPlaces.
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' When True, SetDecimalPlaces ignores Decimals and gives every number two decimal places.
    ''' </summary>
    Private _currency As Boolean

    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal value As AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

    Public ReadOnly Property ValueSets() As TCollection(Of RoundingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <TypeConverter(GetType(ConverterGeneric))> _
    Public Property SelectRounding() As String
        Get
            Return _selectRounding
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectRounding = value
        End Set
    End Property

    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

    <Browsable(True)> _
    Public Property RoundingMethod() As RoundingMethodEnumeration
        Get
            Return _roundingMethod
        End Get
        Set(ByVal value As RoundingMethodEnumeration)
            _roundingMethod = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999L, 9999999999L), Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999L, 9999999999L), Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <TypeConverter(GetType(ConverterGeneric)), Editor(GetType(Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), Browsable(True)> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"", ""}), Browsable(True)> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#Region "Property Grid"

    ''' <summary>
    ''' Adds this set's own settings between the shared opening and closing grid entries. Each
    ''' entry's Tag is named after one of the update methods below (ExerciseSetGenerate,
    ''' ExerciseSetUpdate, ExerciseSetUpdateSecondary) or after a document refresh, matching how
    ''' much work a change to that setting needs.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        category = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.RadioButton, "Rounding Method", Me, "RoundingMethod", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row to the number of displayed choices so each radio button gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdateSecondary
        propEnum.Property.Comment = "Sets the rounding method. Common rounding rounds the midpoint value (5) away from zero. Unbiased rounding, also known as statistician's or banker's rounding, rounds the midpoint value (5) to the nearest even number."

        ' The editor button leads to EditItem(propertyId), which opens the round-to selector
        ' instead of editing a value inline.
        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditElementExtra1, "Round To", Me, "RoundToCollection", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Selects the number values to round to."

        ' Builds the valid-range text from the same bounds as the PropertyValidator on RangeHigh
        ' and RangeLow, using the current culture's grouping. In en-US it reads "-9,999,999,999 to
        ' 9,999,999,999".
        Dim lowText As String = (-9999999999L).ToString("N0", CultureInfo.CurrentCulture)
        Dim separator As String = " to "
        Dim validValues As String
        Dim highValue As Long = 9999999999L
        validValues = lowText & separator & highValue.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        propEnum = propGrid.AppendProperty(category, PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Sets the element name used as the XML tag, the display name and the default instructions,
    ''' then fills the round-to list so that saved selections have entries to map onto.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.ElementName = "RoundingNumbers"
        Me.Name = "Rounding Numbers"
        Instructions.Text = "Round to the underlined digit."
        HasAnswerBank = True

        LoadRoundToCollection()

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Adds the thirteen round-to choices from smallest to largest place. Only Ten, Hundred and
    ''' Thousand start active. The order must stay stable, because selections are saved and restored
    ''' by index.
    ''' </summary>
    Private Sub LoadRoundToCollection()

        Dim pattern As New PatternItem
        pattern.Value = "Thousandth (0.001)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Hundredth (0.01)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Tenth (0.1)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "One (1)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Ten (10)"
        pattern.Active = True
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Hundred (100)"
        pattern.Active = True
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Thousand (1000)"
        pattern.Active = True
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Ten Thousand (10000)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Hundred Thousand (100000)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Million (1000000)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Ten Million (10000000)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Hundred Million (100000000)"
        RoundToCollection.Add(pattern)

        pattern = New PatternItem
        pattern.Value = "Billion (1000000000)"
        RoundToCollection.Add(pattern)

    End Sub

    ''' <summary>
    ''' Runs the full pipeline in order: new numbers and their rounding data, then one exercise per
    ''' value set, then the exercise layouts, then the base-class step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Rebuilds a loaded set without drawing new numbers. It reuses each value set's saved RoundTo
    ''' and saved decimal places instead of picking them again, then rebuilds the exercises and
    ''' refreshes their formatting before the base class finishes.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetDigits()
        SetRoundToPoint()
        RoundValues()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Has each exercise build its own layout. Call it after CreateExercises, because that method
    ''' replaces the Items list.
    ''' </summary>
    Public Sub CreateStructure()

        Dim item As Exercise
        For Each item In Me.Items
            item.CreateStructure()
        Next

    End Sub

    Public Overrides Sub Refresh()

        MyBase.Refresh()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' The order matters: decimal places must exist before SetDigits splits the formatted value
    ''' into digits, and round-to points must be set before RoundValues works on those digits.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        GenerateValues()
        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()

    End Sub

    ''' <summary>
    ''' Keeps the current numbers but recomputes decimals, digits, round-to points and rounded
    ''' results. It serves settings such as Decimals and Currency that change how the existing
    ''' numbers look.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetDecimalPlaces()
        SetDigits()
        SetRoundToPoints()
        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Only re-rounds with the current method and rebuilds the exercises; it finishes with the base
    ''' class's ExerciseSetUpdate.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdateSecondary()

        RoundValues()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises random numbers and avoids repeats where it can. Each
    ''' candidate is compared with every number already accepted for this set. A repeat is retried
    ''' up to 1000 times and then kept anyway and counted as a duplicate. For example, a range of
    ''' 1000 to 1000 with three exercises accepts 1000 once, then adds it twice more after the
    ''' retries run out, leaving DuplicateCount at 2.
    ''' </summary>
    Private Sub GenerateValues()

        Dim retries As Integer
        Dim number As Long
        Dim gotNumber As Boolean
        Dim value As RoundingNumbersValueSet
        Dim min As Long
        Dim max As Long
        Dim myRanges As TCollection(Of DigitRange)

        min = RangeLow
        max = RangeHigh

        ' The low bound goes through Utilities.CheckMinValue against the high bound before the
        ' digit ranges used by the balanced distribution are built.
        min = Utilities.CheckMinValue(min, max)
        myRanges = Utilities.SetRanges(min, max)

        Me.ValueSets.Clear()
        DuplicateCount = 0

        Dim i As Integer
        For i = 0 To NumberOfExercises - 1

            retries = 0

            ' Each pass of the outer loop adds exactly one value set: a unique number leaves
            ' through Exit Do, and a forced duplicate is added when retries reaches 1000, after
            ' which the counter passes 1000 and the loop ends.
            Do

                number = Utilities.GetRandomLong(min, max, Distribution, myRanges)

                Dim ii As Integer
                ' For the first exercise this loop does not run, so gotNumber keeps its starting
                ' value of False and the first number is always accepted.
                For ii = 0 To i - 1
                    If number = Me.ValueSets(ii).Number Then
                        gotNumber = True
                        Exit For
                    Else : gotNumber = False
                    End If
                Next

                If gotNumber = False Then

                    value = New RoundingNumbersValueSet
                    value.Number = number
                    Me.ValueSets.Add(value)
                    Exit Do

                ElseIf retries = 1000 Then

                    value = New RoundingNumbersValueSet
                    value.Number = number
                    Me.ValueSets.Add(value)
                    DuplicateCount += 1

                End If

                retries += 1 'break infinite loop if number range too small
            Loop While retries <= 1000

        Next

        ' Only raises the flag; a run with no duplicates leaves ShowDuplicates at whatever value
        ' it already had.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Turns each whole number into a decimal value by multiplying by 0.1 raised to the number of
    ''' decimal places. With Currency on, 4567 gets two places and becomes 45.67. Otherwise the
    ''' place count comes from the array built from Decimals, at the index returned by
    ''' Utilities.GetDecimalCounter.
    ''' </summary>
    Private Sub SetDecimalPlaces()

        Dim decPlacesInt() As Integer
        Dim scaleFactor As Decimal
        Dim decPlacesValue As Integer
        Dim valueSet As RoundingNumbersValueSet

        decPlacesInt = Utilities.GetDecimalPlaces(Decimals, 100)

        If Currency = True Then

            For Each valueSet In Me.ValueSets
                decPlacesValue = 2
                ' The power is calculated as a Double and then converted to Decimal before it
                ' scales the Long value.
                scaleFactor = CType(0.1 ^ decPlacesValue, Decimal)
                valueSet.DecimalValue = valueSet.Number * scaleFactor
                valueSet.DecimalPlaces = decPlacesValue
                valueSet.IsCurrency = True
            Next

        Else

            For Each valueSet In Me.ValueSets
                decPlacesValue = decPlacesInt(Utilities.GetDecimalCounter)
                scaleFactor = CType(0.1 ^ decPlacesValue, Decimal)
                valueSet.DecimalValue = valueSet.Number * scaleFactor
                valueSet.DecimalPlaces = decPlacesValue
                valueSet.IsCurrency = False
            Next

        End If

    End Sub

    ''' <summary>
    ''' Splits each formatted value into digits along with its decimal-place count, so it depends on
    ''' SetDecimalPlaces having run, or on decimal places loaded from XML.
    ''' </summary>
    Private Sub SetDigits()

        Dim valueSet As RoundingNumbersValueSet

        For Each valueSet In Me.ValueSets
            valueSet.DigitizedNumber.NumberToDigits(valueSet.FormattedValue, valueSet.DecimalPlaces)
        Next

    End Sub

    ''' <summary>
    ''' Passes the labels of the active round-to choices, such as "Hundred (100)", to every value
    ''' set, which chooses its own point from them. If nothing is active, it returns early and each
    ''' value set keeps its earlier round-to point.
    ''' </summary>
    Private Sub SetRoundToPoints()

        Dim roundToItems As New ArrayList
        Dim roundToItem As PatternItem
        Dim valueSet As RoundingNumbersValueSet

        'load active roundtoitems
        For Each roundToItem In Me.RoundToCollection
            If roundToItem.Active Then roundToItems.Add(roundToItem.Value)
        Next

        If roundToItems.Count < 1 Then Exit Sub

        'update roundtos
        For Each valueSet In Me.ValueSets
            valueSet.SetRoundToPoint(roundToItems)
        Next

    End Sub

    ''' <summary>
    ''' The restore version of SetRoundToPoints: each value set re-applies its own saved RoundTo
    ''' instead of choosing from the active list.
    ''' </summary>
    Private Sub SetRoundToPoint()

        Dim valueSet As RoundingNumbersValueSet

        For Each valueSet In Me.ValueSets
            valueSet.SetRoundToPoint(valueSet.RoundTo)
        Next

    End Sub

    ''' <summary>
    ''' Turns the enumeration into the method name the value sets expect. Any value other than
    ''' Common becomes "Unbiased".
    ''' </summary>
    Private Sub RoundValues()

        Dim methodName As String = String.Empty
        If Me.RoundingMethod = Enums.RoundingMethodEnumeration.Common Then _
            methodName = "Common" Else methodName = "Unbiased"
        Dim valueSet As RoundingNumbersValueSet

        For Each valueSet In Me.ValueSets
            valueSet.RoundingMethod = methodName
            valueSet.RoundValue()
        Next

    End Sub

    ''' <summary>
    ''' Replaces all exercises with fresh ones built from the value sets, giving each the index of
    ''' its value set. That index later picks the answer-bank entry to change in EditItem.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()
        Dim item As RoundingNumbersExercise

        Dim i As Integer
        For i = 0 To Me.ValueSets.Count - 1
            item = New RoundingNumbersExercise(Me.ValueSets(i))
            item.ExerciseIndex = i
            Me.Items.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' The currency alignment factor and the fonts are applied first and answer lines second, so
    ''' CalculateDimensions runs last and measures each exercise with its final formatting and
    ''' answer-line width.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim item As GeneralExercise
        Dim currencyAlignmentFactor As Integer = AcquireCurrencyAlignmentFactor()

        For Each item In Me.Items
            item.CurrencyAlignmentFactor = currencyAlignmentFactor
            item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each item In Me.Items
            item.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Gives every exercise the width of the widest answer label so the answer lines line up. With
    ''' no items, the width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim maxLabelWidth As Integer
        Dim labelWidth As Integer
        Dim item As Exercise

        For Each item In Me.Items
            labelWidth = item.AcquireAnswerLabelWidth
            If labelWidth > maxLabelWidth Then maxLabelWidth = labelWidth
        Next

        Dim displayAnswerLine As Boolean = AnswerLine

        For Each item In Me.Items
            item.AnswerLineWidth = maxLabelWidth
            item.SetAnswerLineVisibility(displayAnswerLine)
        Next

    End Sub

    ''' <summary>
    ''' Applies one random permutation to both ValueSets and Items, so value set i and exercise i
    ''' still belong together afterwards. Each element is cloned into a temporary list and cloned
    ''' again when copied back. Exercise indexes are left as they were.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim shuffledValueSets As New TCollection(Of RoundingNumbersValueSet)
        Dim shuffledItems As New ItemCollection

        Dim scrambledIntegers As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim i As Integer

        For i = 0 To ValueSets.Count - 1
            shuffledValueSets.Add(CType(ValueSets(scrambledIntegers(i)).Clone, RoundingNumbersValueSet))
            shuffledItems.Add(CType(Me.Items(scrambledIntegers(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        Dim valueSet As RoundingNumbersValueSet
        For Each valueSet In shuffledValueSets
            ValueSets.Add(CType(valueSet.Clone, RoundingNumbersValueSet))
        Next

        Dim shuffledExercise As Exercise
        For Each shuffledExercise In shuffledItems
            Me.Items.Add(CType(shuffledExercise.Clone, Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Writes the settings, the base-class content, the round-to selections and then each value
    ''' set, all inside this set's element. ReadElement looks these sections up by name.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer = WriteRoundTosCollection(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim valueSet As RoundingNumbersValueSet
        For Each valueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Saves the same settings and round-to selections as WriteElement, but no value sets, so only
    ''' the options are kept.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer = WriteRoundTosCollection(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads the settings and base-class data first, then the round-to flags, then adds one value
    ''' set for each child of the ValueSets element. Value sets are added to what is already in the
    ''' collection, not in place of it.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        ' Searches descendants for the RoundToSelections element that WriteRoundTosCollection
        ' wrote, in the same namespace.
        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)

        Dim iteratorValueSet As XPathNodeIterator
        Dim iterator2 As XPathNodeIterator
        iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator2.MoveNext()
        iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)

        If iterator2.Count > 0 Then
            While iterator2.MoveNext()
                Dim valueSet As New RoundingNumbersValueSet
                iteratorValueSet = iterator2.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iteratorValueSet)
                Me.ValueSets.Add(valueSet)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Unlike ReadElement, this restores the round-to flags before the general properties.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        Dim iteratorRoundToSelections As XPathNodeIterator = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
        ReadRoundTosCollection(iteratorRoundToSelections)
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Writes only each choice's Active flag, as a "selected" attribute in collection order, and no
    ''' labels. The saved data therefore matches choices purely by position.
    ''' </summary>
    Private Function WriteRoundTosCollection(ByVal writer As XmlTextWriter) As XmlTextWriter

        writer.WriteStartElement("RoundToSelections", "http://www.zallalor.com")
        Dim item As PatternItem

        For Each item In Me.RoundToCollection
            writer.WriteStartElement("Selection")
            writer.WriteAttributeString("selected", CStr(item.Active))
            writer.WriteEndElement()
        Next

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Restores Active flags by position from the Selection elements. The value passed to CBool is
    ''' the first attribute, which WriteRoundTosCollection writes as CStr(Active), so it is "True"
    ''' or "False". Reading stops if the file holds more selections than the collection has entries;
    ''' if it holds fewer, the remaining choices keep their current flags.
    ''' </summary>
    Private Sub ReadRoundTosCollection(ByVal iteratorRoundToSelections As XPathNodeIterator)

        If iteratorRoundToSelections Is Nothing Then Exit Sub

        iteratorRoundToSelections.MoveNext()
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
        Dim iterator As XPathNodeIterator

        If iteratorRoundToSelections.Count > 0 Then

            Dim countItems As Integer

            While iteratorRoundToSelections.MoveNext()
                iterator = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
                iterator.Current.MoveToFirstAttribute()

                If countItems >= Me.RoundToCollection.Count Then
                    'handle coding error where number of roundtos exceeds collection
                    'rare situation where number of roundtos is removed from the collection list
                    Exit While
                End If

                Me.RoundToCollection(countItems).Active = CBool(iterator.Current.Value)
                countItems += 1

            End While

        End If

    End Sub

    ''' <summary>
    ''' Opens the exercise's own editor and, if the user confirms, stores the new formatted solution
    ''' in the answer bank at that exercise's index. On every other path the function ends without a
    ''' Return, so it gives back False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If Not item Is Nothing Then

            If item.ItemType = ItemTypeEnumeration.Exercise Then

                Dim exercise As RoundingNumbersExercise = CType(item, RoundingNumbersExercise)

                If exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Ignores propertyId and always opens the round-to selector. Check-list row i maps to
    ''' RoundToCollection(i); rows that are neither checked nor unchecked keep their old flag. OK
    ''' regenerates the whole set with new random numbers and returns True; any other result
    ''' disposes the dialog and returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean

        'declarations
        Dim roundToSelector As New RoundToSelector(Me.RoundToCollection)
        Dim result As DialogResult = roundToSelector.ShowDialog()
        Dim i As Integer

        If result = Windows.Forms.DialogResult.OK Then
            For i = 0 To roundToSelector.checkList.Items.Count - 1
                If roundToSelector.checkList.GetItemCheckState(i) = CheckState.Checked Then
                    Me.RoundToCollection(i).Active = True
                ElseIf roundToSelector.checkList.GetItemCheckState(i) = CheckState.Unchecked Then
                    Me.RoundToCollection(i).Active = False
                End If
            Next
            roundToSelector.Dispose()
            ExerciseSetGenerate()
            Return True
        End If
        roundToSelector.Dispose()

    End Function

    ''' <summary>
    ''' MemberwiseClone shares the collection references, so both collections are replaced with
    ''' their own clones before the copy goes to the base Clone overload for the inherited state.
    ''' Without that, the original and the copy would share the same value sets and round-to flags.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim roundingNumber As RoundingNumbers = CType(Me.MemberwiseClone(), RoundingNumbers)
        roundingNumber._valueSets = CType(Me.ValueSets.Clone, TCollection(Of RoundingNumbersValueSet))
        roundingNumber._roundToCollection = CType(Me.RoundToCollection.Clone, TCollection(Of PatternItem))
        roundingNumber = CType(Me.Clone(roundingNumber), RoundingNumbers)
        Return roundingNumber

    End Function

#End Region

End Class
