' Holds the settings and generated data for a worksheet of trail puzzles and turns them into
' exercise items, property-grid entries and XML. GenerateNewData fills ValueSets with random value
' sets, each carrying a picked trail and a computed solution; CreateExercises wraps each set in an
' exercise at the same index; CreateStructure and RefreshStructure then build and format those
' exercises. ValueSets and Items are kept in step by position, and Shuffle reorders both with one
' permutation so they stay paired. WriteElement and ReadElement save and load the settings plus
' the value sets, and SetupAfterOpen rebuilds the exercises from loaded sets without regenerating
' them.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Math
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports Vh = VisualHint.SmartPropertyGrid

Namespace Puzzles
Public Class SecretTrails
    Inherits ExerciseSet

#Region "Variables"

    ''' <summary>
    ''' Generated or loaded value sets; entry i is the source of exercise i in Items, so the two
    ''' collections must keep the same order and count.
    ''' </summary>
    Private _valueSets As New TCollection(Of SecretTrailsValueSet)
    Private _operation As SecretTrailsOperationEnumeration = SecretTrailsOperationEnumeration.Addition
    Private _trailSize As SecretTrailsTrailSizeEnumeration = SecretTrailsTrailSizeEnumeration.ThreeXThree
    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 1
    ''' <summary>
    ''' Kept as text and handed to AcquireDecimalMultipliers when values are generated; defaults to
    ''' "0".
    ''' </summary>
    Private _decimalPlaces As String = CStr(0)
    ''' <summary>
    ''' Cell size in hundredths of an inch, held to 25–100 by the grid validator on CellSize;
    ''' applied in RefreshStructure.
    ''' </summary>
    Private _cellSize As Integer = 40
#End Region

#Region "Properties"

    ''' <summary>
    ''' Value sets list collection.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of SecretTrailsValueSet)
        Get
            ' Returns the live collection, so callers that add or clear entries change what
            ' CreateExercises will build.
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The displayed strings label the enumeration values in the grid's radio buttons, in
    ''' enumeration order.
    ''' </summary>
    <Browsable(True)> _
    <Vh.PropertyValueDisplayedAs(New String() {"Addition", "Subtraction"})> _
    Public Property Operation() As SecretTrailsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As SecretTrailsOperationEnumeration)
            _operation = value
        End Set
    End Property

    <Browsable(True)> _
    <Vh.PropertyValueDisplayedAs(New String() {"3 x 3", "4 x 4"})> _
    Public Property TrailSize() As SecretTrailsTrailSizeEnumeration
        Get
            Return _trailSize
        End Get
        Set(ByVal value As SecretTrailsTrailSizeEnumeration)
            _trailSize = value
        End Set
    End Property


    ''' <summary>
    ''' The validator keeps the value within -999 to 999, the same bounds quoted in the grid comment
    ''' built in GetProperties.
    ''' </summary>
    <Browsable(True)> _
    <Vh.PropertyValidator(GetType(Vh.PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
    <Vh.PropertyValidator(GetType(Vh.PropertyValidatorMinMax), New Object() {-999, 999})> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <Editor(GetType(Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
    Public Property DecimalPlaces() As String
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As String)
            _decimalPlaces = value
        End Set
    End Property

    <Browsable(True)> _
    <Vh.PropertyValidator(GetType(Vh.PropertyValidatorMinMax), New Object() {25, 100})> _
    Public Property CellSize() As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Integer)
            _cellSize = value
        End Set
    End Property
#End Region

#Region "SetupPropertyGrid"

    ''' <summary>
    ''' Adds this set's own entries between GetInitialProperties and GetFinalProperties, so they
    ''' appear after the common entries and before the closing ones. Entries tagged
    ''' ExerciseSetGenerate are the ones that change generated data; CellSize is tagged
    ''' DocumentRefresh because it only affects layout.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As Vh.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim PE As Vh.PropertyEnumerator = Nothing
        Dim MyProp As Vh.PropertyEnumerator = Nothing

        PE = GetInitialProperties(propGrid)

        'Operation
        MyProp = propGrid.AppendProperty(PE, PropertyIdEnumeration.RadioButton, "Operation", Me, "Operation", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        MyProp.Property.Value.Look = New Vh.PropertyRadioButtonLook
        ' One row per radio option, so with two displayed values the entry is two rows tall.
        MyProp.Property.HeightMultiplier = MyProp.Property.Value.GetDisplayedValues.Length
        MyProp.Property.Comment = "Sets the operation for the secret trails."
        MyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Trail Size
        MyProp = propGrid.AppendProperty(PE, PropertyIdEnumeration.RadioButton, "Trail Size", Me, "TrailSize", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        MyProp.Property.Value.Look = New Vh.PropertyRadioButtonLook
        MyProp.Property.HeightMultiplier = MyProp.Property.Value.GetDisplayedValues.Length
        MyProp.Property.Comment = "Sets the size of the secret trails."
        MyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range High
        Dim Low As String = CInt(-999).ToString("N0", CultureInfo.CurrentCulture)
        Dim joiner As String = " to "
        Dim High As String = CInt(999).ToString("N0", CultureInfo.CurrentCulture)
        Dim Allowed As String = Low & joiner & High
        MyProp = propGrid.AppendProperty(PE, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        MyProp.Property.Comment = "Sets the high end of the value range. Valid values: " & Allowed
        MyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        MyProp = propGrid.AppendProperty(PE, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        MyProp.Property.Comment = "Sets the low end of the value range. Valid values: " & Allowed
        MyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Decimal Places
        MyProp = propGrid.AppendProperty(PE, 8001, "Decimals", Me, "DecimalPlaces", "")
        MyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        MyProp.Property.Comment = "Sets the number of decimal places."

        'Cell Size
        MyProp = propGrid.AppendProperty(PE, PropertyIdEnumeration.UpDownButton5, "Cell Size", Me, "CellSize", "")
        MyProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        MyProp.Property.Comment = "Sets the cell size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        MyProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh

        ' Must run after every append above so the closing entries land last.
        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Constructors"

    ''' <summary>
    ''' New sets default to three exercises and no answer bank; other defaults come from the field
    ''' initialisers.
    ''' </summary>
    Public Sub New()
        Me.ElementName = "Puzzles.SecretTrails"
        Me.Name = "Secret Trails"
        Me.NumberOfExercises = 3
        Me.Instructions.Text = "Find the secret trail."
        Me.HasAnswerBank = False
    End Sub
#End Region

#Region "Secret Trails "

    ''' <summary>
    ''' Order matters: new data must exist before exercises can wrap it, and exercises must exist
    ''' before their structure is built; the base call runs last, on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Used after loading, when ReadElement has already filled ValueSets; exercises are rebuilt
    ''' from those stored sets, not regenerated, and formatted before the base setup runs.
    ''' </summary>
    Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Base refresh runs first, then the exercises are reformatted and remeasured.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Builds NumberOfExercises value sets, each with random values, the chosen operation and size,
    ''' a random trail and a calculated solution. A set whose solution matches an earlier set's is
    ''' retried; after 1000 retries the duplicate is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim Number As Decimal
        Dim Iterations As Integer
        Dim DecimalMultipliers() As Decimal
        Dim RandomNumber As Random
        Dim NeededValues As Integer
        Dim Low As Integer = RangeLow
        Dim High As Integer = RangeHigh
        Dim j, i As Integer

        ' Low goes through CheckMinValue with High before any draws.
        Low = CheckMinValue(Low, High)
        ' Multipliers come back as an array indexed by GetRandomCounter100, so each value gets its
        ' own randomly chosen scaling.
        DecimalMultipliers = AcquireDecimalMultipliers(DecimalPlaces, 100)
        ' A 3 x 3 set takes 10 values and a 4 x 4 set takes 17.
        Select Case TrailSize
            Case SecretTrailsTrailSizeEnumeration.ThreeXThree
                NeededValues = 10
            Case SecretTrailsTrailSizeEnumeration.FourXFour
                NeededValues = 17
        End Select

        ' All earlier sets are dropped, so duplicate checks compare only against sets made in this
        ' run.
        ValueSets.Clear()


        DuplicateCount = 0
        RandomNumber = New Random
        For j = 0 To NumberOfExercises - 1
            Iterations = 0
            Do
                Dim ValueSet As New SecretTrailsValueSet
                For i = 0 To NeededValues - 1
                    ' Random.Next excludes its upper bound, so High + 1 makes High reachable: with
                    ' Low 1 and High 10 the draw is 1 to 10.
                    Number = CDec(RandomNumber.Next(Low, High + 1))
                    Number = Decimal.Multiply(Number, DecimalMultipliers(GetRandomCounter100()))
                    ValueSet.Values.Add(Number)
                Next
                ValueSet.Operation = Operation
                ValueSet.TrailSize = TrailSize
                If TrailSize = SecretTrailsTrailSizeEnumeration.ThreeXThree Then
                    ValueSet.AddTrail(GetTrailArray3x3)
                Else
                    ValueSet.AddTrail(GetTrailArray4x4)
                End If
                ValueSet.CalculateSolution()
                ' A set with a new solution is kept and the retry loop ends at once.
                If IsDuplicate(ValueSet) = False Then
                    ValueSets.Add(ValueSet)
                    Exit Do
                Else
                    ' Trace: attempts with Iterations 0 to 999 are thrown away when duplicated;
                    ' the attempt at Iterations 1000 is kept anyway, DuplicateCount rises, and
                    ' Iterations becomes 1001, which ends the loop, so every exercise still gets
                    ' exactly one set.
                    If Iterations = 1000 Then
                        ValueSets.Add(ValueSet)
                        DuplicateCount += 1
                    End If
                End If
                Iterations += 1
            Loop Until Iterations > 1000
        Next
        ' Turns on the duplicate notice when at least one set had to be accepted as a repeat.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Two sets count as duplicates when their Solution values are equal; the values and trails
    ''' themselves are not compared. Only sets already in ValueSets are checked.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SecretTrailsValueSet) As Boolean
        Dim i As Integer
        For i = 0 To ValueSets.Count - 1
            If ValueSets(i).Solution = valueSet.Solution Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Picks one of the fixed integer sequences by a random case and returns it for AddTrail. In
    ''' every sequence here the last two entries are 8 and 11; cases 0–7 start at 0, cases 8–15 at 6
    ''' and cases 16–31 at 3.
    ''' </summary>
    Private Shared Function GetTrailArray3x3() As Integer()
        Select Case GetRandomInteger(0, 32)
            Case 0
                Return New Integer() {0, 3, 6, 7, 8, 11}
            Case 1
                Return New Integer() {0, 1, 2, 5, 8, 11}
            Case 2
                Return New Integer() {0, 1, 4, 5, 8, 11}
            Case 3
                Return New Integer() {0, 3, 4, 7, 8, 11}
            Case 4
                Return New Integer() {0, 1, 2, 5, 4, 7, 8, 11}
            Case 5
                Return New Integer() {0, 3, 4, 1, 2, 5, 8, 11}
            Case 6
                Return New Integer() {0, 3, 4, 5, 8, 11}
            Case 7
                Return New Integer() {0, 1, 4, 7, 8, 11}
            Case 8
                Return New Integer() {6, 3, 4, 5, 8, 11}
            Case 9
                Return New Integer() {6, 7, 4, 5, 8, 11}
            Case 10
                Return New Integer() {6, 3, 4, 7, 8, 11}
            Case 11
                Return New Integer() {6, 7, 8, 11}
            Case 12
                Return New Integer() {6, 3, 0, 1, 2, 5, 8, 11}
            Case 13
                Return New Integer() {6, 3, 0, 1, 4, 7, 8, 11}
            Case 14
                Return New Integer() {6, 3, 4, 1, 2, 5, 8, 11}
            Case 15
                Return New Integer() {6, 3, 0, 1, 4, 5, 8, 11}
            Case 16
                Return New Integer() {3, 0, 1, 2, 5, 8, 11}
            Case 17
                Return New Integer() {3, 4, 7, 8, 11}
            Case 18
                Return New Integer() {3, 6, 7, 8, 11}
            Case 19
                Return New Integer() {3, 4, 5, 8, 11}
            Case 20
                Return New Integer() {3, 4, 1, 2, 5, 8, 11}
            Case 21
                Return New Integer() {3, 6, 7, 4, 5, 8, 11}
            Case 22
                Return New Integer() {3, 0, 1, 4, 7, 8, 11}
            Case 23
                Return New Integer() {3, 6, 7, 4, 5, 8, 11}
            Case 24
                Return New Integer() {3, 0, 1, 2, 5, 8, 11}
            Case 25
                Return New Integer() {3, 4, 7, 8, 11}
            Case 26
                Return New Integer() {3, 6, 7, 8, 11}
            Case 27
                Return New Integer() {3, 4, 5, 8, 11}
            Case 28
                Return New Integer() {3, 4, 1, 2, 5, 8, 11}
            Case 29
                Return New Integer() {3, 6, 7, 4, 5, 8, 11}
            Case 30
                Return New Integer() {3, 0, 1, 4, 7, 8, 11}
            Case 31
                Return New Integer() {3, 6, 7, 4, 5, 8, 11}
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Same scheme as the 3 x 3 picker with its own table. Every sequence ends with 15 and 19;
    ''' cases 0–7 start at 8, cases 8–15 at 0, cases 16–23 at 4 and cases 24–31 at 12.
    ''' </summary>
    Private Shared Function GetTrailArray4x4() As Integer()
        Select Case GetRandomInteger(0, 32)
            Case 0
                Return New Integer() {8, 4, 5, 6, 2, 3, 7, 11, 15, 19}
            Case 1
                Return New Integer() {8, 12, 13, 9, 5, 6, 10, 14, 15, 19}
            Case 2
                Return New Integer() {8, 9, 13, 14, 10, 11, 15, 19}
            Case 3
                Return New Integer() {8, 4, 5, 9, 13, 14, 10, 11, 15, 19}
            Case 4
                Return New Integer() {8, 4, 0, 1, 2, 3, 7, 11, 15, 19}
            Case 5
                Return New Integer() {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
            Case 6
                Return New Integer() {8, 12, 13, 14, 10, 6, 7, 11, 15, 19}
            Case 7
                Return New Integer() {8, 4, 5, 6, 10, 9, 13, 14, 15, 19}
            Case 8
                Return New Integer() {0, 4, 5, 9, 10, 14, 15, 19}
            Case 9
                Return New Integer() {0, 1, 2, 6, 10, 14, 15, 19}
            Case 10
                Return New Integer() {0, 4, 8, 12, 13, 9, 10, 11, 15, 19}
            Case 11
                Return New Integer() {0, 4, 8, 12, 13, 14, 15, 19}
            Case 12
                Return New Integer() {0, 1, 2, 3, 7, 6, 10, 14, 15, 19}
            Case 13
                Return New Integer() {0, 4, 8, 9, 5, 6, 10, 14, 15, 19}
            Case 14
                Return New Integer() {0, 1, 5, 9, 10, 11, 15, 19}
            Case 15
                Return New Integer() {0, 1, 2, 6, 10, 14, 15, 19}
            Case 16
                Return New Integer() {4, 5, 6, 10, 9, 13, 14, 15, 19}
            Case 17
                Return New Integer() {4, 0, 1, 5, 9, 10, 11, 15, 19}
            Case 18
                Return New Integer() {4, 8, 9, 10, 14, 15, 19}
            Case 19
                Return New Integer() {4, 5, 6, 10, 14, 15, 19}
            Case 20
                Return New Integer() {4, 8, 12, 13, 14, 10, 11, 15, 19}
            Case 21
                Return New Integer() {4, 5, 6, 2, 3, 7, 11, 15, 19}
            Case 22
                Return New Integer() {4, 8, 9, 5, 6, 10, 11, 15, 19}
            Case 23
                Return New Integer() {4, 0, 1, 5, 9, 13, 14, 10, 11, 15, 19}
            Case 24
                Return New Integer() {12, 13, 9, 5, 6, 7, 11, 15, 19}
            Case 25
                Return New Integer() {12, 8, 4, 5, 1, 2, 6, 7, 11, 15, 19}
            Case 26
                Return New Integer() {12, 8, 9, 10, 11, 15, 19}
            Case 27
                Return New Integer() {12, 13, 9, 10, 14, 15, 19}
            Case 28
                Return New Integer() {12, 8, 9, 10, 6, 7, 11, 15, 19}
            Case 29
                Return New Integer() {12, 8, 4, 5, 9, 10, 14, 15, 19}
            Case 30
                Return New Integer() {12, 13, 14, 10, 6, 2, 3, 7, 11, 15, 19}
            Case 31
                Return New Integer() {12, 8, 4, 5, 6, 7, 11, 15, 19}
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Replaces all items with one exercise per value set, setting ExerciseIndex to the set's
    ''' position so edits can find the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim Exercise As SecretTrailsExercise = New SecretTrailsExercise(ValueSets(i))
            Exercise.ExerciseIndex = i
            Me.Items.Add(Exercise)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's structure; needs CreateExercises to have run so Items holds the
    ''' current exercises.
    ''' </summary>
    Public Sub CreateStructure()
        Dim Exercise As Exercise
        For Each Exercise In Me.Items
            Exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the current appearance, numbering style and cell size to every exercise. The typed
    ''' loop variable casts each item, so Items must hold only trail exercises, as CreateExercises
    ''' guarantees.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim Exercise As SecretTrailsExercise
        For Each Exercise In Me.Items
            Exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
            Exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Dimensions are worked out in a second pass, after every exercise has received its font,
        ' colours, cell size and number.
        For Each Exercise In Me.Items
            Exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Scrambles the values.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim OldValueSets As TCollection(Of SecretTrailsValueSet)
        Dim OldExercises As ItemCollection
        Dim ScrambledPosition As TCollection(Of Integer)
        Dim Index As Integer
        Dim ValueSet As SecretTrailsValueSet
        Dim Exercise As Exercise
        OldValueSets = New TCollection(Of SecretTrailsValueSet)
        OldExercises = New ItemCollection
        ' Position Index of the new order takes the entry that was at ScrambledPosition(Index).
        ScrambledPosition = GetScrambledIntegers(ValueSets.Count)
        For Index = 0 To ValueSets.Count - 1
            ' Clones are taken before either collection is cleared, so the clear below cannot
            ' disturb the copies.
            OldValueSets.Add(CType(ValueSets.Item(ScrambledPosition(Index)).Clone, SecretTrailsValueSet))
            OldExercises.Add(CType((Me.Items.Item(ScrambledPosition(Index)).Clone), Exercise))
        Next Index
        ' Both collections are emptied and refilled from the copies in the new order.
        ValueSets.Clear()
        Me.Items.Clear()
        For Each ValueSet In OldValueSets
            ValueSets.Add(CType(ValueSet.Clone, SecretTrailsValueSet))
        Next
        For Each Exercise In OldExercises
            Me.Items.Add(CType(Exercise.Clone, Exercise))
        Next
    End Sub

    ''' <summary>
    ''' Writes a secret trails element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        Dim ValueSet As SecretTrailsValueSet

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ValueSet In Me.ValueSets
            writer = ValueSet.WriteXml(writer)
        Next
        ' The first end closes ValueSets and the second closes the outer element; the order must
        ' match the two starts above.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes an options node.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' This reads an xml element into the secret trails document.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim ValueSetsIterator As XPathNodeIterator
        Dim ColumnIterator As XPathNodeIterator

        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ValueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' The descendant query starts before its first match, so MoveNext is needed before
            ' Current refers to the ValueSets element.
            ValueSetsIterator.MoveNext()
            ValueSetsIterator = ValueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
            If ValueSetsIterator.Count > 0 Then
                While ValueSetsIterator.MoveNext
                    Dim ValueSet As New SecretTrailsValueSet
                    ' Each value set reads from the element children of its own node, not from the
                    ' node itself.
                    ColumnIterator = ValueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                    ValueSet.ReadXml(ColumnIterator)
                    ' Loaded sets are appended in file order, which keeps exercise indexes the
                    ' same as when saved.
                    ValueSets.Add(ValueSet)
                End While
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads back what WriteOptions wrote: the General properties, then the base options; a null
    ''' iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Allows a secret trails exercise to be edited.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing = False Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim Exercise As SecretTrailsExercise = CType(item, SecretTrailsExercise)
                If Exercise.Edit() = True Then
                    AnswerBank.ChangeAnswerBank(Exercise.ExerciseIndex, Exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Clones a secret trails.
    ''' </summary>
    ''' <returns>A cloned secret trails.</returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the value set collection is replaced with
        ' its own clone to keep the copy's generated data separate from this one.
        Dim NewSecretTrails As SecretTrails = CType(MemberwiseClone(), SecretTrails)
        NewSecretTrails._valueSets = CType(ValueSets.Clone, TCollection(Of SecretTrailsValueSet))
        ' The partial copy is then passed to the Clone overload that takes the object, and its
        ' result is returned.
        NewSecretTrails = CType(Clone(NewSecretTrails), SecretTrails)
        Return NewSecretTrails
    End Function

#End Region

End Class
End Namespace
