' Builds a worksheet set of ratio conversion exercises: it draws random fractions into value sets,
' works out each set's solutions and hidden cells, and wraps each set in a
' RatioConversionsExercise whose table is laid out and drawn. Generation runs GenerateNewData,
' SetSolutions, SetOptions, CreateExercises and CreateStructure in that order. Reopening skips the
' first three and rebuilds exercises from the value sets already in ValueSets, such as those read
' by ReadElement. Exercises hold the very value set objects in ValueSets, so the two lists stay
' matched by position and ExerciseIndex. The grid settings are also written to and read from XML
' under the "General" group.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace RatioPercent
Public Class RatioConversions
    Inherits ZallaLor.MathResourceStudio.DocData.ExerciseSet

    Sub New()
        ' ElementName is also the name of the XML element that WriteElement opens for this set.
        Me.ElementName = "RatioPercent.RatioConversions"

        Me.Name = "Ratio Conversions"
        ' Each exercise gets its own value set in GenerateNewData, so these defaults make two
        ' tables of ten conversions each.
        Me.NumberOfExercises = 2
        Me.Instructions.Text = "Provide the conversions for each ratio."
        Me.HasAnswerBank = False
    End Sub

#Region "Variables"

    ''' <summary>
    ''' Count of ratio values drawn into each value set; the grid validator on the property keeps it
    ''' between 1 and 20.
    ''' </summary>
    Private _numberOfConversions As Integer = 10
    ''' <summary>
    ''' Passed to each value set's HideValues in SetOptions to choose which values the table shows.
    ''' </summary>
    Private _displayedValues As RatioConversionsDisplayedValuesEnumeration = _
                    RatioConversionsDisplayedValuesEnumeration.Ratio
    ''' <summary>
    ''' One value set per exercise, in exercise order; CreateExercises builds Items from it by
    ''' position.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of RatioConversionsValueSet)
    ''' <summary>
    ''' Passed to CalculateSolution in SetSolutions for every value set.
    ''' </summary>
    Private _ratioAs As RatioConversionsRatioAsEnumeration = _
                RatioConversionsRatioAsEnumeration.PartToWhole
    ''' <summary>
    ''' Upper bound for the random denominator in GenerateNewData; it and RangeLow are each limited
    ''' to 1..99 by the grid validators.
    ''' </summary>
    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 1
    Private _distribution As Enums.DistributionEnumeration = _
                Enums.DistributionEnumeration.Balanced
    ''' <summary>
    ''' Table width in hundredths of an inch, so the default 300 is three inches; handed to every
    ''' exercise in RefreshStructure.
    ''' </summary>
    Private _tableWidth As Integer = 300

#End Region

#Region "Properties"

    <Browsable(True), _
    PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property NumberOfConversions() As Integer
        Get
            Return _numberOfConversions
        End Get
        Set(ByVal value As Integer)
            _numberOfConversions = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Percent", "Decimal", "Fraction", "Ratio", "Mixed")> _
    Public Property DisplayedValues() As RatioConversionsDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(ByVal value As RatioConversionsDisplayedValuesEnumeration)
            _displayedValues = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers change the contents and not the collection itself; Clone replaces the
    ''' field directly.
    ''' </summary>
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of RatioConversionsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Part to Whole", "Part to Part")> _
    Public Property RatioAs() As RatioConversionsRatioAsEnumeration
        Get
            Return _ratioAs
        End Get
        Set(ByVal value As RatioConversionsRatioAsEnumeration)
            _ratioAs = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)> _
        Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enums.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200, 1400)> _
    Public Property TableWidth() As Integer
        Get
            Return _tableWidth
        End Get
        Set(ByVal value As Integer)
            _tableWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the property sheet for this RatioConverion.
    ''' </summary>
    ''' <param name="propGrid">The PropertyGrid to which the property sheet will be written.</param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' Fails at once on a missing grid rather than on the first AppendProperty call.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        'set up property and enumerator
        Dim enum1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'get base properties
        enum1 = GetInitialProperties(propGrid)

        'Start with exercise set properties
        '------------------------------------------------------------------------

        'Edit Updown feel
        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.UpDownButton5, "Number of Conversions", Me, _
                                  "NumberOfConversions", "")
        ' The edit-updown feel gives a spin box; the 1 to 20 limit itself comes from the
        ' PropertyValidator on NumberOfConversions.
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Tagged ExerciseSetGenerate like the other data settings here; only TableWidth below
        ' carries DocumentRefresh instead, as it is used only when formatting tables and not when
        ' generating values.
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of conversions in each exercise. Range 1 to 20."

        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.RadioButton, "Ratio As", Me, "RatioAs", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Row height follows the number of choices shown, so this radio list is two rows high for
        ' the two RatioAs values.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Determines whether ratio is a part-to-whole comparison (compare the first part to the " & _
        "whole) or a part-to-part comparison (compare the first part to the second part)."
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.RadioButton, "Displayed Values", Me, "DisplayedValues", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The five displayed names make this a five-row radio list.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Sets which values are provided in the table. "
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'range high
        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.General, "Values Range High", Me, _
                           "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the number value range. Valid values: " & _
            "1 to 99"
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'range low
        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.General, "Values Range Low", Me, _
                           "RangeLow", "")
        p.Property.Comment = "Sets the low end of the number value range. Valid values: " & _
            "1 to 99"
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'table width
        p = propGrid.AppendProperty(enum1, Enums.PropertyIdEnumeration.UpDownButton5, "Table Width", Me, _
                          "TableWidth", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Sets the width of the conversion table in 100's of an " & _
        "inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 1400"
        p.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh

        'get final properties
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Methods"


    Public Overrides Sub ExerciseSetGenerate()
        ' Solutions and hidden cells are set on the fresh value sets before exercises are built
        ' around them, and structures are created only once the exercises exist.
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.SetOptions()
        Me.CreateExercises()
        Me.CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' Reopened sets keep their saved value sets, so no new data or solutions are made;
        ' exercises and tables are rebuilt from ValueSets and formatted before the base setup
        ' receives the width.
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()

        'refresh structures
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Updates solutions and hidden cells on the existing value sets without drawing new
        ' numbers; the exercises already hold these same objects, so they are not recreated.
        Me.SetSolutions()
        Me.SetOptions()

        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim denominator As Integer
        Dim loopCounter As Integer
        Dim randomCreator As Random
        Dim low As Integer = Me.RangeLow
        Dim high As Integer = Me.RangeHigh

        'check min value
        low = Math.Utilities.CheckMinValue(low, high)

        'clear
        Me.ValueSets.Clear()
        ' Reset for each run and raised only when a duplicate is forced in after the retry limit.
        Me.DuplicateCount = 0

        'create a random number generator
        randomCreator = New Random

        'now create the value sets
        Dim eCount As Integer
        For eCount = 0 To Me.NumberOfExercises - 1
            Dim valueSet As New RatioConversionsValueSet

            'now add good values to the value set
            'make sure there is only one x = y combo
            Dim oneXYValue As Boolean = False
            For vCount As Integer = 0 To Me.NumberOfConversions - 1
                ' Each conversion gets up to 1001 draws, counter 0 through 1000; on the last one a
                ' duplicate is accepted rather than leaving the set short.
                loopCounter = 0
                Do
                    Dim ratioValue As New RatioValue
                    Dim numerator As Integer
                    Dim xyRejected As Boolean = False
                    denominator = randomCreator.Next(low, high + 1)
                    ' Example: with low 3 and high 5, the denominator is 3, 4 or 5 and the
                    ' numerator runs from 3 up to it, so 3/5, 4/5 or 4/4 can occur but never a
                    ' value above 1.
                    numerator = randomCreator.Next(low, denominator + 1)
                    ratioValue.Fraction = New Fractions.Fraction(numerator, denominator, 0)

                    'test for x = y
                    If ratioValue.Fraction.Numerator = ratioValue.Fraction.Denominator Then
                        If oneXYValue = False Then
                            oneXYValue = True
                        Else
                            ' A rejected x = y draw counts toward the 1000-try limit, and on the
                            ' last try it goes on to the duplicate test like any other draw.
                            If loopCounter < 1000 Then
                                xyRejected = True
                            End If
                        End If
                    End If

                    If xyRejected = False Then
                        ' IsDuplicate checks only the set being built, so the same fraction may
                        ' still appear in different exercises.
                        If IsDuplicate(ratioValue, valueSet.RatioValues) = False Then
                            valueSet.RatioValues.Add(ratioValue)
                            Exit Do
                        Else
                            If loopCounter = 1000 Then
                                valueSet.RatioValues.Add(ratioValue)
                                ' Counting forced duplicates lets ShowDuplicates be switched on
                                ' after all sets are built.
                                Me.DuplicateCount += 1
                                Exit Do
                            End If
                        End If
                    End If
                    loopCounter += 1
                Loop While loopCounter <= 1000
            Next
            ' The set is added even when some of its conversions were forced duplicates.
            Me.ValueSets.Add(valueSet)
        Next

        'set show duplicates
        If Me.DuplicateCount > 0 Then
            ' Only ever set to True here; a later run without duplicates leaves an earlier True in
            ' place.
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Scans linearly and matches only when both Numerator and Denominator agree as the Fraction
    ''' reports them; an empty collection gives False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal ratioValue As RatioValue, ByVal ratioValues As MyCollections.TCollection(Of RatioValue)) As Boolean
        Dim index As Integer

        'test each fraction from 0 to index -1 
        For index = 0 To ratioValues.Count - 1
            'compare the first value in the fraction with the existing value
            If ratioValues(index).Fraction.Numerator = ratioValue.Fraction.Numerator _
                    And ratioValues(index).Fraction.Denominator = ratioValue.Fraction.Denominator Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub SetOptions()
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            ' Runs after SetSolutions in both generate and update, so hiding is applied to value
            ' sets that already have their solutions.
            valueSet.HideValues(Me.DisplayedValues)
        Next

    End Sub

    Private Sub SetSolutions()
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            valueSet.CalculateSolution(Me.RatioAs)
        Next
    End Sub

    Public Sub CreateExercises()
        Dim exercise As RatioConversionsExercise

        ' Items are rebuilt from scratch; each exercise gets the value set at its own position and
        ' that position as ExerciseIndex, which EditItem uses to address the answer bank.
        Me.Items.Clear()

        For vCount As Integer = 0 To Me.ValueSets.Count - 1
            exercise = New RatioConversionsExercise(Me.ValueSets(vCount))
            exercise.ExerciseIndex = vCount
            Me.Items.Add(exercise)
        Next
    End Sub
    Public Sub CreateStructure()
        For Each flcItem As Items.Item In Me.Items
            Dim exercise As Items.Exercise = CType(flcItem, Items.Exercise)
            ' Every item is cast to Exercise; CreateExercises adds only RatioConversionsExercise
            ' objects.
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Two passes: every table gets its font, colors, key color and width first, and only then are
    ''' dimensions read from the tables, so the sizes come from the new format.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each flcItem As Items.Item In Me.Items
            Dim exercise As RatioConversionsExercise = CType(flcItem, RatioConversionsExercise)
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.TableWidth)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        For Each flcItem As Items.Item In Me.Items
            Dim exercise As RatioConversionsExercise = CType(flcItem, RatioConversionsExercise)
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim valueSetCopy As New MyCollections.TCollection(Of RatioConversionsValueSet)
        Dim itemCopy As New Items.ItemCollection
        Dim scrambledIndexes As MyCollections.TCollection(Of Integer)

        'create scrambled indexes
        scrambledIndexes = Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'copy into copy lists
        For exCount As Integer = 0 To Me.ValueSets.Count - 1
            valueSetCopy.Add(CType(Me.ValueSets(scrambledIndexes(exCount)).Clone, _
                                RatioConversionsValueSet))
            ' Exercise clones carry their own value set clones, so the items are rebuilt from
            ' ValueSets below to share objects with it again.
            itemCopy.Add(CType(Me.Items(scrambledIndexes(exCount)).Clone, Items.Exercise))
        Next

        'clear lists
        Me.ValueSets.Clear()
        Me.Items.Clear()

        'copy data back to Ratio Conversions value set and items
        For Each valueSet As RatioConversionsValueSet In valueSetCopy
            ' Value sets come back as further clones in shuffled order; CreateExercises then
            ' renumbers ExerciseIndex to match the new positions.
            Me.ValueSets.Add(CType(valueSet.Clone, RatioConversionsValueSet))
        Next
        For Each exercise As Items.Exercise In itemCopy
            Me.Items.Add(CType(exercise.Clone, Items.Exercise))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub

#End Region

#Region " IO Methods "

    ''' <summary>
    ''' Writes the set to the Xml file.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter to which the set will be written.</param>
    ''' <returns>The XmlTextWriter.</returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement( _
            ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Writing with no writer is an error, while ReadElement below silently ignores a missing
        ' iterator.
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'write the start element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'write properties of ratio conversions
        writer = Properties.XmlUtilities.WriteProperties( _
            writer, Me, "General")

        'write inherited properties
        writer = MyBase.WriteElement(writer)

        'write the value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As RatioConversionsValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, the same General properties plus the base options, with no value
    ''' sets.
    ''' </summary>
    Public Overrides Function WriteOptions( _
        ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'start options
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'write properties of ratio conversions
        writer = Properties.XmlUtilities.WriteProperties( _
         writer, Me, "General")

        'write inherited options
        writer = MyBase.WriteOptions(writer)

        'close options element
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Reads the Set from the XPathNodeIterator (from the element node)
    ''' </summary>
    ''' <param name="iterator">An XPathNodeIterator for the ratio conversions node.</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        'load general properties
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        'load inherited properties
        MyBase.ReadElement(iterator)

        Dim enumerator1, iterator2 As System.Xml.XPath.XPathNodeIterator

        '****************************************************************
        'load any ValueSets
        '****************************************************************
        iterator2 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator2.MoveNext()
        iterator2 = iterator2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If iterator2.Count > 0 Then
            Do While iterator2.MoveNext
                Dim ratioConversionsValueSet As New RatioConversionsValueSet
                enumerator1 = iterator2.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                ratioConversionsValueSet.ReadXml(enumerator1)
                ' Sets are appended after whatever ValueSets already holds, keeping their file
                ' order.
                Me.ValueSets.Add(ratioConversionsValueSet)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        'load general properties
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        'load any options from base class
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Loads the ratio conversion editor for the selected exercise.
    ''' </summary>
    ''' <param name="item">The ratio conversion exercise to be changed.</param>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Nothing and non-exercise items fall through, and the function then returns its default
        ' of False.
        If Not item Is Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim rcExercise As RatioConversionsExercise = CType(item, RatioConversionsExercise)
            ' Only a True from Edit updates the answer bank entry at the exercise's index with its
            ' formatted solution.
            If (rcExercise.Edit() = True) Then
                Me.AnswerBank.ChangeAnswerBank(rcExercise.ExerciseIndex, _
                                    rcExercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would share the value set collection, so the clone gets its own copy
        ' before the base class clones its part.
        Dim rcConv As RatioConversions = CType(MemberwiseClone, RatioConversions)
        rcConv._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of RatioConversionsValueSet))

        rcConv = CType(MyBase.Clone(rcConv), RatioConversions)
        Return rcConv
    End Function

#End Region

End Class
End Namespace
