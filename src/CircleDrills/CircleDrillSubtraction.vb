' Defines a circle-drill subtraction exercise set. It holds randomly generated value sets, offers
' its generation options in a property grid, builds one exercise per value set, and reads and
' writes itself as XML. A fresh set runs GenerateNewData to fill ValueSets, then SetSolutions,
' CreateExercises and CreateStructure. A reopened document gets its sets from ReadElement and runs
' the same chain without generation, followed by RefreshStructure. ValueSets and the base Items
' line up by position, so any reordering has to move both collections together.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
Public Class CircleDrillSubtraction
Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Holds one value set per exercise. GenerateNewData fills it, and so does ReadElement, which
    ''' appends to it. After CreateExercises, set i backs exercise i in Items.
    ''' </summary>
    Private _valueSets As New TCollection(Of CircleDrillValueSet)
    Private _target As Decimal = 10
    Private _rangeHigh As Integer = 20
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' The decimal-place setting is kept as text and passed unchanged to
    ''' Utilities.AcquireDecimalMultipliers during generation.
    ''' </summary>
    Private _decimals As String = 0.ToString()
    ''' <summary>
    ''' The default of 300 lies inside the 100 to 700 bounds of the validator on
    ''' CircleDrillDisplaySize.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300

#Region "Public Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' No bounds are declared on the attribute here; GetProperties attaches a -9999 to 9999
    ''' validator to the grid row instead.
    ''' </summary>
    <Browsable(True)> _
    Public Property Target() As Decimal
        Get
            Return _target
        End Get
        Set(ByVal Value As Decimal)
            _target = Value
        End Set
    End Property

    ''' <summary>
    ''' This property does not require RangeHigh to be at least RangeLow; GenerateNewData sends the
    ''' pair through Utilities.CheckMinValue before using them.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <Browsable(True), _
    Editor(GetType(Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
    Public Property CircleDrillDisplaySize() As Integer
        Get
            Return _circleDrillDisplaySize
        End Get
        Set(ByVal Value As Integer)
            _circleDrillDisplaySize = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the grid rows between the base initial and final property calls. Every option that
    ''' changes the generated numbers is tagged ExerciseSetGenerate. The diameter only feeds
    ''' RefreshStructure, so it is tagged DocumentRefresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim pe As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        ' Identify Item Type
        pe = MyBase.GetInitialProperties(propGrid)

        ' The bounds are formatted with the current culture, so the separators in the description
        ' follow the user's locale (for example "-9,999 to 9,999" with commas as group
        ' separators).
        Dim minString As String = (-9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        Dim maxString As String = 9999.ToString("N0", Globalization.CultureInfo.CurrentCulture)
        Dim rangeDescription As String = minString & " to " & maxString

        ' Target
        prop = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, _
            "Target Number", Me, "Target", "")
        prop.Property.Value.Validator = New PropertyValidatorMinMax(-9999D, 9999D)
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = _
            "Sets the target value in the center of the circle. " & _
            "Decimal values are allowed. " & _
            "Valid range: " & rangeDescription

        ' This one description is reused for both range rows and matches the -999 to 999
        ' validators declared on RangeHigh and RangeLow.
        rangeDescription = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " _
            & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        ' Range High & Low
        prop = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range High", Me, _
                        "RangeHigh", "")

        prop.Property.Comment = "Sets the high end " _
            & "of the value range. Valid range: " & rangeDescription
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range Low", Me, _
                        "RangeLow", "")
        prop.Property.Comment = "Sets the low end " _
            & "of the value range. Valid range: " & rangeDescription
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Distribution
        prop = propGrid.AppendProperty(pe, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook()
        ' The row is made as tall as the number of displayed values, so each radio-button option
        ' gets its own line.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal " _
            & "or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Decimal Places
        prop = propGrid.AppendProperty(pe, 8001, "Decimals", Me, _
            "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in each number."

        ' diameter
        prop = propGrid.AppendProperty(pe, PropertyIdEnumeration.UpDownButton5, "Drill Diameter", Me, _
                        "CircleDrillDisplaySize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Sets the diameter of the circle drill " _
            & "in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " _
            & "Valid values: 100 - 700."

        ' Identify Item Type
        MyBase.GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' New sets default to two exercises and no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.ElementName = "CircleDrills.CircleDrillSubtraction"
        MyBase.Name = "Circle Drills Subtraction"
        MyBase.NumberOfExercises = 2
        MyBase.Instructions.Text = "Subtract."
        MyBase.HasAnswerBank = False
    End Sub

#End Region

#Region "Generation Methods"

    ''' <summary>
    ''' The order matters. Solutions need the freshly generated ValueSets, exercises are built from
    ''' those solved sets, and structures are built from the new Items. The base method runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Nothing is regenerated here. Solutions and exercises are rebuilt from the value sets loaded
    ''' by ReadElement, and the formatting is then applied.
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
    ''' Only the solutions are recalculated; the existing exercises in Items are left in place.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Each exercise gets exactly ten values. For each value, up to 101 draws are made to find one
    ''' not already in the set. If every draw collides, the last draw is kept anyway. For example,
    ''' with RangeLow 1, RangeHigh 5 and only whole numbers, at most five distinct values exist, so
    ''' the remaining positions hold repeats.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim lowerRange As Integer = RangeLow
        Dim upperRange As Integer = RangeHigh
        Dim factors As Decimal()
        Dim range As TCollection(Of DigitRange)
        Dim dup As Boolean
        Dim newValue As Decimal
        Dim values As Decimal() = Nothing

        ' ensure proper range
        lowerRange = Utilities.CheckMinValue(lowerRange, upperRange)

        ' set digit ranges
        range = Utilities.SetRanges(lowerRange, upperRange)

        ' get multipliers
        factors = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        ' clear old data, if any
        ValueSets.Clear()
        ' The duplicate count is reset at the start of each generation.
        MyBase.DuplicateCount = 0

        Dim exercise As Integer
        ' When NumberOfExercises is zero this loop does not run and ValueSets stays empty.
        For exercise = 0 To MyBase.NumberOfExercises - 1
            Dim exerciseData As New CircleDrillValueSet
            exerciseData.Target = Target
            values = Nothing
            Dim i As Integer
            ' Values are collected before the loop's Exit For can skip anything, so "values"
            ' always ends with ten entries.
            For i = 0 To 9
                dup = True
                Dim counter As Integer
                ' Counting from 0 to 100 gives 101 attempts at finding a distinct value.
                For counter = 0 To 100
                    ' An integer is drawn from the adjusted range using the chosen distribution,
                    ' then scaled by one of the multipliers obtained above, which is how decimal
                    ' places enter the values.
                    newValue = CDec(Utilities.GetDistributedRandomInteger(lowerRange, upperRange, Distribution, range))

                    ' adjust final value for decimals
                    newValue = newValue * factors(Utilities.GetRandomCounter100)

                    ' test for dupes
                    If Not Me.IsDuplicate(newValue, values) Then
                        ' Growing the array to i + 1 keeps the earlier values and places the new
                        ' one at position i.
                        ReDim Preserve values(i)
                        values(i) = newValue
                        dup = False
                        Exit For
                    End If
                Next
                ' This is the fallback when no distinct value was found, so position i is never
                ' left empty.
                If dup Then
                    ReDim Preserve values(i)
                    values(i) = newValue
                End If
            Next

            ' add sets to collection
            exerciseData.AddValues(values)
            Me.ValueSets.Add(exerciseData)
        Next
    End Sub

    ''' <summary>
    ''' A linear scan over the values collected so far. When values is Nothing (the first draw) or
    ''' nothing matches, the function reaches its end and returns the default False.
    ''' </summary>
    Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean
        If Not values Is Nothing Then
            Dim i As Integer
            For i = 0 To values.Length - 1
                If newValue = values(i) Then Return True
            Next
        End If
    End Function

    ''' <summary>
    ''' Operation is set before CalculateSolution so that loaded sets, as well as generated ones,
    ''' are solved as subtraction.
    ''' </summary>
    Private Sub SetSolutions()

        Dim valueSet As CircleDrillValueSet
        For Each valueSet In Me.ValueSets
            valueSet.Operation = OperationsEnumeration.Subtraction
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Items is cleared before rebuilding so it ends with exactly one exercise per value set.
    ''' ExerciseIndex records the position, and EditItem later uses it to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()

        Dim i As Integer
        For i = 0 To ValueSets.Count - 1
            Dim exercise As CircleDrillExercise
            exercise = New CircleDrillExercise(Me.ValueSets.Item(i), OperationsEnumeration.Subtraction)
            exercise.ExerciseIndex = i

            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' For each exercise, fonts, colors and the drill diameter are applied first, then numbering.
    ''' Dimensions are calculated last so they reflect those settings.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As CircleDrillExercise
        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CircleDrillDisplaySize)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region "Shuffle Exercises"

    ''' <summary>
    ''' One scrambled index list drives both copies, so value set and exercise stay paired. For
    ''' example, indexes {2,0,1} put set 2 and exercise 2 first. The loop bound comes from
    ''' ValueSets.Count, so Items must hold at least as many entries.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim copySets As New TCollection(Of CircleDrillValueSet)
        Dim copyExercises As New Items.ItemCollection
        Dim indexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        ' fill arrays with new values
        Dim i As Integer
        ' Clones are made into temporary collections first, because the originals are cleared
        ' before the reload.
        For i = 0 To ValueSets.Count - 1
            copySets.Add(CType(ValueSets(indexes(i)).Clone, CircleDrillValueSet))
            copyExercises.Add(CType(MyBase.Items(indexes(i)).Clone, Exercise))
        Next

        ' clear arrays
        ValueSets.Clear()
        MyBase.Items.Clear()


        ' re-load arrays with shuffled values
        Dim valueSet As CircleDrillValueSet
        For Each valueSet In copySets
            ValueSets.Add(CType(valueSet.Clone, CircleDrillValueSet))
        Next
        Dim exercise As Exercise
        For Each exercise In copyExercises
            MyBase.Items.Add(CType(exercise.Clone, Exercise))
        Next

    End Sub

#End Region

#Region "Content Methods"

    ''' <summary>
    ''' Writes the local "General" properties, then the base content, then a ValueSets wrapper with
    ''' one child per set. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(MyBase.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' write out base properties
        writer = MyBase.WriteElement(writer)

        ' write out local properties
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim valueSet As CircleDrillValueSet
        For Each valueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement() '</ValueSets>

        writer.WriteEndElement() '</MyBase.ElementName>

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() '</Options>

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator returns without reading anything. The properties are read before the base
    ''' content, matching the order WriteElement uses.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        ' read local properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' read base properties
        MyBase.ReadElement(iterator)

        Dim iterList As XPathNodeIterator
        Dim list As XPathNodeIterator
        ' Only the first ValueSets descendant is used. Each of its child elements becomes one
        ' value set, read from that child's own elements.
        list = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        list.MoveNext()
        list = list.Current.SelectChildren(XPathNodeType.Element)
        If list.Count > 0 Then
            Do While list.MoveNext
                Dim newValueSet As New CircleDrillValueSet
                iterList = list.Current.SelectChildren(XPathNodeType.Element)
                newValueSet.ReadXml(iterList)
                ValueSets.Add(newValueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "Edit Methods"

    ''' <summary>
    ''' Returns True only when the item is an exercise and its edit is accepted. In that case the
    ''' answer bank entry at the exercise's index is replaced with the formatted solution. In every
    ''' other case the function falls through and returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As CircleDrillExercise = CType(item, CircleDrillExercise)

                If exercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function

#End Region

#Region "ICloneable"

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this instance's value-set collection, so
    ''' _valueSets is replaced with a cloned collection before the base class finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As CircleDrillSubtraction = CType(MemberwiseClone(), CircleDrillSubtraction)
        copy._valueSets = CType(ValueSets.Clone(), TCollection(Of CircleDrillValueSet))

        copy = CType(MyBase.Clone(copy), CircleDrillSubtraction)
        Return copy
    End Function

#End Region

End Class
End Namespace
