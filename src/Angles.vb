' Builds a worksheet exercise set of angles to classify and measure. GenerateNewData fills
' ValueSets with random base and sweep pairs. SetSolutions stamps the current Task on each pair
' and computes its answer. CreateExercises wraps each value set in an AnglesExercise whose
' ExerciseIndex is its position, and CreateStructure and RefreshStructure lay the exercises out
' with the shared appearance and angle size. ValueSets and Items stay matched by position, which
' Shuffle keeps by moving both with one permutation, and the grid properties and value sets are
' written to XML and read back.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Structures
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.DocData

Public Class Angles
    Inherits ExerciseSet

#Region " Class Variables "
    ''' <summary>
    ''' One entry per exercise; the value set at position j feeds the exercise at position j in
    ''' Items.
    ''' </summary>
    Private _valueSets As New TCollection(Of AnglesValueSet)
    Private _task As AnglesTaskEnumeration = AnglesTaskEnumeration.ClassifyAndMeasure
    Private _angleType As AnglesEnumeration = AnglesEnumeration.InsideAndOutside
    Private _increments As AnglesIncrementEnumeration = AnglesIncrementEnumeration.Degrees5
    ''' <summary>
    ''' Edge length of the drawing area in hundredths of an inch, passed to every exercise in
    ''' RefreshStructure.
    ''' </summary>
    Private _angleSize As Int32 = 160

#End Region

#Region " Common Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of AnglesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <PropertyValueDisplayedAs(New String() {"Classify", "Measure", "Classify and Measure"}), Browsable(True)> _
   Public Property Task() As AnglesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As AnglesTaskEnumeration)
            _task = Value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"Inside", "Outside", "Inside and Outside"}), Browsable(True)> _
    Public Property AngleType() As AnglesEnumeration
        Get
            Return _angleType
        End Get
        Set(ByVal Value As AnglesEnumeration)
            _angleType = Value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"1 Degree", "5 Degrees", "10 Degrees", "15 Degrees"}), Browsable(True)> _
    Public Property Increments() As AnglesIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal Value As AnglesIncrementEnumeration)
            _increments = Value
        End Set
    End Property

    ''' <summary>
    ''' The 50 to 500 limit is declared for the property grid's validator; the setter itself stores
    ''' whatever it is given.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {50, 500})> _
    Public Property AngleSize() As Int32
        Get
            Return _angleSize
        End Get
        Set(ByVal Value As Int32)
            _angleSize = Value
        End Set
    End Property
#End Region

#Region " Common Methods "
    ''' <summary>
    ''' Adds this set's options between the shared initial and final grid properties; each row binds
    ''' to a property of this object by its name string, so renaming a property means changing its
    ''' row too.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim props As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        props = GetInitialProperties(propGrid)

        ' Answer Lines only needs a refresh, since RefreshStructure calls SetAnswerLines, which
        ' reads AnswerLine again.
        prop = propGrid.AppendProperty(props, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook()
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        prop = propGrid.AppendProperty(props, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook()
        ' Each radio row is as tall as its option count, so the three Task labels give a
        ' multiplier of 3.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        ' A Task change only alters answers, matching ExerciseSetUpdate here, which recomputes
        ' solutions without drawing new angles.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the specific task for this activity."

        prop = propGrid.AppendProperty(props, PropertyIdEnumeration.RadioButton, "Angle Type", Me, "AngleType", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        ' Angle type and increments decide the ranges sweeps are drawn from, so a change to either
        ' is tagged for full regeneration.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the angle type."

        prop = propGrid.AppendProperty(props, PropertyIdEnumeration.RadioButton, "Increments", Me, "Increments", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook()
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the increment parameters for the generated angle degrees."

        prop = propGrid.AppendProperty(props, PropertyIdEnumeration.UpDownButton5, "Angle Size", Me, "AngleSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Sets the size of the space in which the angle is drawn in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructors "
    ''' <summary>
    ''' Defaults match the field initialisers: classify and measure, with answers collected in an
    ''' answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "Angles"
        Name = "Angles"
        Instructions.Text = "Classify and measure the angles."
        HasAnswerBank = True
    End Sub
#End Region

#Region " Main Methods "
    ''' <summary>
    ''' Order matters: solutions need the new value sets, exercises wrap those value sets, and
    ''' layout is built from the exercises before the base class finishes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Value sets have already been read from the file, so only the exercises and their layout are
    ''' rebuilt before formatting is applied.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Int32)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then fonts, angle size and answer lines are reapplied to every
    ''' exercise.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises pairs, each a base of 0, 90, 180 or 270 and a sweep
    ''' sized by AngleType and Increments. Random.Next excludes its upper bound, so Inside with
    ''' 5-degree steps multiplies 1 to 34 by 5... rather 1 to 35 by 5, giving 5 to 175 degrees,
    ''' never 0 or 180.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim rand As New Random
        Dim angleSweep As Int32
        Dim angleBase As Int32
        Dim duplicate As Boolean
        Dim counter As Int32

        ' Starting from an empty list keeps index i equal to the position of the exercise being
        ' generated.
        ValueSets.Clear()
        DuplicateCount = 0

        For i As Int32 = 0 To NumberOfExercises - 1
            counter = 0

            'do not use any number values that equal an existing exercise
            '   look for it in the current list
            '   if found try the next random number
            Do
                'ok why the setup below
                '   being a circle the angle 360 = 0
                '   to make it easier, I decided to
                '   setup the possible angle sweep
                '   by it's increment
                Select Case AngleType
                    Case AnglesEnumeration.Inside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                angleSweep = rand.Next(1, 180)

                            Case AnglesIncrementEnumeration.Degrees5
                                angleSweep = rand.Next(1, 36) * 5

                            Case AnglesIncrementEnumeration.Degrees10
                                angleSweep = rand.Next(1, 18) * 10

                            Case AnglesIncrementEnumeration.Degrees15
                                angleSweep = rand.Next(1, 12) * 15

                            Case Else
                                angleSweep = rand.Next(1, 180)

                        End Select

                    ' Outside sweeps are reflex: 1-degree steps give 181 to 359, 37 to 71 times 5
                    ' gives 185 to 355, and the 10 and 15 steps give 190 to 350 and 195 to 345.
                    Case AnglesEnumeration.Outside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                angleSweep = rand.Next(181, 360)

                            Case AnglesIncrementEnumeration.Degrees5
                                angleSweep = rand.Next(37, 72) * 5

                            Case AnglesIncrementEnumeration.Degrees10
                                angleSweep = rand.Next(19, 36) * 10

                            Case AnglesIncrementEnumeration.Degrees15
                                angleSweep = rand.Next(13, 24) * 15

                            Case Else
                                angleSweep = rand.Next(181, 360)

                        End Select

                    ' Both kinds mixed: 1 to 359 degrees, or step multiples up to 355, 350 or 345,
                    ' never 0 or 360.
                    Case AnglesEnumeration.InsideAndOutside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                angleSweep = rand.Next(1, 360)

                            Case AnglesIncrementEnumeration.Degrees5
                                angleSweep = rand.Next(1, 72) * 5

                            Case AnglesIncrementEnumeration.Degrees10
                                angleSweep = rand.Next(1, 36) * 10

                            Case AnglesIncrementEnumeration.Degrees15
                                angleSweep = rand.Next(1, 24) * 15

                            Case Else
                                angleSweep = rand.Next(1, 360)

                        End Select

                End Select
                ' rand.Next(4) returns 0 to 3, so one of the four quarter-turn bases is always
                ' chosen.
                Select Case rand.Next(4)
                    Case 0
                        angleBase = 0
                    Case 1
                        angleBase = 90
                    Case 2
                        angleBase = 180
                    Case 3
                        angleBase = 270
                End Select

                ' A pair counts as a duplicate only when both base and sweep match an earlier set;
                ' for i = 0 the loop body never runs and duplicate keeps its initial False.
                For j As Int32 = 0 To i - 1
                    If angleBase = ValueSets(j).AngleBase And angleSweep = ValueSets(j).AngleSweep Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If Not duplicate Then
                    Dim c As New AnglesValueSet
                    c.AngleBase = angleBase
                    c.AngleSweep = angleSweep
                    ValueSets.Add(c)
                    Exit Do
                Else
                    'Exit in case of bad math theory
                    '   no unique values found after 1000 trys
                    If counter = 1000 Then
                        ' On the try where counter is 1000 the duplicate pair is kept anyway and
                        ' counted; counter then passes 1000 and the loop ends, so each exercise
                        ' gets exactly one value set.
                        Dim c As New AnglesValueSet
                        c.AngleBase = angleBase
                        c.AngleSweep = angleSweep
                        ValueSets.Add(c)
                        DuplicateCount += 1
                    End If
                End If
                counter += 1
            Loop Until counter > 1000
        Next

        ' The flag is raised only when a fallback pair was added; a run with no duplicates leaves
        ' it as it was.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Copies the set-level Task onto every value set before each computes its answer, so a Task
    ''' change takes effect only through this method.
    ''' </summary>
    Private Sub SetSolutions()
        For Each c As AnglesValueSet In ValueSets
            c.Task = Task
            c.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Discards existing exercises and makes one per value set; ExerciseIndex records the position,
    ''' which EditItem uses to find the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Dim i As AnglesExercise

        'begin creating the new exercises with the ValueSets
        Items.Clear()

        For j As Int32 = 0 To ValueSets.Count - 1
            i = New AnglesExercise(ValueSets(j))
            i.ExerciseIndex = j
            Items.Add(i)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim item As Exercise

        For Each item In Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies current fonts, colours and angle size to every exercise and re-measures it without
    ''' recomputing positions. Items are cast to AnglesExercise, so each item must be one.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each i As AnglesExercise In Items

            'refresh maps text content to the exercise structure
            i.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _angleSize)
            i.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            'we don't need to recalculate positions
            i.CalculateDimensions()
        Next
        SetAnswerLines()
    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest answer label starting from 0, the second gives every
    ''' exercise that width so the answer lines line up; with no items nothing is set.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim width As Int32
        Dim w As Int32
        Dim tempItem As Exercise
        Dim mAnswerLine As Boolean = AnswerLine

        For Each tempItem In Items
            'measure longest exercise answer index
            w = tempItem.AcquireAnswerLabelWidth
            If w > width Then width = w
        Next
        'we need the same length for the answer lines of the two lists
        '   so every answer line should be set to the longest width
        For Each tempItem In Items
            tempItem.AnswerLineWidth = width
            tempItem.SetAnswerLineVisibility(mAnswerLine)
        Next
    End Sub

    ''' <summary>
    ''' One scrambled index list drives both collections, so a value set and its exercise move
    ''' together; with scrambled 2, 0, 1 the third pair becomes the first. The copies are cloned
    ''' again when put back.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As TCollection(Of Int32)
        Dim htArray As New TCollection(Of AnglesValueSet)
        Dim itemArray As New ItemCollection

        scrambled = Utilities.GetScrambledIntegers(ValueSets.Count)
        For k As Int32 = 0 To ValueSets.Count - 1
            htArray.Add(ValueSets(scrambled(k)).Clone)
            itemArray.Add(DirectCast(Items(scrambled(k)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Items.Clear()

        For Each ht As AnglesValueSet In htArray
            ValueSets.Add(ht.Clone)
        Next
        For Each ei As Exercise In itemArray
            Items.Add(DirectCast(ei.Clone, Exercise))
        Next
    End Sub

    ''' <summary>
    ''' Writes an Angles element holding the General properties, then the base content, then a
    ''' ValueSets element with one child per value set; ReadElement reads this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'write properties with original values
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ht As AnglesValueSet In ValueSets
            writer = ht.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings inside an Options element, without the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'write properties with original values
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' A missing iterator is ignored. After the properties and base content are read, each child
    ''' element of the first ValueSets descendant becomes one value set, read from its own child
    ''' elements and appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'read original properties of generated items
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'get ValueSets content
        Dim iter As XPathNodeIterator
        Dim iterCopy As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterCopy.MoveNext()
        iterCopy = iterCopy.Current.SelectChildren(XPathNodeType.Element)
        If iterCopy.Count > 0 Then
            While iterCopy.MoveNext
                Dim ht As New AnglesValueSet
                iter = iterCopy.Current.SelectChildren(XPathNodeType.Element)
                ht.ReadXml(iter)
                ValueSets.Add(ht)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return
        'read original properties of generated items
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only exercise items are edited; when the editor reports a change, the answer bank entry at
    ''' the exercise's index gets its new solution. In every other case the function ends without a
    ''' Return and yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As AnglesExercise = DirectCast(item, AnglesExercise)

            If exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' MemberwiseClone shares the value set list, so the copy gets its own cloned list before it is
    ''' passed to the Clone overload that takes the new object.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'create a new object by making a field by field copy
        '   of the current object
        Dim o As Angles = DirectCast(MemberwiseClone(), Angles)
        'we need to make a deep copy of the collections
        o._valueSets = ValueSets.Clone
        Return Clone(o)
    End Function
#End Region
End Class
