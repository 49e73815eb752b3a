' Builds an exercise set in which each exercise is a 49-item value set: nine random operands,
' operator and equals symbols, three across results (items 6, 20, 34), three down results (42, 44,
' 46) and a final total (48). AcrossDowns shows its options in a property grid. GenerateNewData
' fills ValueSets using the chosen Operation. CreateExercises then wraps each value set in an
' AcrossDownsExercise at the same index, and CreateStructure and RefreshStructure build and format
' those exercises. ValueSets and Items are kept in matching order, and saved documents store the
' value sets so reopening rebuilds exercises without drawing new numbers.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums

Namespace Puzzles

''' <summary>
''' One item of a value set: a number (operand or computed result) or a text item such as an
''' operator symbol, an equals symbol or a blank.
''' </summary>
Public Class AcrossDownItem

    Public Sub New()

    End Sub


    ' Numeric value.
    Private _numericValue As Integer
    ''' <summary>
    ''' Setting the number also overwrites StringValue with its text, so numeric items always carry
    ''' matching text; setting StringValue never changes NumericValue, which stays 0 on symbol and
    ''' blank items.
    ''' </summary>
    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal Value As Integer)
            _numericValue = Value
            _stringValue = CStr(Value)
        End Set
    End Property

    ' String value.
    Private _stringValue As String
    Public Property StringValue() As String
        Get
            Return _stringValue
        End Get
        Set(ByVal Value As String)
            _stringValue = Value
        End Set
    End Property

    ' Indicates whether item is an answer value.
    Private _answer As Boolean
    ''' <summary>
    ''' True only on the seven computed items (6, 20, 34, 42, 44, 46, 48); the builders leave it
    ''' False on operands and symbols.
    ''' </summary>
    Public Property Answer() As Boolean
        Get
            Return _answer
        End Get
        Set(ByVal Value As Boolean)
            _answer = Value
        End Set
    End Property
End Class

' Across-downs group.
Public Class AcrossDowns
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' One generator shared by the three builders of this instance; the MemberwiseClone in Clone
    ''' copies the reference, so a clone draws from the same generator.
    ''' </summary>
    Private _myRandom As New System.Random()
    ''' <summary>
    ''' One value set per exercise, in the same order as Items; CreateExercises builds exercises
    ''' from it and WriteElement and ReadElement save and restore it.
    ''' </summary>
    Private _valueSets As New TCollection(Of AcrossDownsValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of AcrossDownsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Selects which builder GenerateNewData calls; a value outside the three cases adds no items.
    ''' </summary>
    Private _operation As AcrossDownsOperationEnumeration = AcrossDownsOperationEnumeration.Addition
    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Addition and Subtraction")> _
    Public Property Operation() As AcrossDownsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As AcrossDownsOperationEnumeration)
            _operation = value
        End Set
    End Property

    ' Sets the top value.
    Private _rangeHigh As Integer = 10
    ''' <summary>
    ''' Inclusive upper bound: the builders pass RangeHigh + 1 as the exclusive maximum of
    ''' Random.Next. The validator limits match the text shown in the grid comment.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    ' Sets the bottom value.
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' The grid may leave RangeLow above RangeHigh; GenerateNewData passes both through
    ''' Math.Utilities.CheckMinValue before drawing any number.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ' Cell size.
    Private _cellSize As Integer = 40
    ''' <summary>
    ''' Read only by RefreshStructure, which hands it to each exercise's RefreshStructureFormat, so
    ''' changing it reformats the exercises without new values.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)> _
    Public Property CellSize() As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Integer)
            _cellSize = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's options between the shared initial and final grid properties; each row is
    ''' bound to a property of this object by its name string, so renaming a property means changing
    ''' that string too.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

#Region "Contract"

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If
#End Region

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' Initial properties.
        propEnum = GetInitialProperties(propGrid)

        ' ExerciseSet properties.
        ' Operation.
        property1 = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.RadioButton, "Operation", Me, "Operation", "")
        With property1.Property
            .Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Value.Look = New PropertyRadioButtonLook()
            ' One row of height per displayed value, so each of the three radio buttons gets its
            ' own line.
            .HeightMultiplier = .Value.GetDisplayedValues.Length
            .Comment = "Sets the operation for the across-downs."
            ' Operation and both range rows are tagged ExerciseSetGenerate because they change the
            ' numbers drawn, while cell size is tagged DocumentRefresh because only layout uses
            ' it.
            .Tag = PropertyTagEnumeration.ExerciseSetGenerate
        End With

        ' Range high.
        Dim validValues As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
            (999).ToString("N0", CultureInfo.CurrentCulture)
        ' Both range rows reuse validValues, formatted with the current culture's digit grouping.
        property1 = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        property1.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Range low.
        property1 = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        property1.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Cell Size
        property1 = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.UpDownButton5, "Cell Size", Me, "CellSize", "")
        With property1.Property
            .Feel = propGrid.GetRegisteredFeel("editupdown")
            .Comment = "Sets the cell size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 25 - 100"
            .Tag = PropertyTagEnumeration.DocumentRefresh
        End With

        ' Final properties.
        GetFinalProperties(propGrid)

    End Sub

   ''' <summary>
   ''' A new set starts with two exercises, the instruction "Solve." and no answer bank; ElementName
   ''' is the element WriteElement writes and ReadElement is given.
   ''' </summary>
   Public Sub New()

        ' The element name.
        ElementName = "Puzzles.AcrossDowns"

        ' ExerciseSet object name.
        Me.Name = "Across-Downs"

        ' Exercises
        Me.NumberOfExercises = 2

        ' Instructions.
        Me.Instructions.Text = "Solve."

        ' Answer bank.
        Me.HasAnswerBank = False
    End Sub

    ''' <summary>
    ''' Generate the item(s).
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        ' Generate data.
        GenerateNewData()

        ' Create exercises.
        CreateExercises()

        ' Create structure.
        CreateStructure()

        ' Base call.
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Sets up an object after the document has been opened.
    ''' </summary>
    ''' <param name="width">The width of the ExerciseSetView client rectangle.</param>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' Create exercise definitions.
        CreateExercises()

        ' Create structure.
        CreateStructure()

        ' Refresh structure.
        RefreshStructure()

        ' Base call.
        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Refreshes the object to currently selected options.
    ''' </summary>
    Public Overrides Sub Refresh()

        ' Base call.
        MyBase.Refresh()

        ' Refresh structure.
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Updates the document in real time.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        ' Refresh structure.
        RefreshStructure()

        ' Base call.
        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Replaces ValueSets with NumberOfExercises new sets. A set that IsDuplicate matches is
    ''' redrawn; after 1,000 redraws for one exercise the duplicate is kept and counted in
    ''' DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        ' Need to adjust ranges.
        Dim localHigh, localLow, valueTest As Integer
        ' Range work happens on local copies, so RangeLow and RangeHigh keep the values entered in
        ' the grid.
        localLow = RangeLow
        localHigh = RangeHigh

        ' Corrects reversed ranges.
        localLow = Math.Utilities.CheckMinValue(localLow, localHigh)

        ' Clear value sets.
        ValueSets.Clear()

        ' Reset DuplicateCount variable.
        DuplicateCount = 0

        ' Define a new set of values.
        Dim newSet As AcrossDownsValueSet

        For a As Integer = 0 To NumberOfExercises - 1
            ' Reset counter.
            valueTest = 0
' Jumping back here redraws only the current exercise; valueTest is reset only at the top of the
' loop, so it counts redraws for this exercise.
generate:
            ' Instantiate a new value set.
            newSet = New AcrossDownsValueSet
            Select Case Operation
                Case AcrossDownsOperationEnumeration.Addition
                    newSet.AddItems(GetAdditionValues(localLow, localHigh))
                Case AcrossDownsOperationEnumeration.Subtraction
                    newSet.AddItems(GetSubtractionValues(localLow, localHigh))
                Case AcrossDownsOperationEnumeration.AdditionSubtraction
                    newSet.AddItems(GetAdditionSubtractionValues(localLow, localHigh))
            End Select
            ' Is the value set a duplicate?
            If Not IsDuplicate(newSet) Then
                ValueSets.Add(newSet)
            Else
                ' valueTest reaches 1000 only after 1,000 redraws, so the 1,001st duplicate in a
                ' row is accepted rather than looping forever when the range is too small for
                ' unique sets.
                If valueTest = 1000 Then
                    ValueSets.Add(newSet)
                    DuplicateCount += 1
                Else
                    valueTest += 1
                    GoTo generate
                End If
            End If

        Next

        ' Turn on duplicates.
        If DuplicateCount > 0 Then
            ' ShowDuplicates is only switched on here; a run without duplicates leaves it as it
            ' was.
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Two sets match when items 0 and 48 are equal; other operands are not compared. In the
    ''' addition and mixed builders these are the first operand and the total; after the subtraction
    ''' swaps, 0 holds the total and 48 the first operand, so the test compares the same pair.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As AcrossDownsValueSet) As Boolean

        ' Only sets already accepted in this run are scanned, since GenerateNewData clears
        ' ValueSets first.
        For a As Integer = 0 To ValueSets.Count - 1
            If ValueSets(a).Items(0).NumericValue = valueSet.Items(0).NumericValue And _
                ValueSets(a).Items(48).NumericValue = valueSet.Items(48).NumericValue Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Builds the 49 items in index order, and each result reads only lower indices, so the
    ''' ascending loop must be kept. Across results: 6 = 0+2+4, 20 = 14+16+18, 34 = 28+30+32; down
    ''' results: 42 = 0+14+28, 44 = 2+16+30, 46 = 4+18+32; 48 adds 42, 44 and 46, which equals
    ''' 6+20+34. Example: operands 1 to 9 in index order give 6, 15, 24 across, 12, 15, 18 down and
    ''' 45.
    ''' </summary>
    Private Function GetAdditionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)

        Dim valueSet As New TCollection(Of AcrossDownItem)
        Dim valueItem As AcrossDownItem

        For a As Integer = 0 To 48
            ' Instantiate a new item.
            valueItem = New AcrossDownItem
            ' Figure out what to do.
            Select Case a
                ' Value.
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    ' Random.Next excludes its maximum, hence the + 1 to include rangeHigh.
                    valueItem.NumericValue = _myRandom.Next(rangeLow, rangeHigh + 1)
                ' Addition symbol.
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    valueItem.StringValue = My.Resources.SymbolAddition
                ' Equivalent symbol.
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    valueItem.StringValue = My.Resources.SymbolEquivalent
                ' Answer.
                Case 6
                    valueItem.NumericValue = valueSet(0).NumericValue + valueSet(2).NumericValue + valueSet(4).NumericValue
                    valueItem.Answer = True
                Case 20
                    valueItem.NumericValue = valueSet(14).NumericValue + valueSet(16).NumericValue + valueSet(18).NumericValue
                    valueItem.Answer = True
                Case 34
                    valueItem.NumericValue = valueSet(28).NumericValue + valueSet(30).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 42
                    valueItem.NumericValue = valueSet(0).NumericValue + valueSet(14).NumericValue + valueSet(28).NumericValue
                    valueItem.Answer = True
                Case 44
                    valueItem.NumericValue = valueSet(2).NumericValue + valueSet(16).NumericValue + valueSet(30).NumericValue
                    valueItem.Answer = True
                Case 46
                    valueItem.NumericValue = valueSet(4).NumericValue + valueSet(18).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 48
                    valueItem.NumericValue = valueSet(42).NumericValue + valueSet(44).NumericValue + valueSet(46).NumericValue
                    valueItem.Answer = True
                ' Everything else.
                Case Else
                    valueItem.StringValue = String.Empty

            End Select
            ' Add the item to the set.
            valueSet.Add(valueItem)
        Next
        Return valueSet

    End Function

    ''' <summary>
    ''' Builds the same sums as the addition builder, then swaps numbers so each line reads a − b −
    ''' c = d with unchanged symbol positions; every result is then one of the original random
    ''' operands, so it lies within the range.
    ''' </summary>
    Private Function GetSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)

        Dim valueSet As New TCollection(Of AcrossDownItem)
        Dim valueItem As AcrossDownItem
        Dim interimValue As Integer

        For a As Integer = 0 To 48
            ' Instantiate a new item.
            valueItem = New AcrossDownItem
            ' Figure out what to do.
            Select Case a
                ' Value.
                Case 0, 2, 4, 14, 16, 18, 28, 30, 32
                    valueItem.NumericValue = _myRandom.Next(rangeLow, rangeHigh + 1)
                ' Subtraction symbol.
                Case 1, 3, 7, 9, 11, 13, 15, 17, 21, 23, 25, 27, 29, 31, 43, 45
                    valueItem.StringValue = My.Resources.SymbolSubtraction
                ' Equivalent symbol.
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    valueItem.StringValue = My.Resources.SymbolEquivalent
                ' Answer.
                Case 6
                    valueItem.NumericValue = valueSet(0).NumericValue + valueSet(2).NumericValue + valueSet(4).NumericValue
                    valueItem.Answer = True
                Case 20
                    valueItem.NumericValue = valueSet(14).NumericValue + valueSet(16).NumericValue + valueSet(18).NumericValue
                    valueItem.Answer = True
                Case 34
                    valueItem.NumericValue = valueSet(28).NumericValue + valueSet(30).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 42
                    valueItem.NumericValue = valueSet(0).NumericValue + valueSet(14).NumericValue + valueSet(28).NumericValue
                    valueItem.Answer = True
                Case 44
                    valueItem.NumericValue = valueSet(2).NumericValue + valueSet(16).NumericValue + valueSet(30).NumericValue
                    valueItem.Answer = True
                Case 46
                    valueItem.NumericValue = valueSet(4).NumericValue + valueSet(18).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 48
                    valueItem.NumericValue = valueSet(42).NumericValue + valueSet(44).NumericValue + valueSet(46).NumericValue
                    valueItem.Answer = True
                ' Everything else.
                Case Else
                    valueItem.StringValue = String.Empty

            End Select
            ' Add the item to the set.
            valueSet.Add(valueItem)
        Next

        ' Swap values.
        interimValue = valueSet(48).NumericValue
        ' Only NumericValue moves (its setter rewrites StringValue), so Answer flags stay on 6,
        ' 20, 34, 42, 44, 46 and 48. Each line's total lands in its first position and an operand
        ' in its result position. With operands 1 to 9: 0, 2, 4, 6 becomes 45 − 24 − 15 = 6, 14,
        ' 16, 18, 20 becomes 18 − 9 − 6 = 3, and 42, 44, 46, 48 becomes 12 − 7 − 4 = 1.
        valueSet(48).NumericValue = valueSet(0).NumericValue
        valueSet(0).NumericValue = interimValue

        interimValue = valueSet(20).NumericValue
        valueSet(20).NumericValue = valueSet(4).NumericValue
        valueSet(4).NumericValue = interimValue

        interimValue = valueSet(34).NumericValue
        valueSet(34).NumericValue = valueSet(2).NumericValue
        valueSet(2).NumericValue = interimValue

        interimValue = valueSet(44).NumericValue
        valueSet(44).NumericValue = valueSet(28).NumericValue
        valueSet(28).NumericValue = interimValue

        interimValue = valueSet(46).NumericValue
        valueSet(46).NumericValue = valueSet(14).NumericValue
        valueSet(14).NumericValue = interimValue

        interimValue = valueSet(32).NumericValue
        valueSet(32).NumericValue = valueSet(16).NumericValue
        valueSet(16).NumericValue = interimValue

        Return valueSet

    End Function

    Private Function GetAdditionSubtractionValues(ByVal rangeLow As Integer, ByVal rangeHigh As Integer) As TCollection(Of AcrossDownItem)

        Dim valueSet As New TCollection(Of AcrossDownItem)
        Dim valueItem As AcrossDownItem
        Dim localHigh As Integer

        For a As Integer = 0 To 48
            ' Instantiate a new item.
            valueItem = New AcrossDownItem
            ' Figure out what to do.
            Select Case a
                ' Value.
                Case 0, 4, 16, 28, 32
                    valueItem.NumericValue = _myRandom.Next(rangeLow, rangeHigh + 1)
                ' Item 0 is at least rangeLow, so this maximum never falls below the minimum;
                ' capping item 2 at item 0 keeps 0 − 2 non-negative, and 0 − 14 too since 14
                ' copies 2.
                Case 2
                    localHigh = valueSet(0).NumericValue
                    valueItem.NumericValue = _myRandom.Next(rangeLow, localHigh + 1)
                Case 14
                    ' Across results contain −v2 + v14 where down results contain −v14 + v2; these
                    ' cancel only when equal, which keeps 48 (the sum of the down results) equal
                    ' to the sum of the across results.
                    valueItem.NumericValue = valueSet(2).NumericValue
                ' Capped by the smaller of items 4 and 16, so both 4 − 18 (down) and 16 − 18
                ' (across) stay non-negative; both are at least rangeLow, so Next gets a valid
                ' range.
                Case 18
                    If valueSet(4).NumericValue < valueSet(16).NumericValue Then
                        localHigh = valueSet(4).NumericValue
                    Else
                        localHigh = valueSet(16).NumericValue
                    End If
                    valueItem.NumericValue = _myRandom.Next(rangeLow, localHigh + 1)
                ' Capped by the smaller of items 28 and 16, for 28 − 30 across and 16 − 30 down.
                Case 30
                    If valueSet(28).NumericValue < valueSet(16).NumericValue Then
                        localHigh = valueSet(28).NumericValue
                    Else
                        localHigh = valueSet(16).NumericValue
                    End If
                    valueItem.NumericValue = _myRandom.Next(rangeLow, localHigh + 1)

                ' Subtraction symbol.
                Case 1, 7, 11, 17, 23, 29
                    valueItem.StringValue = My.Resources.SymbolSubtraction
                ' Addition symbol.
                Case 3, 9, 13, 15, 21, 25, 27, 31, 43, 45
                    valueItem.StringValue = My.Resources.SymbolAddition
                ' Equivalent symbol.
                Case 5, 19, 33, 35, 37, 39, 41, 47
                    valueItem.StringValue = My.Resources.SymbolEquivalent
                ' Answer.
                Case 6
                    ' Example: 0 = 9, 2 = 4, 4 = 5, 16 = 7, 18 = 3, 28 = 6, 30 = 2, 32 = 8 and 14
                    ' = 4 give across 10, 8, 12 and down 11, 9, 10, so 48 = 30 = 10 + 8 + 12.
                    valueItem.NumericValue = valueSet(0).NumericValue - valueSet(2).NumericValue + valueSet(4).NumericValue
                    valueItem.Answer = True
                Case 20
                    valueItem.NumericValue = valueSet(14).NumericValue + valueSet(16).NumericValue - valueSet(18).NumericValue
                    valueItem.Answer = True
                Case 34
                    valueItem.NumericValue = valueSet(28).NumericValue - valueSet(30).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 42
                    valueItem.NumericValue = valueSet(0).NumericValue - valueSet(14).NumericValue + valueSet(28).NumericValue
                    valueItem.Answer = True
                Case 44
                    valueItem.NumericValue = valueSet(2).NumericValue + valueSet(16).NumericValue - valueSet(30).NumericValue
                    valueItem.Answer = True
                Case 46
                    valueItem.NumericValue = valueSet(4).NumericValue - valueSet(18).NumericValue + valueSet(32).NumericValue
                    valueItem.Answer = True
                Case 48
                    valueItem.NumericValue = valueSet(42).NumericValue + valueSet(44).NumericValue + valueSet(46).NumericValue
                    valueItem.Answer = True
                ' Everything else.
                Case Else
                    valueItem.StringValue = String.Empty

            End Select
            ' Add the item to the set.
            valueSet.Add(valueItem)
        Next
        Return valueSet

    End Function

    ''' <summary>
    ''' Creates the exercises of the exercise set.
    ''' </summary>
    Public Sub CreateExercises()

        Dim exercise As AcrossDownsExercise

        ' Clear items.
        Me.Items.Clear()

        ' Exercise a gets value set a and ExerciseIndex a; EditItem uses that index to replace the
        ' matching answer bank entry.
        For a As Integer = 0 To ValueSets.Count - 1
            ' Create the exercise definition.
            exercise = New AcrossDownsExercise(ValueSets(a))
            exercise.ExerciseIndex = a
            Me.Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Creates the structure of each exercise.
    ''' </summary>
    ''' <remarks>Call after Generate and Refresh.</remarks>
    Public Sub CreateStructure()

        Dim item As Items.Exercise

        ' Works only on exercises already in Items, so it must follow CreateExercises.
        For Each item In Me.Items
            item.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Applies fonts, colours and CellSize to every exercise before any dimensions are calculated,
    ''' so layout uses the current format. Every element of Items is read as an AcrossDownsExercise,
    ''' as CreateExercises adds them.
    ''' </summary>
    Public Sub RefreshStructure()

        Dim newItem As AcrossDownsExercise
        For Each newItem In Me.Items
            newItem.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CellSize)
            newItem.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Calculate layout.
        For Each newItem In Me.Items
            newItem.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Scrambles the already generated items.
    ''' </summary>
    Public Overrides Sub Shuffle()

        ' Value sets.
        Dim newSets As New TCollection(Of AcrossDownsValueSet)
        Dim newItems As New Items.ItemCollection
        ' Value sets and exercises are copied in the same scrambled order, so ValueSets(i) and
        ' Items(i) stay paired; Items must have at least as many entries as ValueSets.
        Dim scrambled As TCollection(Of Integer) = Math.Utilities.GetScrambledIntegers(ValueSets.Count)

        ' Items.
        For a As Integer = 0 To ValueSets.Count - 1
            newSets.Add(CType(ValueSets(scrambled(a)).Clone, AcrossDownsValueSet))
            newItems.Add(CType(Me.Items(scrambled(a)).Clone, Items.Exercise))
        Next

        ' Clear items.
        ValueSets.Clear()
        ' The collections are cleared only after all copies exist, since the copies are read from
        ' them.
        Me.Items.Clear()

        ' Refill.
        For Each valueSet As AcrossDownsValueSet In newSets
            ValueSets.Add(CType(valueSet.Clone, AcrossDownsValueSet))
        Next

        ' Refill.
        For Each newItem As Items.Exercise In newItems
            Me.Items.Add(CType(newItem.Clone, Items.Exercise))
        Next

    End Sub

#Region "Create XML Elements"

    ''' <summary>
    ''' Writes the AcrossDowns object to the document.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter template to write to.</param>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

#Region "Contracts"

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

#End Region

        ' Write starting element.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Write properties.
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write properties.
        writer = MyBase.WriteElement(writer)

        ' Write the ValueSets element.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        ' Write the value sets.
        For Each valueSet As AcrossDownsValueSet In ValueSets
            ' Sets are written in collection order inside one ValueSets wrapper, and ReadElement
            ' appends them back in that order.
            writer = valueSet.WriteXml(writer)
        Next

        ' Closes ValueSets before this set's own element; the write order (properties, base, value
        ' sets) is the order ReadElement reads them back.
        writer.WriteEndElement()

        ' Write ending element.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the AcrossDowns options.
    ''' </summary>
    ''' <param name="writer">The XmlTextWriter template to write to.</param>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

#Region "Contract"

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

#End Region

        ' Write starting element.
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Write properties.
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write properties.
        writer = MyBase.WriteOptions(writer)
        ' Write ending element.
        writer.WriteEndElement()

        ' Unlike WriteElement, no ValueSets element is written, so options carry settings without
        ' generated numbers.
        Return writer

    End Function

#End Region

#Region "Read XML Document"

    ''' <summary>
    ''' A null iterator is ignored. Value sets read here are appended to ValueSets, which is not
    ''' cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Return
        End If

        Dim tempIterator As System.Xml.XPath.XPathNodeIterator

        ' Read properties.
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Base call.
        MyBase.ReadElement(iterator)

        ' Select the ValueSets element.
        Dim valueSetsIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' With matchSelf True the current node itself can match; only the first ValueSets element
        ' found is used, and each of its element children is one value set.
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' Any value sets?
        If valueSetsIterator.Count > 0 Then
            While valueSetsIterator.MoveNext()
                ' Instantiate a new value set.
                Dim valueSet As New AcrossDownsValueSet
                ' Read the XML snippet
                tempIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                ' Each set's own element children are passed to ReadXml, mirroring what WriteXml
                ' wrote for it.
                valueSet.ReadXml(tempIterator)
                ValueSets.Add(valueSet)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Reads the options for the AcrossDowns object.
    ''' </summary>
    ''' <param name="iterator">The XPathNodeIterator template for the object.</param>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Return
        End If

        ' Read properties.
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Base call.
        MyBase.ReadOptions(iterator)

    End Sub

#End Region

    ''' <summary>
    ''' Edit the Item.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        ' Nothing converts to False here; an Edit that returns False also falls through and
        ' returns False.
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then
            Return Nothing
        End If

        Dim exercise As AcrossDownsExercise = CType(item, AcrossDownsExercise)

        If exercise.Edit() Then
            ' After a confirmed edit, the answer bank entry at this exercise's index is replaced
            ' with its new formatted solution.
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
            Return True
        End If

    End Function


    ''' <summary>
    ''' Clones the ExerciseSet class.
    ''' </summary>
    ''' <returns>Object</returns>
    Public Overrides Function Clone() As Object

        ' Shallow base copy.
        Dim derived As AcrossDowns
        ' MemberwiseClone copies references, so the clone shares the value set collection until it
        ' is replaced by ValueSets.Clone() below; the random generator stays shared.
        derived = CType(Me.MemberwiseClone(), AcrossDowns)

        ' Clones all reference type properties for the base object.
        derived._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of AcrossDownsValueSet))

        ' Base call.
        derived = CType(MyBase.Clone(derived), AcrossDowns)

        ' Return the shallow copy.
        Return derived

    End Function

End Class

End Namespace
