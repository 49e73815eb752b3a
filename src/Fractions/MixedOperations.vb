' Generates, lays out and stores worksheets of mixed-number fraction exercises, each pairing two
' random mixed numbers with one of four operations. ExerciseSetGenerate runs the pipeline in
' order: GenerateNewData fills ValueSets, UpdateValueSets computes each solution, CreateExercises
' builds one exercise per value set in the same order, and CreateStructure builds each exercise.
' RefreshStructure then applies fonts, answer lines and dimensions. ExerciseIndex ties each
' exercise to its place in ValueSets, and Shuffle reorders both lists together. On load,
' ReadElement restores the settings and value sets, and SetupAfterOpen rebuilds the exercises from
' them.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums

Namespace Fractions
Public Class MixedOperations
    Inherits DocData.ExerciseSet

#Region "Properties"
    ''' <summary>
    ''' Source data for the exercises, where each entry holds two fractions and an operation name;
    ''' Items is rebuilt from this list by CreateExercises, and only this list is written to XML as
    ''' generated content.
    ''' </summary>
    Private _valueSets As New TCollection(Of MixedOperationsValueSet)
    ''' <summary>
    ''' Read as bit flags by GetSelectedOperationsArray: 1 addition, 2 subtraction, 4
    ''' multiplication, 8 division.
    ''' </summary>
    Private _operations As OperationEnumerations = OperationEnumerations.Addition
    ''' <summary>
    ''' Pipe-separated denominator candidates, handed to Math.Utilities.GetRandomIntegerArray when
    ''' new data is generated.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    ''' <summary>
    ''' When True, both fractions in an exercise share one denominator, and subtraction uses that to
    ''' choose ordered numerators.
    ''' </summary>
    Private _commonDenominators As Boolean = True
    ''' <summary>
    ''' Bounds for the whole-number part of each mixed number; GenerateNewData passes RangeLow
    ''' through Math.Utilities.CheckMinValue against RangeHigh before drawing.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

    Public ReadOnly Property ValueSets() As TCollection(Of MixedOperationsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")> _
    Public Property Operations() As OperationEnumerations
        Get
            Return _operations
        End Get
        Set(ByVal value As OperationEnumerations)
            _operations = value
        End Set
    End Property

    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property CommonDenominators() As Boolean
        Get
            Return _commonDenominators
        End Get
        Set(ByVal value As Boolean)
            _commonDenominators = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
#End Region
    
#Region "Xml"
    ''' <summary>
    ''' Adds this set's settings to the grid between the base class's initial and final properties.
    ''' The Tag on each entry marks how a change is handled: ExerciseSetGenerate for every
    ''' generation input, DocumentRefresh for the answer-line toggle.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = GetInitialProperties(propGrid)

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Operations", Me, "Operations", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        ' Sizes the row by the number of displayed values so each of the four operation checkboxes
        ' gets its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Selects the operations for the activity. NOTE: If no operation is selected, the activity will default to addition."

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the possible denominator values."

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.CheckBox, "Common Denominators", Me, "CommonDenominators", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Specifies whether denominators are common in each exercise."

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Whole Number High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, PropertyIdEnumeration.General, "Whole Number Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)

    End Sub

#End Region
    
#Region "Functions"
    ''' <summary>
    ''' ElementName becomes the name of the XML element that WriteElement opens.
    ''' </summary>
    Public Sub New()
        ElementName = "Fractions.MixedOperations"
        Name = "Mixed Operations with Fractions"
        Instructions.Text = "Calculate."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: value sets must exist before their solutions are calculated, and exercises
    ''' are built from those value sets before their structure is created.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Recalculates solutions for the current value sets without drawing new numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Used after loading: rebuilds Items from the value sets read by ReadElement, then structure
    ''' and formatting, before the base class sets up with the given width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' The base refresh runs first, then fonts, answer lines and dimensions are reapplied to every
    ''' exercise.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries, exactly one per outer pass. Each pass makes
    ''' up to 1001 attempts and keeps the first candidate not already in the list. If every attempt
    ''' is a duplicate, it keeps the last one and counts it in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
       
        Dim fraction1 As Fractions.Fraction = Nothing
        Dim fraction2 As Fractions.Fraction = Nothing
        ' Seeded from the clock tick count reduced below Int32.MaxValue, so the CInt conversion
        ' cannot overflow.
        Dim rndSeed As Random = New Random(CInt(DateTime.Now.Ticks Mod Int32.MaxValue))
        Dim n1 As Integer, n2 As Integer, d1 As Integer, d2 As Integer
        Dim w1 As Integer, w2 As Integer
        Dim r As Integer, i As Integer, j As Integer, k As Integer
        Dim duplicateFound As Boolean
        Dim numbers As Integer()
        Dim operation As String
        Dim newValueSetData As MixedOperationsValueSet
        Dim selectedOperations As New ArrayList
        Dim min As Integer, max As Integer
        Dim count As Integer

        selectedOperations = GetSelectedOperationsArray()
        If selectedOperations.Count = 0 Then
            Exit Sub
        End If

        operation = String.Empty
        ' Denominators are drawn by indexing this array with Math.Utilities.GetRandomCounter200.
        numbers = Math.Utilities.GetRandomIntegerArray(Denominators, 200)
        min = RangeLow
        max = RangeHigh
        min = Math.Utilities.CheckMinValue(min, max)

        ' Cleared here so the duplicate check below can rely on ValueSets holding exactly i
        ' entries during pass i.
        ValueSets.Clear()
        DuplicateCount = 0

        For i = 0 To NumberOfExercises - 1
            For j = 0 To 1000

                ' Chooses one of the selected operation names at random for this attempt.
                r = Math.Utilities.GetRandomInteger(0, selectedOperations.Count)
                operation = selectedOperations.Item(r).ToString
                Select Case operation
                    ' These three operations accept any two mixed numbers. Whole parts run from
                    ' min to max inclusive, since Random.Next excludes its upper bound, hence max
                    ' + 1. Numerators run from 1 to the denominator minus one, so each fraction
                    ' part is proper. With min 1 and max 9, w1 can be any of 1 through 9.
                    Case "addition", "multiplication", "division"
                        'Select the two whole numbers
                        w1 = rndSeed.Next(min, max + 1)
                        w2 = rndSeed.Next(min, max + 1)

                        'Select the denominator 
                        d1 = numbers(Math.Utilities.GetRandomCounter200())

                        'Determine whether the denominators are common
                        If CommonDenominators = False Then
                            d2 = numbers(Math.Utilities.GetRandomCounter200())
                        Else
                            d2 = d1
                        End If

                        'Select the numerators
                        n1 = rndSeed.Next(1, d1)
                        n2 = rndSeed.Next(1, d2)

                        'Create the fractions
                        fraction1 = New Fractions.Fraction(n1, d1, w1)
                        fraction2 = New Fractions.Fraction(n2, d2, w2)

                    ' Subtraction keeps the first mixed number the larger of the two so the
                    ' difference is not negative.
                    Case "subtraction"
                        'Subtraction is handled differently to make sure the first value is larger than the second

                        'Select the second whole number
                        w2 = rndSeed.Next(min, max)

                        'Randomly determine the first whole number
                        k = 0
                        ' w2 was drawn from min to max - 1, leaving room above it. w1 is then
                        ' drawn from w2 to max, with at most one redraw if it equals w2, so w1 is
                        ' never below w2 but may equal it. With w2 = 3 and max = 4, each draw
                        ' gives 3 or 4.
                        Do
                            w1 = rndSeed.Next(w2, max + 1)
                            If w1 <> w2 Then
                                Exit Do
                            End If
                            k += 1
                            If k > 1 Then
                                Exit Do
                            End If
                        Loop

                        'Select the denominator and numerator
                        count = 0
                        ' Redraws denominators and numerators until fraction2 < fraction1 holds,
                        ' giving up after 201 tries and keeping the last pair drawn.
                        Do
                            d1 = numbers(Math.Utilities.GetRandomCounter200())

                            'Determine whether the denominators are common
                            If CommonDenominators = False Then
                                d2 = numbers(Math.Utilities.GetRandomCounter200())
                            Else
                                d2 = d1
                            End If

                            'Select the numerators, depending on whether the whole numbers are the same
                            If w1 = w2 Then
                                ' Equal whole parts with a common denominator: n2 comes from 1 to
                                ' d2 - 2 and n1 from n2 + 1 to d1 - 1, so the first fraction part
                                ' is larger. For a denominator of 5, n2 is 1 to 3 and n1 lies
                                ' above it, up to 4. With a denominator of 2 no such pair exists,
                                ' so both numerators are 1 and the comparison below rejects the
                                ' draw.
                                If CommonDenominators Then
                                    If d2 = 2 Then
                                        n1 = 1
                                        n2 = 1
                                    Else
                                        n2 = rndSeed.Next(1, d2 - 1)
                                        n1 = rndSeed.Next(n2 + 1, d1)
                                    End If
                                Else
                                    ' Different denominators: numerators are drawn freely, and
                                    ' only the comparison below enforces the order.
                                    n1 = rndSeed.Next(1, d1)
                                    n2 = rndSeed.Next(1, d2)
                                End If
                            Else
                                ' Here w1 is above w2, so the second numerator is made the larger
                                ' one. For example, 5 2/6 - 3 5/6 needs regrouping while the first
                                ' number stays larger.
                                If CommonDenominators Then
                                    If d2 = 2 Then
                                        n1 = 1
                                        n2 = 1
                                    Else
                                        n1 = rndSeed.Next(1, d2 - 1)
                                        n2 = rndSeed.Next(n1 + 1, d1)
                                    End If
                                Else
                                    n1 = rndSeed.Next(1, d1)
                                    n2 = rndSeed.Next(1, d2)
                                End If
                            End If
                            fraction1 = New Fractions.Fraction(n1, d1, w1)
                            fraction2 = New Fractions.Fraction(n2, d2, w2)

                            'Make sure that a subtractive fraction is not created
                            If fraction2 < fraction1 Then
                                Exit Do
                            Else
                                count += 1
                                If count > 200 Then
                                    Exit Do
                                End If
                            End If
                        Loop

                End Select

                ' Compares the candidate with the i entries already kept. A match needs both
                ' fractions and the operation to be equal, so the same pair under another
                ' operation is not a duplicate.
                For k = 0 To i - 1
                    If fraction1 = ValueSets.Item(k).Fraction1 And fraction2 = ValueSets.Item(k).Fraction2 And operation = ValueSets.Item(k).Operation Then
                        duplicateFound = True
                        Exit For
                    Else
                        duplicateFound = False
                    End If
                Next

                ' The first unique candidate ends the attempts for this exercise.
                If duplicateFound = False Then
                    'Duplicate not found, create value set
                    newValueSetData = New MixedOperationsValueSet
                    newValueSetData.Fraction1 = fraction1
                    newValueSetData.Fraction2 = fraction2
                    newValueSetData.Operation = operation
                    ValueSets.Add(newValueSetData)
                    Exit For
                Else
                    If j = 1000 Then
                        'Duplicate found but so many attempts have been made that it becomes necessary to 
                        'stop the process and create a new value set
                        newValueSetData = New MixedOperationsValueSet
                        newValueSetData.Fraction1 = fraction1
                        newValueSetData.Fraction2 = fraction2
                        newValueSetData.Operation = operation
                        ValueSets.Add(newValueSetData)
                        ' Counted so the set can report how many repeats were forced.
                        DuplicateCount += 1
                    End If
                End If
            Next
        Next

        ' Flags the set when any exercise had to be kept as a duplicate.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Decodes Operations as a bit mask, where each Case list holds the values 0 to 15 with that
    ''' operation's bit set. For example, 6 (2 + 4) yields subtraction and multiplication. A value
    ''' with no matching bit, including 0, falls back to addition, so the returned list is never
    ''' empty.
    ''' </summary>
    Private Function GetSelectedOperationsArray() As ArrayList

        Dim i As Integer
        Dim returnArray As New ArrayList

        i = CType(Operations, Integer)

        Select Case i
            Case 1, 3, 5, 7, 9, 11, 13, 15
                returnArray.Add("addition")
        End Select
        Select Case i
            Case 2, 3, 6, 7, 10, 11, 14, 15
                returnArray.Add("subtraction")
        End Select
        Select Case i
            Case 4, 5, 6, 7, 12, 13, 14, 15
                returnArray.Add("multiplication")
        End Select
        Select Case i
            Case 8, 9, 10, 11, 12, 13, 14, 15
                returnArray.Add("division")
        End Select

        If returnArray.Count = 0 Then
            returnArray.Add("addition")
        End If

        Return returnArray

    End Function

    ''' <summary>
    ''' Calls CalculateSolution on each value set in list order.
    ''' </summary>
    Private Sub UpdateValueSets()

        Dim myEnumerator As System.Collections.Generic.IEnumerator(Of MixedOperationsValueSet) = Nothing
        Dim valueSet As MixedOperationsValueSet = Nothing

        myEnumerator = ValueSets.GetEnumerator
        Do While myEnumerator.MoveNext

            valueSet = myEnumerator.Current
            valueSet.CalculateSolution()

        Loop

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set. ExerciseIndex records each
    ''' exercise's position, which EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()

        Dim i As Integer
        Dim exercise As MixedOperationsExercise

        Me.Items.Clear()

        For i = 0 To ValueSets.Count - 1

            exercise = New MixedOperationsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' Every item is cast to Exercise, so Items must contain only exercises.
    ''' </summary>
    Private Sub CreateStructure()

        Dim exercise As Exercise
        Dim myEnumerator As IEnumerator(Of Item) = Nothing

        myEnumerator = Me.Items.GetEnumerator
        Do While myEnumerator.MoveNext

            exercise = CType(myEnumerator.Current, Exercise)
            exercise.CreateStructure()

        Loop

    End Sub

    ''' <summary>
    ''' Formats every exercise with the appearance font and a copy at 70 percent of its size; for
    ''' example, 12 pt becomes 8.4 pt. Answer lines are set next. Dimensions are then calculated in
    ''' a separate pass, so the answer-line width and visibility are in place first. The reduced
    ''' font is created here and disposed at the end.
    ''' </summary>
    Private Sub RefreshStructure()

        Dim exercise As MixedOperationsExercise
        Dim myEnumerator As IEnumerator(Of Item) = Nothing
        Dim fNumber, f2 As Font
        Dim newSize As Single

        fNumber = Appearance.MyFont
        newSize = CSng(fNumber.Size * 0.7)
        f2 = New Font(fNumber.FontFamily, newSize, fNumber.Style)

        myEnumerator = Me.Items.GetEnumerator
        Do While myEnumerator.MoveNext

            ' The cast requires every item to be a MixedOperationsExercise.
            exercise = CType(myEnumerator.Current, MixedOperationsExercise)
            exercise.RefreshStructureFormat(fNumber, f2, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

        Loop

        SetAnswerLines()

        myEnumerator = Me.Items.GetEnumerator
        Do While myEnumerator.MoveNext

            exercise = CType(myEnumerator.Current, MixedOperationsExercise)
            exercise.CalculateDimensions()

        Loop

        f2.Dispose()

    End Sub

    Private Sub SetAnswerLines()

        Dim i, maxWidth As Integer
        Dim exercise As Exercise
        Dim isVisible As Boolean
        Dim myEnumerator As IEnumerator(Of Item) = Nothing

        isVisible = AnswerLine

        'Set the answer line width
        myEnumerator = Me.Items.GetEnumerator
        Do While myEnumerator.MoveNext

            exercise = CType(myEnumerator.Current, Exercise)
            i = exercise.AcquireAnswerLabelWidth()
            If i > maxWidth Then
                maxWidth = i
            End If

        Loop

        myEnumerator = Me.Items.GetEnumerator
        Do While myEnumerator.MoveNext

            exercise = CType(myEnumerator.Current, Exercise)
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineVisibility(isVisible)

        Loop

    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises with the same scrambled index list, so entry i of each
    ''' list still describes the same exercise. Both lists are copied out first, then cleared and
    ''' refilled from clones.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of MixedOperationsValueSet)
        Dim i As Integer
        Dim order As TCollection(Of Integer)
        Dim newItems As New ItemCollection
        Dim valueSet As MixedOperationsValueSet
        Dim exercise As Exercise

        order = Math.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(order(i)).Clone, MixedOperationsValueSet))
            newItems.Add(CType(Me.Items.Item(order(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet In newValueSets
            ValueSets.Add(CType(valueSet.Clone, MixedOperationsValueSet))
        Next

        For Each exercise In newItems
            Me.Items.Add(CType(exercise.Clone, Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Writes an element named by ElementName containing the General properties, the base content,
    ''' then a ValueSets element with each value set's XML in list order, the layout ReadElement
    ''' expects.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Dim valueSet As MixedOperationsValueSet

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the settings only, without value sets, under an Options element.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Mirrors WriteElement. It reads the General properties and base content, then takes the first
    ''' ValueSets element at or below the current node and builds one value set from each child
    ''' element's own children. Entries are appended to ValueSets for SetupAfterOpen to turn into
    ''' exercises. A Nothing iterator does nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        Dim newIterator As XPathNodeIterator
        Dim valueSetIterator As XPathNodeIterator
        Dim valueSet As MixedOperationsValueSet

        If iterator Is Nothing = False Then

            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            newIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            newIterator.MoveNext()
            newIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)
            If newIterator.Count > 0 Then
                Do While newIterator.MoveNext
                    valueSet = New MixedOperationsValueSet
                    valueSetIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    ValueSets.Add(valueSet)
                Loop
            End If

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing = False Then
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If

    End Sub

    ''' <summary>
    ''' Only exercise items are edited. When the edit is accepted, the answer bank entry at the
    ''' exercise's ExerciseIndex is replaced with its new formatted solution. Every other path
    ''' returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        Dim exercise As MixedOperationsExercise

        If item Is Nothing = False AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then

            exercise = CType(item, MixedOperationsExercise)
            If exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If

        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the copied value-set reference is replaced with
    ''' the result of ValueSets.Clone before the base Clone overload processes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exerciseSet As MixedOperations

        exerciseSet = CType(Me.MemberwiseClone, MixedOperations)
        exerciseSet._valueSets = CType(ValueSets.Clone, TCollection(Of MixedOperationsValueSet))

        exerciseSet = CType(Clone(exerciseSet), MixedOperations)

        Return exerciseSet

    End Function

#End Region

End Class
End Namespace
