' Builds a place-value exercise set: it draws random numbers between RangeLow and RangeHigh,
' scales them to the chosen decimals, and turns each one into a PlaceValueValueSet and then a
' PlaceValueExercise. Generation runs GenerateNewData, then three per-set passes over ValueSets
' (digits, selected digit, place value), then CreateExercises and CreateStructure. Update and
' reopen repeat only the later steps, so stored values are kept. Settings, RoundToSelections flags
' and value sets are saved to and loaded from XML, and the property grid exposes the range,
' distribution, decimals and answer-line options.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

Public Class PlaceValue
    Inherits ExerciseSet

#Region "Instance Variables"
    Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
    ''' <summary>
    ''' Holds one entry per exercise. CreateExercises builds Items from it by position, so Items and
    ''' ValueSets stay index-aligned.
    ''' </summary>
    Private _valueSets As New TCollection(Of PlaceValueValueSet)
    ''' <summary>
    ''' Its items are matched to stored selections by position when read, so it must already hold
    ''' enough entries before ReadRoundTosCollection runs.
    ''' </summary>
    Private _roundToCollection As New TCollection(Of PatternItem)
    ''' <summary>
    ''' Together with _rangeLow, the defaults give a range of 1 to 9999.
    ''' </summary>
    Private _rangeHigh As Long = 9999
    Private _rangeLow As Long = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Kept as text and handed to AcquireDecimalMultipliers during generation.
    ''' </summary>
    Private _decimals As String = CStr(0)
#End Region

#Region "Accessors/Modifiers"

    <Browsable(True)> _
    Public Property TextAlignment() As AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(ByVal Value As AlignmentEnumeration)
            _textAlignment = Value
        End Set
    End Property

    Public ReadOnly Property ValueSets() As TCollection(Of PlaceValueValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public ReadOnly Property RoundToCollection() As TCollection(Of PatternItem)
        Get
            Return _roundToCollection
        End Get
    End Property

    ''' <summary>
    ''' These validator bounds match the range text that GetProperties shows in the grid comment.
    ''' </summary>
    <Browsable(True), _
    PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), _
    New Object() {0L, 9999999999999L})> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Long)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), _
    New Object() {0L, 9999999999999L})> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Long)
            _rangeLow = Value
        End Set
    End Property

    ''' <summary>
    ''' Has two displayed labels; GetProperties sizes the radio row by this count.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property
    <Browsable(True)> _
    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))> _
    <TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

#End Region

#Region "Property Grid Methods"

    ''' <summary>
    ''' Adds rows to the group returned by GetInitialProperties, each bound by name to a property of
    ''' this object, then lets GetFinalProperties finish. The range, distribution and decimals rows
    ''' are tagged ExerciseSetGenerate, while the answer-line row is tagged DocumentRefresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing = True Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim group As PropertyEnumerator = Nothing
        Dim groupGeneral As PropertyEnumerator = Nothing
        Dim text1 As String
        group = GetInitialProperties(propGrid)

        groupGeneral = propGrid.AppendProperty(group, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", String.Empty)
        groupGeneral.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        groupGeneral.Property.Value.Look = New PropertyCheckboxLook()
        groupGeneral.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        groupGeneral.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Built from the same bounds as the validators and formatted in the current culture, for
        ' example "0 to 9,999,999,999,999" under a US English setting.
        text1 = (0).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        groupGeneral = propGrid.AppendProperty(group, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", String.Empty)
        groupGeneral.Property.Comment = "Sets the high end of the value range. Valid values: " & text1
        groupGeneral.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        groupGeneral = propGrid.AppendProperty(group, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", String.Empty)
        groupGeneral.Property.Comment = "Sets the low end of the value range. Valid values: " & text1
        groupGeneral.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        groupGeneral = propGrid.AppendProperty(group, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", String.Empty)
        groupGeneral.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        groupGeneral.Property.Value.Look = New PropertyRadioButtonLook()
        ' With two displayed values, the row is made two lines tall so each radio button gets its
        ' own line.
        groupGeneral.Property.HeightMultiplier = groupGeneral.Property.Value.GetDisplayedValues.Length
        groupGeneral.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        groupGeneral.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        groupGeneral = propGrid.AppendProperty(group, 8001, "Decimals", Me, "Decimals", String.Empty)
        groupGeneral.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        groupGeneral.Property.Comment = "Sets the number of decimal places in each number."

        Call GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructor"

    Sub New()
        MyBase.New()

        ' WriteElement uses this as the name of the element it writes.
        Me.ElementName = "PlaceValue"
        Me.Name = "Place Value"
        Me.Instructions.Text = "Determine the place value of the underlined digit."

        'The following property settings are default.
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region "ExerciseSet Methods"

    ''' <summary>
    ''' Full regeneration: draws new values first, then runs each per-set pass, then builds
    ''' exercises and their structures from the prepared sets before the base class step.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Keeps the current values but reruns every later step, including choosing the selected digit.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        'Call the update for the underlying objects
        ValueToDigits()
        GetSelectedDigitIndex()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Unlike the generate and update paths, this skips DetermineSelectedDigitIndex. It then
    ''' refreshes the structure before passing the width to the base class.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ValueToDigits()
        SetPlaceValue()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises values and retries a draw that equals an earlier value. Each value
    ''' is a random whole number from the adjusted range, multiplied by an entry picked through
    ''' GetRandomCounter100 from the multipliers built from Decimals.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeMin As Long = RangeLow
        Dim rangeMax As Long = RangeHigh
        Dim duplicate As Boolean

        ' The minimum passes through CheckMinValue before the ranges are built, so both the ranges
        ' and the draws use the adjusted value.
        rangeMin = Utilities.CheckMinValue(rangeMin, rangeMax)
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeMin, rangeMax)

        Dim decimalMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ' Old sets and the duplicate tally are reset so each generation starts fresh.
        ValueSets.Clear()

        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            Dim attemptCount As Integer = 0
            Dim valueSet As PlaceValueValueSet
            Dim value As Decimal
            ' attemptCount counts the draws for this exercise. The loop ends on the first unique
            ' value or after at most 1001 draws.
            Do While True
                value = New Decimal(Utilities.GetRandomLong(rangeMin, rangeMax, Distribution, ranges))
                value *= decimalMultipliers(Utilities.GetRandomCounter100)

                'Test for duplicate.
                For j As Integer = 0 To i - 1
                    ' The first exercise has nothing to compare against, so duplicate keeps its
                    ' False default and the first draw is taken at once.
                    If value = ValueSets(j).Value Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                'Duplicate not found.  Add to ValueSet, exit loop.
                If duplicate = False Then
                    valueSet = New PlaceValueValueSet
                    valueSet.Value = value
                    ValueSets.Add(valueSet)
                    Exit Do

                    'Duplicate found.  If 1000 repetitions reached, add to ValueSet, increment counter, exit loop.  Else, increment repetitions.
                Else
                    ' On the draw where attemptCount is 1000, a duplicate is kept anyway and
                    ' counted. For example, if draws 0 to 999 all repeat earlier values, draw 1000
                    ' is stored whether or not it repeats, and the check below then exits.
                    If attemptCount = 1000 Then
                        valueSet = New PlaceValueValueSet
                        valueSet.Value = value
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If

                attemptCount += 1
                ' Guarantees an exit after the forced add, because attemptCount has just become
                ' 1001.
                If attemptCount > 1000 Then
                    Exit Do
                End If
            Loop
        Next

        'Turn on the CTRL button if needed.
        If DuplicateCount > 0 Then
            ' Only ever turned on here, so a run with no duplicates leaves an earlier True in
            ' place.
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Each of these helpers forwards one step to every value set. ExerciseSetGenerate and
    ''' ExerciseSetUpdate call them in the order digits, selected digit, place value.
    ''' </summary>
    Private Sub ValueToDigits()
        For Each sv As PlaceValueValueSet In ValueSets
            sv.ValueToDigits()
        Next
    End Sub

    Private Sub GetSelectedDigitIndex()
        For Each sv As PlaceValueValueSet In ValueSets
            sv.DetermineSelectedDigitIndex()
        Next
    End Sub

    Private Sub SetPlaceValue()
        For Each sv As PlaceValueValueSet In ValueSets
            sv.SetPlaceValue()
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items. ExerciseIndex records each exercise's position in ValueSets, which
    ''' EditItem later uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim ex As PlaceValueExercise

        Items.Clear()

        For i As Integer = 0 To ValueSets.Count - 1

            ex = New PlaceValueExercise(ValueSets.Item(i))
            ex.ExerciseIndex = i
            Items.Add(ex)
        Next

    End Sub

    ''' <summary>
    ''' Formats every exercise first, then sets answer lines, and only then calculates dimensions,
    ''' so sizes include the final answer-line width and visibility.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As GeneralExercise

        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Works in two passes: the first finds the widest answer label, and the second gives every
    ''' exercise that width and the AnswerLine setting, so all lines match. With no items, nothing
    ''' is set.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim answerWidth As Integer
        Dim exercise As Items.Exercise
        Dim visible As Boolean = AnswerLine
        Dim answerMaxWidth As Integer
        For Each exercise In Items
            answerWidth = exercise.AcquireAnswerLabelWidth
            If answerWidth > answerMaxWidth Then
                answerMaxWidth = answerWidth
            End If
        Next

        For Each exercise In Items
            exercise.AnswerLineWidth = answerMaxWidth
            exercise.SetAnswerLineVisibility(visible)
        Next

    End Sub

#End Region

#Region "Shuffle"
    ''' <summary>
    ''' Reorders value sets and exercises with the same scrambled index list, so position i in both
    ''' comes from the same source position and the pairing holds. Clones are taken from the
    ''' originals before the collections are cleared, then cloned again as they go back in.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim swap As Integer

        Dim tempValueSetCollection As New TCollection(Of PlaceValueValueSet)
        Dim tempItemCollection As New Items.ItemCollection()
        Dim swapExerciseCollection As TCollection(Of Integer)

        swapExerciseCollection = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            swap = swapExerciseCollection(i)
            tempValueSetCollection.Add(DirectCast(ValueSets.Item(swap).Clone(), PlaceValueValueSet))
            tempItemCollection.Add(DirectCast(Me.Items.Item(swap).Clone(), Items.Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each sv As PlaceValueValueSet In tempValueSetCollection
            ValueSets.Add(DirectCast(sv.Clone(), PlaceValueValueSet))
        Next

        For Each item As Items.Exercise In tempItemCollection
            Items.Add(DirectCast(item.Clone(), Items.Exercise))
        Next

    End Sub
#End Region

#Region "XmlMethods"

    'Output
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Writes in the order general properties, base content, round-to selections, value sets.
        ' ReadElement finds the last two by element name.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer = WriteRoundTosCollection(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each sv As PlaceValueValueSet In ValueSets
            writer = sv.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves only settings (general properties, base options and round-to selections), without the
    ''' value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        writer = Me.WriteRoundTosCollection(writer)

        writer.WriteEndElement()
        Return writer
    End Function

    'Input
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' Value sets read here are added to whatever ValueSets already holds.
        If iterator Is Nothing = False Then

            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim iteratorRoundToSelections As XPathNodeIterator
            iteratorRoundToSelections = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
            ReadRoundTosCollection(iteratorRoundToSelections)

            Dim iteratorValueSets As XPathNodeIterator
            Dim iteratorValues As XPathNodeIterator
            iteratorValueSets = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves onto the first ValueSets element. Each of its child elements is one value set,
            ' and that set's own child elements are handed to its ReadXml.
            iteratorValueSets.MoveNext()
            iteratorValueSets = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
            If iteratorValueSets.Count > 0 Then
                Do While (iteratorValueSets.MoveNext()) = True
                    Dim sv As New PlaceValueValueSet
                    iteratorValues = iteratorValueSets.Current.SelectChildren(XPathNodeType.Element)
                    sv.ReadXml(iteratorValues)
                    ValueSets.Add(sv)
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores round-to selections before the general properties, the reverse of the order
    ''' ReadElement uses.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            Dim iteratorRoundToSelections As XPathNodeIterator
            iteratorRoundToSelections = iterator.Current.SelectDescendants("RoundToSelections", "http://www.zallalor.com", True)
            ReadRoundTosCollection(iteratorRoundToSelections)

            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Writes one Selection element per item, in collection order, holding Active as True or False
    ''' text. Only the flags are saved, not the item values.
    ''' </summary>
    Private Function WriteRoundTosCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("RoundToSelections", "http://www.zallalor.com")
        For Each pattern As PatternItem In RoundToCollection
            writer.WriteStartElement("Selection")
            writer.WriteAttributeString("selected", CStr(pattern.Active))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Matches stored selections to RoundToCollection by position: the n-th Selection sets item n's
    ''' Active. A Nothing iterator leaves the flags unchanged.
    ''' </summary>
    Private Sub ReadRoundTosCollection(ByVal iteratorRoundToSelections As XPathNodeIterator)
        If iteratorRoundToSelections Is Nothing Then
            Exit Sub
        End If

        Dim counter As Integer

        iteratorRoundToSelections.MoveNext()
        iteratorRoundToSelections = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
        If iteratorRoundToSelections.Count > 0 Then
            Dim iteratorRoundItem As XPathNodeIterator
            Do While (iteratorRoundToSelections.MoveNext()) = True
                iteratorRoundItem = iteratorRoundToSelections.Current.SelectChildren(XPathNodeType.Element)
                ' Current here is the Selection element itself, so its first attribute is the
                ' selected flag written by WriteRoundTosCollection.
                iteratorRoundItem.Current.MoveToFirstAttribute()
                ' CBool reads back the True or False text that CStr wrote.
                RoundToCollection(counter).Active = CBool(iteratorRoundItem.Current.Value)
                counter += 1
            Loop
        End If
    End Sub

#End Region

#Region "EditItem"
    ''' <summary>
    ''' Returns True only when the item is an exercise and its Edit succeeds, after replacing that
    ''' exercise's answer-bank entry by ExerciseIndex. Every other path returns the Boolean default,
    ''' False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean
        If item Is Nothing = False AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim ex As PlaceValueExercise
            ex = DirectCast(item, PlaceValueExercise)
            If ex.Edit() = True Then
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function
#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone copies the fields, then ValueSets is replaced by the collection's own clone
    ''' so the copy has its own list before the base class continues the cloning.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedSet As PlaceValue
        clonedSet = DirectCast(MemberwiseClone(), PlaceValue)

        clonedSet._valueSets = DirectCast(ValueSets.Clone, TCollection(Of PlaceValueValueSet))

        'Call the base class clone so that the derived class can use it for deeper cloning.
        clonedSet = DirectCast(MyBase.Clone(clonedSet), PlaceValue)

        Return clonedSet
    End Function

#End Region

End Class
