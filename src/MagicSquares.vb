' Builds a set of magic-square exercises from random numbers and keeps them in step with their
' settings, their on-page layout and their saved XML. GenerateNewData draws a base and an
' increment for each exercise and turns them into a 3 x 3 or 4 x 4 value set from one of the fixed
' patterns, retrying to avoid repeats. SetSolutions then fills in each set's solution and clues,
' CreateExercises wraps each value set in one exercise, and CreateStructure and RefreshStructure
' build and format those exercises. Because ValueSets and Items are filled in that order and by
' index, the calls must run in that sequence. The same settings are shown in the property grid and
' written to and read from XML.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.DocData

Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items

Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties

''' <summary>
''' Overrides the ExerciseSet hooks for generating, updating, refreshing, shuffling, editing,
''' cloning and XML. The value sets it owns are the data behind the exercises in Items.
''' </summary>
Public Class MagicSquares
    Inherits ExerciseSet

#Region "Member Variables"

    ''' <summary>
    ''' One generator per instance, reused for every draw so successive value sets differ.
    ''' MemberwiseClone in Clone copies this reference, so a clone and its source share the same
    ''' Random.
    ''' </summary>
    Private MyRandom As New Random

    ''' <summary>
    ''' After GenerateNewData this holds exactly one value set per exercise. Index i here matches
    ''' exercise i in Items, which CreateExercises and Shuffle both depend on.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of MagicSquaresValueSet)

    ' General Section
    Private _squareSize As MagicSquaresSizeEnumeration = MagicSquaresSizeEnumeration.ThreeXThree
    ''' <summary>
    ''' The defaults give bases 4 to 8 and increments 1 or 2. In a 3 x 3 square the magic number is
    ''' 3 × base × increment, so the defaults produce magic numbers from 12 to 48.
    ''' </summary>
    Private _baseRangeHigh As Integer = 8
    Private _baseRangeLow As Integer = 4
    Private _incrementRangeHigh As Integer = 2
    Private _incrementRangeLow As Integer = 1
    ''' <summary>
    ''' The number of clues passed to each value set's SetHints. The grid limits it to 1 to 8.
    ''' </summary>
    Private _hints As Integer = 3
    ''' <summary>
    ''' Passed to each exercise's RefreshStructureFormat. Changing it needs only a refresh, not new
    ''' data.
    ''' </summary>
    Private _cellSize As Integer = 55
    Private _magicNumberLabelText As String = "Magic Number:"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Only the reference is read-only. Callers can still clear or add to the collection, and the
    ''' field itself is replaced only in Clone.
    ''' </summary>
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of MagicSquaresValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

#Region "General Section"

    ''' <summary>
    ''' The display strings label the two enum values in the grid. GenerateNewData tests only for
    ''' ThreeXThree, so any other value produces 4 x 4 squares.
    ''' </summary>
    <Browsable(True), _
     PropertyValueDisplayedAs(New String() {"3 x 3", "4 x 4"})> _
    Public Property SquareSize() As MagicSquaresSizeEnumeration
        Get
            Return Me._squareSize
        End Get
        Set(ByVal value As MagicSquaresSizeEnumeration)
            Me._squareSize = value
        End Set
    End Property

    ''' <summary>
    ''' The min/max validator applies only to edits made through the property grid. The setter
    ''' itself stores any integer, including a high below the low.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property BaseRangeHigh() As Integer
        Get
            Return Me._baseRangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._baseRangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' The low end of the base draw. GenerateNewData passes it through Utilities.CheckMinValue
    ''' together with BaseRangeHigh before drawing.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property BaseRangeLow() As Integer
        Get
            Return Me._baseRangeLow
        End Get
        Set(ByVal value As Integer)
            Me._baseRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' In a 3 x 3 square the increment scales every offset from the base. In a 4 x 4 square it only
    ''' multiplies the base, so it shifts the numbers but does not spread them.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property IncrementRangeHigh() As Integer
        Get
            Return Me._incrementRangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._incrementRangeHigh = value
        End Set
    End Property

    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property IncrementRangeLow() As Integer
        Get
            Return Me._incrementRangeLow
        End Get
        Set(ByVal value As Integer)
            Me._incrementRangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this only needs new solutions and clues, which is why ExerciseSetUpdate calls
    ''' SetSolutions alone.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 8})> _
    Public Property Hints() As Integer
        Get
            Return Me._hints
        End Get
        Set(ByVal value As Integer)
            Me._hints = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in the units described in the grid comment and handed unchanged to each exercise's
    ''' format refresh.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 100})> _
    Public Property CellSize() As Integer
        Get
            Return Me._cellSize
        End Get
        Set(ByVal value As Integer)
            Me._cellSize = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to each exercise's RefreshStructureFormat together with the cell size.
    ''' </summary>
    <Browsable(True)> _
    Public Property MagicNumberLabelText() As String
        Get
            Return Me._magicNumberLabelText
        End Get
        Set(ByVal value As String)
            Me._magicNumberLabelText = value
        End Set
    End Property

#End Region


#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills the grid in three parts: the base class's opening properties, this class's General
    ''' section, and the base class's closing properties. The class's own entries are bound by
    ''' property-name strings such as "SquareSize", so renaming a property means changing the
    ''' matching string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim prevEnumerator As PropertyEnumerator = Nothing
        Dim enumerator As PropertyEnumerator = Nothing

        ' Every General entry below is appended against this same enumerator, the one returned by
        ' the base class's initial properties.
        prevEnumerator = Me.GetInitialProperties(propGrid)

        ' General Section
        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Square Size", Me, "SquareSize", "")
        ' The tag records what a change to this value requires. Square size and the four ranges
        ' are tagged ExerciseSetGenerate because they change which numbers are drawn.
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        enumerator.Property.Comment = "Sets the activity task."

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Base Range High", Me, "BaseRangeHigh", "")
        enumerator.Property.Comment = "Sets the high end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Base Range Low", Me, "BaseRangeLow", "")
        enumerator.Property.Comment = "Sets the low end of the base range which provides the number the magic square is built on. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Increment Range High", Me, "IncrementRangeHigh", "")
        enumerator.Property.Comment = "Sets the high end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Increment Range Low", Me, "IncrementRangeLow", "")
        enumerator.Property.Comment = "Sets the low end of the increment range which controls the size and spread of the magic square numbers. Valid values: -99 to 99"
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Clues is tagged ExerciseSetUpdate, because new clues only need SetSolutions and not new
        ' numbers.
        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.UpDownButton1, "Clues", Me, "Hints", "")
        ' The registered "editupdown" feel adds up/down buttons, used both for clues and for cell
        ' size.
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        enumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        enumerator.Property.Comment = "Sets the number of clues. Valid values: 1 to 8"

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.UpDownButton5, "Cell Size", Me, "CellSize", "")
        enumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        enumerator.Property.Comment = "Sets the cell size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 100."
        ' Cell size and the label text only change formatting, so they are tagged DocumentRefresh.
        enumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        enumerator = propGrid.AppendProperty(prevEnumerator, PropertyIdEnumeration.General, "Magic Number Label Text", Me, "MagicNumberLabelText", "")
        enumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        enumerator.Property.Comment = "Sets the text for the magic number label."
        ' Must run last so the base class's closing properties follow this class's General
        ' section.
        Me.GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets the defaults for a new set: three exercises, the element name used as the XML tag in
    ''' WriteElement, and no answer bank.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "MagicSquares"
        Me.Name = "Magic Squares"
        Me.NumberOfExercises = 3
        Me.Instructions.Text = "Find the magic number."
        Me.HasAnswerBank = False
    End Sub

    ''' <summary>
    ''' Full regeneration. It draws new value sets first, because SetSolutions, CreateExercises and
    ''' CreateStructure all work from ValueSets, and then lets the base class finish.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used after loading. ReadElement has already filled ValueSets, so it skips GenerateNewData
    ''' and rebuilds solutions, exercises and structure from the loaded numbers. It then applies the
    ''' current formatting before the base class receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then each exercise is reformatted and re-measured.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the numbers, exercises and structure as they are and only recalculates solutions and
    ''' clues, for example after the clue count changes.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        Me.SetSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Replaces all value sets with NumberOfExercises new ones. Each exercise gets up to 1001
    ''' random draws to find a set that does not equal any earlier one; if none is found, the last
    ''' draw is kept anyway and counted as a duplicate, so the number of sets always equals
    ''' NumberOfExercises.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim low As Integer = 0
        Dim high As Integer = 0
        Dim count As Integer = 0
        Dim anyDuplication As Boolean
        Dim min As Integer = Me.BaseRangeLow
        Dim max As Integer = Me.BaseRangeHigh
        Dim incrementMin As Integer = Me.IncrementRangeLow
        Dim incrementMax As Integer = Me.IncrementRangeHigh
        Dim i As Integer
        Dim j As Integer
        Dim MyCollection As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim MyValueSet As MagicSquaresValueSet

        ' Both minimums go through Utilities.CheckMinValue with their maximums before the draws
        ' below use them as lower bounds.
        min = Utilities.CheckMinValue(min, max)
        incrementMin = Utilities.CheckMinValue(incrementMin, incrementMax)

        ' Clearing first lets index j in the loop below match the value set being built.
        ' DuplicateCount restarts at zero on every regeneration.
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        For j = 0 To Me.NumberOfExercises - 1
            count = 0
            ' generate a value set
            Do
                ' Random.Next excludes its upper bound, so the +1 makes max itself a possible
                ' draw. With the defaults, low is 4 to 8 and high is 1 or 2.
                low = Me.MyRandom.Next(min, max + 1)
                high = Me.MyRandom.Next(incrementMin, incrementMax + 1)
                ' Despite their names, low is the base and high is the increment. Both draws are
                ' redone on each retry.
                If Me.SquareSize = MagicSquaresSizeEnumeration.ThreeXThree Then
                    MyCollection = Me.GetMagicSquareValues3x3(low, high)
                Else
                    MyCollection = Me.GetMagicSquareValues4x4(low, high)
                End If
                ' check for duplication
                For i = 0 To j - 1
                    ' Compares the candidate against every set already accepted for this run,
                    ' using IsEqual. The flag is reset on each comparison and stays True only when
                    ' the loop exits on a match; for the first exercise the loop does not run, so
                    ' the flag keeps its initial False.
                    If Me.ValueSets.Item(i).IsEqual(MyCollection) Then
                        anyDuplication = True
                        Exit For
                    Else
                        anyDuplication = False
                    End If
                Next i
                ' A unique candidate is kept at once and ends the retry loop for this exercise.
                If anyDuplication = False Then
                    MyValueSet = New MagicSquaresValueSet
                    MyValueSet.AddNumbers(MyCollection)
                    MyValueSet.SquareSize = Me.SquareSize
                    Me.ValueSets.Add(MyValueSet)
                    Exit Do
                ElseIf count = 1000 Then
                    ' On the 1001st attempt (count 1000) a duplicate is accepted. The count then
                    ' becomes 1001, which ends the Do loop without Exit Do.
                    MyValueSet = New MagicSquaresValueSet
                    MyValueSet.AddNumbers(MyCollection)
                    MyValueSet.SquareSize = Me.SquareSize
                    Me.ValueSets.Add(MyValueSet)
                    Me.DuplicateCount += 1
                End If
                ' Counts every attempt, whether it was accepted or not.
                count += 1
            Loop While count < 1001
        Next j

        ' ShowDuplicates is only ever set here, never cleared, so it stays True after a later
        ' regeneration that finds no duplicates.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Builds nine values in the form (base + offset) × increment, using the offsets −4 to +4 with
    ''' 0 in the centre item 4. Reading items 0–2, 3–5 and 6–8 as rows, each of the eight cases puts
    ''' the offsets so that every row, column and diagonal sums to zero. Each line therefore totals
    ''' 3 × base × increment. An increment of 0 makes every cell zero, and a negative increment
    ''' reverses the order of the values.
    ''' </summary>
    Private Function GetMagicSquareValues3x3(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim magicSquareNumber As MagicSquaresNumber
        Dim valueSet As New MyCollections.TCollection(Of MagicSquaresNumber)
        Dim i As Integer
        Dim choice As Integer

        For i = 0 To 8
            magicSquareNumber = New MagicSquaresNumber
            valueSet.Add(magicSquareNumber)
        Next i

        ' Random.Next(8) returns 0 to 7, so all eight cases can be chosen. Each case is a rotation
        ' or reflection of the others; case 1, for example, is case 0 in reverse order.
        choice = Me.MyRandom.Next(8)

        Select Case choice
            Case 0
                ' Example: base 5 and increment 1 give rows 8 3 4 / 1 5 9 / 6 7 2, each summing to
                ' 15. Base 5 and increment 2 give 16 6 8 / 2 10 18 / 12 14 4, each summing to 30.
                valueSet.Item(0).Value = (base + 3) * increment
                valueSet.Item(1).Value = (base - 2) * increment
                valueSet.Item(2).Value = (base - 1) * increment
                valueSet.Item(3).Value = (base - 4) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base + 4) * increment
                valueSet.Item(6).Value = (base + 1) * increment
                valueSet.Item(7).Value = (base + 2) * increment
                valueSet.Item(8).Value = (base - 3) * increment
            Case 1
                valueSet.Item(0).Value = (base - 3) * increment
                valueSet.Item(1).Value = (base + 2) * increment
                valueSet.Item(2).Value = (base + 1) * increment
                valueSet.Item(3).Value = (base + 4) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base - 4) * increment
                valueSet.Item(6).Value = (base - 1) * increment
                valueSet.Item(7).Value = (base - 2) * increment
                valueSet.Item(8).Value = (base + 3) * increment
            Case 2
                valueSet.Item(0).Value = (base - 1) * increment
                valueSet.Item(1).Value = (base + 4) * increment
                valueSet.Item(2).Value = (base - 3) * increment
                valueSet.Item(3).Value = (base - 2) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base + 2) * increment
                valueSet.Item(6).Value = (base + 3) * increment
                valueSet.Item(7).Value = (base - 4) * increment
                valueSet.Item(8).Value = (base + 1) * increment
            Case 3
                valueSet.Item(0).Value = (base + 1) * increment
                valueSet.Item(1).Value = (base - 4) * increment
                valueSet.Item(2).Value = (base + 3) * increment
                valueSet.Item(3).Value = (base + 2) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base - 2) * increment
                valueSet.Item(6).Value = (base - 3) * increment
                valueSet.Item(7).Value = (base + 4) * increment
                valueSet.Item(8).Value = (base - 1) * increment
            Case 4
                valueSet.Item(0).Value = (base + 1) * increment
                valueSet.Item(1).Value = (base + 2) * increment
                valueSet.Item(2).Value = (base - 3) * increment
                valueSet.Item(3).Value = (base - 4) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base + 4) * increment
                valueSet.Item(6).Value = (base + 3) * increment
                valueSet.Item(7).Value = (base - 2) * increment
                valueSet.Item(8).Value = (base - 1) * increment
            Case 5
                valueSet.Item(0).Value = (base - 3) * increment
                valueSet.Item(1).Value = (base + 4) * increment
                valueSet.Item(2).Value = (base - 1) * increment
                valueSet.Item(3).Value = (base + 2) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base - 2) * increment
                valueSet.Item(6).Value = (base + 1) * increment
                valueSet.Item(7).Value = (base - 4) * increment
                valueSet.Item(8).Value = (base + 3) * increment
            Case 6
                valueSet.Item(0).Value = (base - 1) * increment
                valueSet.Item(1).Value = (base - 2) * increment
                valueSet.Item(2).Value = (base + 3) * increment
                valueSet.Item(3).Value = (base + 4) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base - 4) * increment
                valueSet.Item(6).Value = (base - 3) * increment
                valueSet.Item(7).Value = (base + 2) * increment
                valueSet.Item(8).Value = (base + 1) * increment
            Case 7
                valueSet.Item(0).Value = (base + 3) * increment
                valueSet.Item(1).Value = (base - 4) * increment
                valueSet.Item(2).Value = (base + 1) * increment
                valueSet.Item(3).Value = (base - 2) * increment
                valueSet.Item(4).Value = base * increment
                valueSet.Item(5).Value = (base + 2) * increment
                valueSet.Item(6).Value = (base - 1) * increment
                valueSet.Item(7).Value = (base + 4) * increment
                valueSet.Item(8).Value = (base - 3) * increment
        End Select

        Return valueSet
    End Function

    ''' <summary>
    ''' Builds sixteen values by adding base × increment to one of ten fixed arrangements of 1 to
    ''' 16. Reading items 0–3, 4–7, 8–11 and 12–15 as rows, each arrangement has every row, column
    ''' and both diagonals summing to 34. Adding the same amount to every cell keeps the square
    ''' magic, so each line totals 34 + 4 × base × increment, and the cells are always sixteen
    ''' consecutive integers.
    ''' </summary>
    Private Function GetMagicSquareValues4x4(ByVal base As Integer, ByVal increment As Integer) As MyCollections.TCollection(Of MagicSquaresNumber)
        Dim magicSquareNumber As MagicSquaresNumber
        Dim valueSet As New MyCollections.TCollection(Of MagicSquaresNumber)
        Dim i As Integer
        Dim choice As Integer

        For i = 0 To 15
            magicSquareNumber = New MagicSquaresNumber
            valueSet.Add(magicSquareNumber)
        Next i

        ' select number set
        choice = Me.MyRandom.Next(10)

        ' change numbers to a set
        If choice = 0 Then
            ' Example: base 5 and increment 2 add 10 to every cell. The first row becomes 11 18 20
            ' 25, and every line sums to 74.
            valueSet.Item(0).Value = 1 + base * increment
            valueSet.Item(1).Value = 8 + base * increment
            valueSet.Item(2).Value = 10 + base * increment
            valueSet.Item(3).Value = 15 + base * increment
            valueSet.Item(4).Value = 12 + base * increment
            valueSet.Item(5).Value = 13 + base * increment
            valueSet.Item(6).Value = 3 + base * increment
            valueSet.Item(7).Value = 6 + base * increment
            valueSet.Item(8).Value = 7 + base * increment
            valueSet.Item(9).Value = 2 + base * increment
            valueSet.Item(10).Value = 16 + base * increment
            valueSet.Item(11).Value = 9 + base * increment
            valueSet.Item(12).Value = 14 + base * increment
            valueSet.Item(13).Value = 11 + base * increment
            valueSet.Item(14).Value = 5 + base * increment
            valueSet.Item(15).Value = 4 + base * increment
        ElseIf choice = 1 Then
            valueSet.Item(0).Value = 3 + base * increment
            valueSet.Item(1).Value = 6 + base * increment
            valueSet.Item(2).Value = 9 + base * increment
            valueSet.Item(3).Value = 16 + base * increment
            valueSet.Item(4).Value = 13 + base * increment
            valueSet.Item(5).Value = 12 + base * increment
            valueSet.Item(6).Value = 7 + base * increment
            valueSet.Item(7).Value = 2 + base * increment
            valueSet.Item(8).Value = 8 + base * increment
            valueSet.Item(9).Value = 1 + base * increment
            valueSet.Item(10).Value = 14 + base * increment
            valueSet.Item(11).Value = 11 + base * increment
            valueSet.Item(12).Value = 10 + base * increment
            valueSet.Item(13).Value = 15 + base * increment
            valueSet.Item(14).Value = 4 + base * increment
            valueSet.Item(15).Value = 5 + base * increment
        ElseIf choice = 2 Then
            valueSet.Item(0).Value = 4 + base * increment
            valueSet.Item(1).Value = 14 + base * increment
            valueSet.Item(2).Value = 7 + base * increment
            valueSet.Item(3).Value = 9 + base * increment
            valueSet.Item(4).Value = 15 + base * increment
            valueSet.Item(5).Value = 1 + base * increment
            valueSet.Item(6).Value = 12 + base * increment
            valueSet.Item(7).Value = 6 + base * increment
            valueSet.Item(8).Value = 10 + base * increment
            valueSet.Item(9).Value = 8 + base * increment
            valueSet.Item(10).Value = 13 + base * increment
            valueSet.Item(11).Value = 3 + base * increment
            valueSet.Item(12).Value = 5 + base * increment
            valueSet.Item(13).Value = 11 + base * increment
            valueSet.Item(14).Value = 2 + base * increment
            valueSet.Item(15).Value = 16 + base * increment
        ElseIf choice = 3 Then
            valueSet.Item(0).Value = 6 + base * increment
            valueSet.Item(1).Value = 3 + base * increment
            valueSet.Item(2).Value = 16 + base * increment
            valueSet.Item(3).Value = 9 + base * increment
            valueSet.Item(4).Value = 15 + base * increment
            valueSet.Item(5).Value = 10 + base * increment
            valueSet.Item(6).Value = 5 + base * increment
            valueSet.Item(7).Value = 4 + base * increment
            valueSet.Item(8).Value = 1 + base * increment
            valueSet.Item(9).Value = 8 + base * increment
            valueSet.Item(10).Value = 11 + base * increment
            valueSet.Item(11).Value = 14 + base * increment
            valueSet.Item(12).Value = 12 + base * increment
            valueSet.Item(13).Value = 13 + base * increment
            valueSet.Item(14).Value = 2 + base * increment
            valueSet.Item(15).Value = 7 + base * increment
        ElseIf choice = 4 Then
            valueSet.Item(0).Value = 16 + base * increment
            valueSet.Item(1).Value = 7 + base * increment
            valueSet.Item(2).Value = 9 + base * increment
            valueSet.Item(3).Value = 2 + base * increment
            valueSet.Item(4).Value = 10 + base * increment
            valueSet.Item(5).Value = 1 + base * increment
            valueSet.Item(6).Value = 15 + base * increment
            valueSet.Item(7).Value = 8 + base * increment
            valueSet.Item(8).Value = 5 + base * increment
            valueSet.Item(9).Value = 14 + base * increment
            valueSet.Item(10).Value = 4 + base * increment
            valueSet.Item(11).Value = 11 + base * increment
            valueSet.Item(12).Value = 3 + base * increment
            valueSet.Item(13).Value = 12 + base * increment
            valueSet.Item(14).Value = 6 + base * increment
            valueSet.Item(15).Value = 13 + base * increment
        ElseIf choice = 5 Then
            valueSet.Item(0).Value = 7 + base * increment
            valueSet.Item(1).Value = 13 + base * increment
            valueSet.Item(2).Value = 12 + base * increment
            valueSet.Item(3).Value = 2 + base * increment
            valueSet.Item(4).Value = 4 + base * increment
            valueSet.Item(5).Value = 10 + base * increment
            valueSet.Item(6).Value = 15 + base * increment
            valueSet.Item(7).Value = 5 + base * increment
            valueSet.Item(8).Value = 14 + base * increment
            valueSet.Item(9).Value = 8 + base * increment
            valueSet.Item(10).Value = 1 + base * increment
            valueSet.Item(11).Value = 11 + base * increment
            valueSet.Item(12).Value = 9 + base * increment
            valueSet.Item(13).Value = 3 + base * increment
            valueSet.Item(14).Value = 6 + base * increment
            valueSet.Item(15).Value = 16 + base * increment
        ElseIf choice = 6 Then
            valueSet.Item(0).Value = 9 + base * increment
            valueSet.Item(1).Value = 2 + base * increment
            valueSet.Item(2).Value = 16 + base * increment
            valueSet.Item(3).Value = 7 + base * increment
            valueSet.Item(4).Value = 15 + base * increment
            valueSet.Item(5).Value = 8 + base * increment
            valueSet.Item(6).Value = 10 + base * increment
            valueSet.Item(7).Value = 1 + base * increment
            valueSet.Item(8).Value = 4 + base * increment
            valueSet.Item(9).Value = 11 + base * increment
            valueSet.Item(10).Value = 5 + base * increment
            valueSet.Item(11).Value = 14 + base * increment
            valueSet.Item(12).Value = 6 + base * increment
            valueSet.Item(13).Value = 13 + base * increment
            valueSet.Item(14).Value = 3 + base * increment
            valueSet.Item(15).Value = 12 + base * increment
        ElseIf choice = 7 Then
            valueSet.Item(0).Value = 14 + base * increment
            valueSet.Item(1).Value = 2 + base * increment
            valueSet.Item(2).Value = 11 + base * increment
            valueSet.Item(3).Value = 7 + base * increment
            valueSet.Item(4).Value = 15 + base * increment
            valueSet.Item(5).Value = 3 + base * increment
            valueSet.Item(6).Value = 10 + base * increment
            valueSet.Item(7).Value = 6 + base * increment
            valueSet.Item(8).Value = 1 + base * increment
            valueSet.Item(9).Value = 13 + base * increment
            valueSet.Item(10).Value = 8 + base * increment
            valueSet.Item(11).Value = 12 + base * increment
            valueSet.Item(12).Value = 4 + base * increment
            valueSet.Item(13).Value = 16 + base * increment
            valueSet.Item(14).Value = 5 + base * increment
            valueSet.Item(15).Value = 9 + base * increment
        ElseIf choice = 8 Then
            valueSet.Item(0).Value = 8 + base * increment
            valueSet.Item(1).Value = 11 + base * increment
            valueSet.Item(2).Value = 13 + base * increment
            valueSet.Item(3).Value = 2 + base * increment
            valueSet.Item(4).Value = 1 + base * increment
            valueSet.Item(5).Value = 14 + base * increment
            valueSet.Item(6).Value = 12 + base * increment
            valueSet.Item(7).Value = 7 + base * increment
            valueSet.Item(8).Value = 10 + base * increment
            valueSet.Item(9).Value = 5 + base * increment
            valueSet.Item(10).Value = 3 + base * increment
            valueSet.Item(11).Value = 16 + base * increment
            valueSet.Item(12).Value = 15 + base * increment
            valueSet.Item(13).Value = 4 + base * increment
            valueSet.Item(14).Value = 6 + base * increment
            valueSet.Item(15).Value = 9 + base * increment
        ElseIf choice = 9 Then
            valueSet.Item(0).Value = 10 + base * increment
            valueSet.Item(1).Value = 11 + base * increment
            valueSet.Item(2).Value = 5 + base * increment
            valueSet.Item(3).Value = 8 + base * increment
            valueSet.Item(4).Value = 15 + base * increment
            valueSet.Item(5).Value = 2 + base * increment
            valueSet.Item(6).Value = 16 + base * increment
            valueSet.Item(7).Value = 1 + base * increment
            valueSet.Item(8).Value = 6 + base * increment
            valueSet.Item(9).Value = 7 + base * increment
            valueSet.Item(10).Value = 9 + base * increment
            valueSet.Item(11).Value = 12 + base * increment
            valueSet.Item(12).Value = 3 + base * increment
            valueSet.Item(13).Value = 14 + base * increment
            valueSet.Item(14).Value = 4 + base * increment
            valueSet.Item(15).Value = 13 + base * increment
        End If

        Return valueSet
    End Function

    ''' <summary>
    ''' Solutions and clues are recalculated from the current value sets and the current Hints. Any
    ''' value set added since the last call only gets them here.
    ''' </summary>
    Private Sub SetSolutions()
        Dim MyValueSet As MagicSquaresValueSet

        For Each MyValueSet In Me.ValueSets
            MyValueSet.CalculateSolution()
            MyValueSet.SetHints(Me.Hints)
        Next
    End Sub

    ''' <summary>
    ''' Creates one exercise per value set, in the same order, so exercise i wraps ValueSets(i).
    ''' ExerciseIndex records that position, and EditItem later uses it to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As Integer
        Dim MyExercise As MagicSquaresExercise

        ' remove existing exercises
        Me.Items.Clear()

        For i = 0 To Me.ValueSets.Count - 1
            MyExercise = New MagicSquaresExercise(Me.ValueSets(i))
            MyExercise.ExerciseIndex = i
            Me.Items.Add(MyExercise)
        Next i
    End Sub

    ''' <summary>
    ''' Runs after CreateExercises, because it builds a structure only for the exercises currently
    ''' in Items.
    ''' </summary>
    Public Sub CreateStructure()
        Dim MyExercise As Exercise

        For Each MyExercise In Me.Items
            MyExercise.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Every item is read as a MagicSquaresExercise, so Items must hold only the exercises that
    ''' CreateExercises builds. Fonts, colours, cell size, label text and numbering are applied to
    ''' all exercises first.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim MyExercise As MagicSquaresExercise

        ' refresh the structure with current options
        For Each MyExercise In Me.Items
            MyExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor, Me.CellSize, Me.MagicNumberLabelText)
            MyExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Dimensions are calculated in a second pass, only after every exercise has received its
        ' new format and number.
        For Each MyExercise In Me.Items
            MyExercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises using the same scrambled index list, so each exercise
    ''' stays paired with its own value set at the same position. The clones are first collected in
    ''' temporary lists, because the source lists are cleared before being refilled.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim MyCollection As New MyCollections.TCollection(Of MagicSquaresValueSet)
        Dim MyItems As New Items.ItemCollection
        ' Holds one index per value set, taken from Utilities.GetScrambledIntegers.
        Dim ShuffleOrder As MyCollections.TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim MyValueSet As MagicSquaresValueSet
        Dim MyExercise As Exercise, i As Integer

        For i = 0 To Me.ValueSets.Count - 1
            MyCollection.Add(CType(Me.ValueSets.Item(ShuffleOrder.Item(i)).Clone(), MagicSquaresValueSet))
            MyItems.Add(CType(Me.Items.Item(ShuffleOrder.Item(i)).Clone(), Exercise))
        Next i

        ' Both lists are emptied only after the reordered copies exist, and each copy is cloned
        ' again as it is added back.
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each MyValueSet In MyCollection
            Me.ValueSets.Add(CType(MyValueSet.Clone(), MagicSquaresValueSet))
        Next

        For Each MyExercise In MyItems
            Me.Items.Add(CType(MyExercise.Clone(), Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName in the zallalor.com namespace. Its content is this
    ''' class's General properties, then the base class's content, then a ValueSets element with one
    ''' child per value set. ReadElement reads back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        Dim valueSet As MagicSquaresValueSet

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        ' Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Now the base class elements
        writer = MyBase.WriteElement(writer)

        ' Now write this class's elements
        ' Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        ' Each value set writes its own XML and returns the writer, which is passed on to the next
        ' value set.
        For Each valueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()  ' element

        Return writer
    End Function

    ''' <summary>
    ''' Saves only settings: the General properties and the base class's options, with no value
    ''' sets, so these options can be applied without carrying any generated numbers.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        ' Write Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Now the base class elements
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()  ' Options

        Return writer
    End Function

    ''' <summary>
    ''' Restores the General properties and the base class's content, then rebuilds one value set
    ''' per element child of ValueSets. The loaded sets are added to whatever ValueSets already
    ''' holds, so this expects an empty collection, as in a newly constructed instance. Solutions
    ''' and exercises are rebuilt afterwards by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim valueSet As MagicSquaresValueSet
        Dim i1 As System.Xml.XPath.XPathNodeIterator
        Dim i2 As System.Xml.XPath.XPathNodeIterator

        If iterator Is Nothing Then
            Return
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Now read the base class elements
        MyBase.ReadElement(iterator)

        ' Value Sets
        i1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the first matching ValueSets element, whose element children are then taken
        ' as the value sets.
        i1.MoveNext()
        i1 = i1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If i1.Count > 0 Then
            While i1.MoveNext()
                valueSet = New MagicSquaresValueSet
                i2 = i1.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                ' Each value set is given its own child elements to read.
                valueSet.ReadXml(i2)
                Me.ValueSets.Add(valueSet)
            End While
        End If


    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: it reads the General properties and the base options, and leaves the
    ''' existing value sets untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Now read the base class elements
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Only items of type Exercise are edited, and they are cast to MagicSquaresExercise. After a
    ''' successful edit, the answer-bank entry at the exercise's ExerciseIndex is replaced with its
    ''' newly formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean
        Dim MyExercise As MagicSquaresExercise

        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            MyExercise = CType(item, MagicSquaresExercise)
            If MyExercise.Edit() = True Then
                Me.AnswerBank.ChangeAnswerBank(MyExercise.ExerciseIndex, MyExercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        ' In a Boolean function, Nothing converts to False, so a non-exercise item or a cancelled
        ' edit returns False.
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from a memberwise copy, so value-type settings are copied and reference fields such
    ''' as MyRandom are shared. It then gives the copy its own cloned ValueSets collection, and
    ''' finally passes the copy to the Clone overload that takes an object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim obj As MagicSquares

        obj = CType(Me.MemberwiseClone(), MagicSquares)
        ' Replaces the shared collection reference that MemberwiseClone copied, so adding to or
        ' clearing one object's ValueSets does not change the other's.
        obj._valueSets = CType(Me.ValueSets.Clone(), MyCollections.TCollection(Of MagicSquaresValueSet))
        obj = CType(Me.Clone(obj), MagicSquares)

        Return obj
    End Function

#End Region

End Class
