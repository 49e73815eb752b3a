' Builds a set of basic percent exercises, each pairing a random whole number with a percent taken
' from the user's percent list. Generation draws distinct number/percent pairs into ValueSets and
' computes each solution and hidden position. It then wraps each value set in an exercise item at
' the same index and builds that item's layout. An update only recomputes solutions and hidden
' positions, and a refresh reformats items and aligns the hidden labels. ValueSets and Items are
' kept in the same order, which Shuffle preserves by applying one permutation to both. Settings
' appear in a property grid and are saved to XML together with the value sets.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports VisualHint.SmartPropertyGrid

Public Class PercentBasic : Inherits ExerciseSet
#Region "Enumerations"
    ''' <summary>
    ''' Defaults to hiding the answer; SetHiddenValues turns this setting into the per-value-set
    ''' integer that SetHiddenValueLabelWidths reads as 0 percent, 1 number, 2 answer.
    ''' </summary>
    Private _hiddenValue As PercentBasicHiddenValueType = PercentBasicHiddenValueType.Answer
    <PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random")> _
     <Browsable(True)> _
    Public Property HiddenValue() As PercentBasicHiddenValueType
        Get
            Return _hiddenValue
        End Get
        Set(ByVal Value As PercentBasicHiddenValueType)
            _hiddenValue = Value
        End Set
    End Property
    Private _hiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line
    <Browsable(True), PropertyValueDisplayedAs("Line", "Box", "Blank")> _
    Public Property HiddenValueStyle() As HiddenValueDisplayStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal Value As HiddenValueDisplayStyleEnumeration)
            _hiddenValueStyle = Value
        End Set
    End Property
#End Region
#Region "Properties"
    ''' <summary>
    ''' Exposed read-only, so callers and Shuffle change its contents rather than replacing the
    ''' collection.
    ''' </summary>
    Private _valueSets As New TCollection(Of PercentBasicValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of PercentBasicValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' Holds the user's percent list as text; GenerateNewData passes it to
    ''' Utilities.GetRandomIntegerArray with 200 and indexes the result with GetRandomCounter200.
    ''' </summary>
    Private _percents As String = CStr(10)
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorPercent), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Percents() As String
        Get
            Return _percents
        End Get
        Set(ByVal Value As String)
            _percents = Value
        End Set
    End Property
    Private _rangeHigh As Integer = 999
    ''' <summary>
    ''' The 0 to 999999999 bounds here match the "Valid values" text that GetProperties builds for
    ''' this row and for RangeLow.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999999}), _
    Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999999}), _
    Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property
    Private _round As Boolean
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal Value As Boolean)
            _round = Value
        End Set
    End Property
    ''' <summary>
    ''' Only copied onto each value set in SetSolutions, so changing it needs no new random data.
    ''' </summary>
    Private _currency As Boolean
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Rows appear in the order they are appended, between the base class's initial and final rows.
    ''' Rows tagged ExerciseSetGenerate (percent, range, distribution, round) feed GenerateNewData.
    ''' Rows tagged ExerciseSetUpdate (hidden value, style, currency) feed only SetSolutions and
    ''' SetHiddenValues.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pEnum As PropertyEnumerator = Nothing
        Dim mEnum As PropertyEnumerator = Nothing

        'Initial
        pEnum = GetInitialProperties(propGrid)

        'Custom
        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.General, "Hidden Value", _
         Me, "HiddenValue", "")
        mEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        mEnum.Property.Comment = "Sets the hidden values in the questions."
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.General, "Hidden Value Style", _
         Me, "HiddenValueStyle", "")
        mEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        mEnum.Property.Comment = "Sets the display style of the hidden values."
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.General, "Percent", _
         Me, "Percents", "")
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        mEnum.Property.Comment = "Sets the percent values."

        ' Formats both bounds with current-culture grouping, giving for example "0 to
        ' 999,999,999", and reuses the text for both range rows.
        Dim low As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        Dim tText As String = " to "
        Dim high As String = 999999999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        tText = low & tText & high

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.General, "Number Range High", _
         Me, "RangeHigh", "")
        mEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & tText
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.General, "Number Range Low", _
         Me, "RangeLow", "")
        mEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & tText
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.RadioButton, "Distribution", _
         Me, "Distribution", "")
        mEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        mEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the row to the number of displayed choices, two here, so each radio button gets
        ' its own line.
        mEnum.Property.HeightMultiplier = mEnum.Property.Value.GetDisplayedValues.Length
        mEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.CheckBox, "Round", _
         Me, "Round", "")
        mEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        mEnum.Property.Value.Look = New PropertyCheckboxLook()
        mEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        mEnum = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.CurrencyCheckBox, "Currency", _
         Me, "Currency", "")
        mEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        mEnum.Property.Value.Look = New PropertyCheckboxLook()
        mEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        mEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        GetFinalProperties(propGrid)

    End Sub
#Region "Constructor"
    ''' <summary>
    ''' HasAnswerBank is enabled because EditItem writes edited solutions back into the answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "PercentBasic"
        Name = "Percent - Basic"
        Instructions.Text = "Calculate the given percent of each value."
        HasAnswerBank = True
    End Sub
#End Region
#Region "Handlers"
    ''' <summary>
    ''' The order matters: value sets must exist before solutions and hidden positions are set on
    ''' them. Exercises are created from the finished value sets, and structure is built only once
    ''' the items exist.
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
    ''' After loading, the value sets are complete, so only solutions and items are rebuilt.
    ''' SetHiddenValues is not called, so the hidden positions the value sets hold are kept rather
    ''' than drawn again.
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
    ''' Keeps the current numbers and percents and recomputes only solutions and hidden positions;
    ''' with Random, new hidden positions are drawn on every update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        SetHiddenValues()
        MyBase.ExerciseSetUpdate()
    End Sub
#End Region
#Region " Generate Data / Create Exercises /Create Structure / Refresh"
    ''' <summary>
    ''' Fills ValueSets with exactly NumberOfExercises entries. Each entry is drawn from the range
    ''' and percent list and retried while it repeats an earlier pair.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim percent As Integer
        Dim rVal As Integer = RangeLow                     'LOWEST RANDOM VALUE POSSIBLE.
        Dim rHighVal As Integer = RangeHigh                     'HIGHEST RANDOM VALUE POSSIBLE.
        Dim percentArray() As Integer = Utilities.GetRandomIntegerArray(Percents, 200)
        Dim rNumber As Integer                          'RANDOM NUMBER.
        Dim incidenceOfThisValue As Boolean             'NO INCIDENCE OF VALUE FOUND IN PREVIOUS VALUES.
        Dim d As Integer                            'COUNTER.
        rVal = Utilities.CheckMinValue(rVal, rHighVal)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rVal, rHighVal)
        ValueSets.Clear()                               'CLEAR EXISTING VALUE SETS.
        DuplicateCount = 0
        For ctr As Integer = 0 To NumberOfExercises - 1
            d = 0                                                 'INITIALIZE DUPLICATE COUNTER
            ' d counts attempts from 0. A unique pair exits at once. On the attempt where d is
            ' 1000, a duplicate is accepted and counted, and d then becomes 1001, which ends the
            ' loop. So each exercise gets one value set after at most 1001 draws.
            Do
                rNumber = Utilities.GetDistributedRandomInteger(rVal, rHighVal, Distribution, ranges)     'GET RANDOM NUMBER OF SPECIFIED DIGITS
                If Round Then
                    rNumber = CInt(Utilities.RoundToHighestValue(rNumber))
                End If
                percent = percentArray(Utilities.GetRandomCounter200())
                ' A pair counts as a duplicate only when both the number and the percent match an
                ' earlier entry, so 50 at 10 percent and 50 at 20 percent can both appear. For the
                ' first exercise this loop does not run and the flag stays False.
                For ctr2 As Integer = 0 To ctr - 1        'CHECK FOR INCIDENCE OF VALUE IN PREVIOUS VALUES
                    If rNumber = ValueSets(ctr2).NumericValue And _
                    percent = ValueSets(ctr2).Percent Then
                        incidenceOfThisValue = True                             'INCIDENCE OF NUMERIC VALUE FOUND.
                        Exit For
                    Else
                        incidenceOfThisValue = False                            'NO INCIDENCE OF NUMERIC VALUE FOUND.
                    End If
                Next
                If Not incidenceOfThisValue Then                              'INCIDENCE OF VALUE NOT FOUND.
                    Dim valueSet As New PercentBasicValueSet
                    valueSet.NumericValue = rNumber
                    valueSet.Percent = percent
                    ValueSets.Add(valueSet)                 'ADD TO VALUE SETS.
                    Exit Do
                Else
                    If d = 1000 Then                  'DUPLICATE EXERCISE FOUND 1000 TIMES. 
                        Dim valueSet As New PercentBasicValueSet
                        valueSet.NumericValue = rNumber
                        valueSet.Percent = percent
                        ValueSets.Add(valueSet)             'ADD TO VALUE SETS.
                        DuplicateCount += 1
                    End If
                End If
                d += 1
            Loop While d <= 1000
        Next
        ' Only ever set to True here; a run with no duplicates leaves the flag as it was.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub
    ''' <summary>
    ''' Currency is assigned before CalculateSolution, so the calculation sees the current setting;
    ''' the display style is copied as its integer value.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As PercentBasicValueSet In ValueSets
            valueSet.Currency = Currency
            valueSet.CalculateSolution()
            valueSet.HiddenValueStyle = CInt(HiddenValueStyle)
        Next
    End Sub
    Private Sub SetHiddenValues()
        ' r.Next(3) yields 0, 1 or 2, one of the three positions matched in
        ' SetHiddenValueLabelWidths.
        Dim r As New Random
        For Each valueSet As PercentBasicValueSet In ValueSets
            If HiddenValue = PercentBasicHiddenValueType.Random Then
                valueSet.HiddenValue = r.Next(3)
            Else
                valueSet.HiddenValue = CInt(HiddenValue)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per value set. ExerciseIndex records the value
    ''' set's position, which EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        'NOTE: MUST REMOVE AND EXPRESSION ITEMS FIRST.
        Dim o As Int32
        Me.Items.Clear()                                'CLEAR EXISTING ITEMS.
        For o = 0 To ValueSets.Count - 1                'SET ITEMS FOR EACH VALUE SET.
            Dim exercise As New PercentBasicExercise(ValueSets(o))
            exercise.ExerciseIndex = o
            Me.Items.Add(exercise)
        Next
    End Sub
    Public Sub CreateStructure()
        For Each x As Exercise In Items
            x.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' Formatting comes first, because label widths are measured from the formatted exercises.
    ''' Dimensions are calculated only after SetHiddenValueLabelWidths has equalized those widths.
    ''' The For Each casts every item to PercentBasicExercise, as CreateExercises creates them.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim align As Integer = AcquireCurrencyAlignmentFactor()
        For Each exercise As PercentBasicExercise In Items
            exercise.CurrencyAlignmentFactor = align
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetHiddenValueLabelWidths()
        For Each exercise As PercentBasicExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' The first pass finds the widest percent, number and answer label across all exercises. The
    ''' second pass gives each exercise's hidden label the width for its kind, so the blanks line
    ''' up. For example, percent widths 20, 35 and 28 give every percent-hidden exercise 35. Hidden
    ''' values other than 0 to 2 leave the width unchanged.
    ''' </summary>
    Public Sub SetHiddenValueLabelWidths()
        Dim aWidth As Integer
        Dim nWidth As Integer
        Dim pWidth As Integer
        Dim width As Integer
        For Each exercise As PercentBasicExercise In Items
            width = exercise.PercentLabelWidth()
            If width > pWidth Then
                pWidth = width
            End If
            width = exercise.NumberLabelWidth()
            If width > nWidth Then
                nWidth = width
            End If
            width = exercise.AcquireAnswerLabelWidth()
            If width > aWidth Then
                aWidth = width
            End If
        Next
        For Each exercise As PercentBasicExercise In Items
            Select Case exercise.AcquireHiddenValue()
                Case 0
                    exercise.SetPercentLabelWidth(pWidth)
                Case 1
                    exercise.SetNumberLabelWidth(nWidth)
                Case 2
                    exercise.SetAnswerLabelWidth(aWidth)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' One scrambled index list reorders both collections, keeping each value set beside its
    ''' exercise. For example, {2,0,1} puts value set 2 and item 2 first. The code expects Items and
    ''' ValueSets to have the same count.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of Integer)
        Dim newItems As ItemCollection
        Dim newValueSets As New TCollection(Of PercentBasicValueSet)
        newItems = New ItemCollection
        scrambled = Utilities.GetScrambledIntegers(ValueSets.Count)
        For ctr As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(scrambled(ctr)))
            newItems.Add(DirectCast(Me.Items(scrambled(ctr)), Exercise))
        Next
        ' Both collections are cleared and refilled in place rather than replaced.
        ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet As PercentBasicValueSet In newValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exerciseItem As Exercise In newItems
            Me.Items.Add(exerciseItem)
        Next
    End Sub
#End Region
#Region "XML Support"
    ''' <summary>
    ''' Writes an element named after ElementName holding the general properties and the base-class
    ''' content. A ValueSets container follows, with one child element per value set written by that
    ''' value set; ReadElement reads this layout back.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PercentBasicValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() '</ValueSets>

        writer.WriteEndElement() '</ElementName>
        Return writer
    End Function
    ''' <summary>
    ''' Saves only the settings, with no value sets, inside an Options element.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'WRITE PROPERTIES
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() '</Options>
        Return writer
    End Function
    ''' <summary>
    ''' A null iterator returns without reading anything.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'READ PROPERTIES
        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        Dim groupIterator As XPathNodeIterator
        'valueSets
        Dim grpIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        grpIterator.MoveNext()
        grpIterator = grpIterator.Current.SelectChildren(XPathNodeType.Element)
        If grpIterator.Count > 0 Then
            Do While grpIterator.MoveNext
                Dim valueSet As New PercentBasicValueSet
                groupIterator = grpIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(groupIterator)
                ' Loaded value sets are appended to whatever ValueSets already holds.
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'READ PROPERTIES
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region
#Region "Item Support"
    ''' <summary>
    ''' Returns True only when the exercise's editor reports a change; the answer bank entry at
    ''' ExerciseIndex is then replaced with the new formatted solution. In every other case the
    ''' function returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PercentBasicExercise = DirectCast(item, PercentBasicExercise)
            Dim r As Boolean = exercise.Edit()
            If r Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function
#End Region
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies field references, so the value set collection is cloned
        ' separately to give the copy its own collection before the base Clone overload copies the
        ' rest.
        Dim clone0 As PercentBasic = DirectCast(Me.MemberwiseClone(), PercentBasic)

        'THESE WILL NOT BE COPIED AUTOMATICALLY,
        clone0._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of PercentBasicValueSet))

        'COPY REMAINDER
        clone0 = DirectCast(Clone(clone0), PercentBasic)
        Return clone0
    End Function
End Class
