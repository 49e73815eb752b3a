' Builds a set of time-passage exercises, each pairing a random starting time with a randomly
' drawn second hour and minutes, and a future, past or mixed task. ExerciseSetGenerate runs the
' full pipeline in order: random value sets, their solutions, a clock face for each value set, one
' TimePassagesExercise per value set, then the exercises' graphics. After loading, SetupAfterOpen
' repeats every step except data generation and face selection. ExerciseSetUpdate only recomputes
' solutions and faces. Value sets and exercises are kept in matching order, which Shuffle,
' CreateExercises and EditItem rely on through the shared index.
Option Explicit On
Option Strict On

Imports System
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Properties

Public Class TimePassages
    Inherits ExerciseSet

#Region "Declarations and Properties"

    ''' <summary>
    ''' One generator shared by the time draws and the clock-face draws; GenerateNewData uses a
    ''' separate local Random only for the Mixed task choice.
    ''' </summary>
    Private MyRandom As New Random

    ''' <summary>
    ''' Holds one entry per exercise, in the same order as Items.
    ''' </summary>
    Private _valueSets As New TCollection(Of TimePassagesValueSet)
    ''' <summary>Value sets of the exercise.</summary>
    Public ReadOnly Property ValueSets() As TCollection(Of TimePassagesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _task As TimePassagesTaskEnumeration = TimePassagesTaskEnumeration.TimeFuture
    ''' <summary>Direction of the time change, time future or past.</summary>
    <PropertyValueDisplayedAs("What time will it be?", "What time was it?", "Mixed"), System.ComponentModel.Browsable(True)> _
    Public Property Task() As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As TimePassagesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 to 6. GetNextTime passes both bounds to Random.Next, whose upper bound is
    ''' exclusive, so the defaults yield hour values 1 to 5.
    ''' </summary>
    Private _rangeHigh As Integer = 6
    ''' <summary>High end of the step value range.</summary>
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 23)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    ''' <summary>Low end of the step value range.</summary>
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 23)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _increments As TimePassagesIncrementEnumeration = TimePassagesIncrementEnumeration.Minute1
    ''' <summary>Increments of the clocks.</summary>
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes")> _
    Public Property Increments() As TimePassagesIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As TimePassagesIncrementEnumeration)
            _increments = value
        End Set
    End Property

    ''' <summary>
    ''' Treated as a bit set by SelectedClockFaceArray, so several faces can be selected at once.
    ''' </summary>
    Private _clockFace As TimePassagesClockFaceEnumerations = TimePassagesClockFaceEnumerations.Standard
    ''' <summary>Style code of the time clock face.</summary>
    <PropertyValueDisplayedAs("Standard", "Minimal", "Roman Numeral", "No Minute Ticks"), System.ComponentModel.Browsable(True)> _
    Public Property ClockFace() As TimePassagesClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal value As TimePassagesClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 140, inside the 50 to 400 range the grid validator enforces.
    ''' </summary>
    Private _clockDiameter As Integer = 140
    ''' <summary>Diameter of all clocks in the exercise set.</summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400), System.ComponentModel.Browsable(True)> _
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal value As Integer)
            _clockDiameter = value
        End Set
    End Property

    ''' <summary>Adds the exercise set properties to the property grid.</summary>
    ''' <param name="propGrid">The property grid.</param>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim rootEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        rootEnum = GetInitialProperties(propGrid)

        ' Task, both range bounds and Increments carry the ExerciseSetGenerate tag. Clock Face
        ' carries ExerciseSetUpdate, whose override here only recomputes solutions and reassigns
        ' faces without drawing new times.
        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the row by the number of displayed choices so that every radio option fits.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the task for the exercises."

        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.General, "Hours Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Value range: 0 - 23"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.General, "Hours Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Value range: 0 - 23"
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.RadioButton, "Increments", Me, "Increments", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the increments for the generated time."

        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.CheckBox, "Clock Face", Me, "ClockFace", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."

        ' Tagged DocumentRefresh; RefreshStructure hands this diameter to each exercise through
        ' SetClockDiameter.
        propEnum = propGrid.AppendProperty(rootEnum, PropertyIdEnumeration.UpDownButton5, "Clock Diameter", Me, "ClockDiameter", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        propEnum.Property.Comment = "Sets the diameter of the clock in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Constructors"

    Public Sub New()
        ElementName = "TimePassages"
        Name = "Time Passages"
        Instructions.Text = "Draw the clock hands to show the passage of time."
        HasAnswerBank = False
    End Sub

#End Region

#Region "Public"

    ''' <summary>Generates all data, solutions and structure for a new exercise set.</summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions need the value sets, faces are stored on the value sets,
        ' exercises wrap the value sets, and the structure needs the exercises. The base call runs
        ' last.
        GenerateNewData()
        SetSolutions()
        SetOptions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>Reconstitutes the object to the state before it was saved.</summary>
    ''' <param name="width">The width of the exercise set.</param>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Skips GenerateNewData and SetOptions, so the value sets read from the file are kept as
        ' read. RefreshStructure then styles and sizes the rebuilt exercises before the base setup
        ' runs.
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>Updates the exercise set.</summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Keeps the current times but recomputes every solution and draws a new random clock face
        ' for each value set.
        SetSolutions()
        SetOptions()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>Refreshes the object.</summary>
    Public Overrides Sub Refresh()
        ' The base refresh runs first; then each exercise is resized and restyled with the current
        ' appearance.
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>Generates new value set data.</summary>
    Public Overrides Sub GenerateNewData()
        Dim rangeLocal As Integer = RangeLow
        Dim rangeHighLocal As Integer = RangeHigh
        Dim currentHour As Integer
        Dim currentMinutes As Integer
        Dim duplicate As Boolean
        Dim attempts As Integer
        Dim randomNumber As Random
        Dim taskLocal As TimePassagesTaskEnumeration
        Dim nextHour As Integer
        Dim nextMinutes As Integer

        ' The low bound passes through CheckMinValue against the high bound before any hour is
        ' drawn.
        rangeLocal = CheckMinValue(rangeLocal, rangeHighLocal)
        ValueSets.Clear()

        ' ValueSets and the duplicate count restart from empty each time new data is generated.
        DuplicateCount = 0
        randomNumber = New Random()

        ' Produces exactly NumberOfExercises value sets, since every run of the Do loop ends by
        ' adding one.
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As TimePassagesValueSet

            attempts = 0
            ' Draws candidates until one differs from every earlier value set in at least one of
            ' five fields: both times and the task.
            Do
                GetCurrentTime(currentMinutes, currentHour)
                GetNextTime(nextMinutes, nextHour, rangeLocal, rangeHighLocal)

                If Task = TimePassagesTaskEnumeration.Mixed Then
                    ' Mixed picks task value 0 or 1 at random for each candidate.
                    taskLocal = CType(randomNumber.Next(2), TimePassagesTaskEnumeration)
                Else
                    taskLocal = Task
                End If

                ' For the first exercise this loop does not run and duplicate stays False. For
                ' later exercises it is set on every pass, so it never carries over from a
                ' previous exercise.
                For j As Integer = 0 To i - 1
                    If currentMinutes = ValueSets(j).CurrentMinutes And currentHour = ValueSets(j).CurrentHours And _
                        nextMinutes = ValueSets(j).NextMinutes And nextHour = ValueSets(j).NextHours And _
                        taskLocal = ValueSets(j).Task Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If Not duplicate Then
                    valueSet = New TimePassagesValueSet()
                    valueSet.CurrentMinutes = currentMinutes
                    valueSet.CurrentHours = currentHour
                    valueSet.NextMinutes = nextMinutes
                    valueSet.NextHours = nextHour
                    valueSet.Task = taskLocal
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' Stops after attempts 0 through 1000, that is 1001 candidates, and keeps the
                    ' last one even though it repeats an earlier set, counting it in
                    ' DuplicateCount.
                    If attempts = 1000 Then
                        valueSet = New TimePassagesValueSet()
                        valueSet.CurrentMinutes = currentMinutes
                        valueSet.CurrentHours = currentHour
                        valueSet.NextMinutes = nextMinutes
                        valueSet.NextHours = nextHour
                        valueSet.Task = taskLocal
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                        Exit Do
                    End If
                End If

                attempts += 1
            Loop

        Next

        ' ShowDuplicates is only switched on here, never off.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>Assigns the current time (AM or PM).</summary>
    ''' <param name="currentMinutes">Current number of minutes.</param>
    ''' <param name="currentHour">Current hour.</param>
    Private Sub GetCurrentTime(ByRef currentMinutes As Integer, ByRef currentHour As Integer)
        ' Minutes are a random multiple of the chosen increment: Minutes15 gives Next(4) * 15, one
        ' of 0, 15, 30 or 45, while Minutes60 always gives 0.
        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                currentMinutes = MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                currentMinutes = MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                currentMinutes = MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                currentMinutes = MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                currentMinutes = MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                currentMinutes = 0
        End Select

        ' Random.Next excludes its upper bound, so the hour is 1 to 12.
        currentHour = MyRandom.Next(1, 13)
    End Sub

    ''' <summary>Assigns the future time (AM or PM).</summary>
    ''' <param name="nextMinutes">Calculated number of minutes.</param>
    ''' <param name="nextHour">Calculated next hour.</param>
    ''' <param name="rangeLow">Lower bound of the allowed range.</param>
    ''' <param name="rangeHigh">Upper bound of the allowed range.</param>
    Private Sub GetNextTime(ByRef nextMinutes As Integer, ByRef nextHour As Integer, ByVal rangeLow As Integer, ByVal rangeHigh As Integer)
        Select Case Increments
            Case TimePassagesIncrementEnumeration.Minute1
                nextMinutes = MyRandom.Next(60)
            Case TimePassagesIncrementEnumeration.Minutes5
                nextMinutes = MyRandom.Next(12) * 5
            Case TimePassagesIncrementEnumeration.Minutes10
                nextMinutes = MyRandom.Next(6) * 10
            Case TimePassagesIncrementEnumeration.Minutes15
                nextMinutes = MyRandom.Next(4) * 15
            Case TimePassagesIncrementEnumeration.Minutes30
                nextMinutes = MyRandom.Next(2) * 30
            Case TimePassagesIncrementEnumeration.Minutes60
                nextMinutes = 0
        End Select

        ' Random.Next(rangeLow, rangeHigh) never returns rangeHigh itself. It returns rangeLow
        ' when both bounds are equal and throws ArgumentOutOfRangeException when rangeLow exceeds
        ' rangeHigh.
        nextHour = MyRandom.Next(rangeLow, rangeHigh)
    End Sub

    ''' <summary>
    ''' Must run after the value sets are filled or loaded, since each value set computes its
    ''' solution from its own stored fields.
    ''' </summary>
    Private Sub SetSolutions()
        For Each item As TimePassagesValueSet In ValueSets
            item.CalculateSolution()
        Next
    End Sub

    Private Sub SetOptions()
        Dim rndNum As Integer
        Dim vsGet As Integer
        Dim ary As New ArrayList()

        ary = SelectedClockFaceArray()

        For Each item As TimePassagesValueSet In ValueSets
            ' Each value set gets one face code drawn uniformly from the selected list, so faces
            ' vary between exercises when more than one is selected.
            rndNum = MyRandom.Next(ary.Count)
            vsGet = CInt(ary(rndNum))
            item.ClockFace = vsGet
        Next
    End Sub

    ''' <summary>Creates the empty exercises.</summary>
    Public Sub CreateExercises()
        ' Rebuilds Items from scratch. ExerciseIndex records the position so that EditItem can
        ' update the matching answer-bank entry.
        Me.Items.Clear()

        For vsIndex As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New TimePassagesExercise(ValueSets(vsIndex))
            exercise.ExerciseIndex = vsIndex
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>Generates the structure of the exercises (graphics).</summary>
    Public Sub CreateStructure()
        For Each item As Exercise In Me.Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>Refreshes the structure of the exercises (graphics).</summary>
    Public Sub RefreshStructure()
        ' Each item is cast to TimePassagesExercise, which holds because CreateExercises fills
        ' Items only with that type. Dimensions are calculated last, after the diameter, format
        ' and numbering have been applied.
        For Each item As TimePassagesExercise In Me.Items
            item.SetClockDiameter(ClockDiameter)
            item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            item.CalculateDimensions()
        Next
    End Sub

    ''' <summary>Builds the array of selected clock faces to randomize from.</summary>
    Private Function SelectedClockFaceArray() As ArrayList
        ' Each bit of ClockFace adds one face code: bit value 1 adds 0, 2 adds 1, 4 adds 2 and 8
        ' adds 3. ClockFace 5, for example, gives the list 0, 2. Each Case list holds the values 1
        ' to 15 that have that bit set.
        Dim ary As New ArrayList()

        Select Case CInt(ClockFace)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                ary.Add(0)
        End Select

        Select Case CInt(ClockFace)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                ary.Add(1)
        End Select

        Select Case CInt(ClockFace)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                ary.Add(2)
        End Select

        Select Case CInt(ClockFace)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                ary.Add(3)
        End Select

        ' With no bit set, or with a value outside 1 to 15, code 0 alone is used; the grid note
        ' says the activity then falls back to the standard face.
        If ary.Count = 0 Then
            ary.Add(0)
        End If

        Return ary
    End Function

    ''' <summary>Shuffles the indexes of the exercises and value sets.</summary>
    Public Overrides Sub Shuffle()
        Dim tmpVSCol As New TCollection(Of TimePassagesValueSet)
        Dim tmpExCol As New ItemCollection
        ' Both collections are rebuilt from the same index list from GetScrambledIntegers, so each
        ' exercise stays paired with its value set. This relies on Items and ValueSets having the
        ' same count.
        Dim rndCol As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            tmpVSCol.Add(ValueSets(rndCol(i)))
            tmpExCol.Add(CType(Me.Items(rndCol(i)), Exercise))
        Next

        ' Clearing waits until both temporary copies are complete, because those copies read from
        ' the originals.
        ValueSets.Clear()
        Me.Items.Clear()

        For Each vs As TimePassagesValueSet In tmpVSCol
            ValueSets.Add(vs)
        Next
        For Each ex As Exercise In tmpExCol
            Me.Items.Add(ex)
        Next
    End Sub

    ''' <summary>Saves the object data to XML.</summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Writes the general properties, then the base data, then a ValueSets element holding one
        ' child per value set, which ReadElement finds by that name and namespace.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each item As TimePassagesValueSet In Me.ValueSets
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>Writes exercise set information that the student does not need to see.</summary>
    ''' <param name="writer">The XML writer.</param>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Writes the same general properties inside an Options element, followed by the base
        ' options.
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>Reads the object data from XML.</summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Finds the first ValueSets element below the current node and steps through its child
            ' elements, appending one new value set for each child.
            Dim iterator2 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            iterator2.MoveNext()
            iterator2 = iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            Dim iterator3 As System.Xml.XPath.XPathNodeIterator

            If iterator2.Count > 0 Then
                Do While iterator2.MoveNext
                    Dim item As New TimePassagesValueSet()
                    iterator3 = iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    item.ReadXml(iterator3)
                    ValueSets.Add(item)
                Loop
            End If
        End If
    End Sub

    ''' <summary>Reads exercise set the student does not see.</summary>
    ''' <param name="iterator">The XPath node iterator.</param>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>Editing of the exercise (teacher point-of-view).</summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Only exercise items are edited. After a confirmed edit, the answer-bank entry at the
        ' exercise's index is replaced with its new formatted solution; every other case falls
        ' through and returns False, the Boolean default.
        If item IsNot Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim exercise As TimePassagesExercise = CType(item, TimePassagesExercise)
            Dim dr As Boolean = exercise.Edit()

            If dr = True Then
                'update the answerbank
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave both sets sharing one ValueSets collection, so the copy gets
        ' a cloned collection before the single-argument Clone overload completes it.
        Dim clonedExerciseSet As TimePassages = CType(MyBase.MemberwiseClone(), TimePassages)

        clonedExerciseSet._valueSets = CType(ValueSets.Clone(), TCollection(Of TimePassagesValueSet))

        clonedExerciseSet = CType(Clone(clonedExerciseSet), TimePassages)

        Return clonedExerciseSet
    End Function

#End Region

End Class
