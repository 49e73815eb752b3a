' Builds a worksheet set in which each exercise shows a point on a rectangular grid and asks for
' its coordinates. GenerateNewData fills _valueSets with random points. CreateExercises then wraps
' each value set in an exercise at the same index, and CreateStructure builds each exercise's
' grid; generation and reopening both call them in that order. RefreshStructure applies
' formatting, measures every exercise and sets answer-line visibility. _valueSets and Items stay
' index-aligned, and only the value sets, not the exercises, go to XML, so after opening the
' exercises are rebuilt from them.
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Components
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Coordinates
    Public Class RectangularCoordinates : Inherits DocData.ExerciseSet

        ''' <summary>
        ''' Rows and columns are fixed at 10 here; no property exposes them, and CreateStructure
        ''' passes them to each exercise as (columns, rows).
        ''' </summary>
        Private _rows As Int32 = 10
        Private _columns As Int32 = 10
        ''' <summary>
        ''' One value set per exercise, kept in the same order as Items so index i in each refers to
        ''' the same point.
        ''' </summary>
        Private _valueSets As New TCollection(Of RectangularCoordinatesValueSet)
        ''' <summary>
        ''' The validator on GridSize limits grid edits to 200-800; the setter itself accepts any
        ''' value.
        ''' </summary>
        Private _gridSize As Int32 = 300
        Private _showAxes As Boolean = True
        Private _showCoordinates As Boolean = True

#Region "Properties"
        <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800), System.ComponentModel.Browsable(True)> Public Property GridSize() As Int32
            Get
                Return _gridSize
            End Get
            Set(ByVal value As Int32)
                _gridSize = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")> Public Property ShowAxes() As Boolean
            Get
                Return _showAxes
            End Get
            Set(ByVal value As Boolean)
                _showAxes = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")> Public Property ShowCoordinates() As Boolean
            Get
                Return _showCoordinates
            End Get
            Set(ByVal value As Boolean)
                _showCoordinates = value
            End Set
        End Property

#End Region

#Region "GetProperties"
        ''' <summary>
        ''' Adds four entries between the inherited GetInitialProperties and GetFinalProperties
        ''' calls. Each entry binds to a property by its name string, so renaming GridSize,
        ''' ShowAxes, ShowCoordinates or the inherited AnswerLine breaks the binding. Every entry is
        ''' tagged DocumentRefresh.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pEnum, pPointer As PropertyEnumerator

            pEnum = GetInitialProperties(propGrid)

            pPointer = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
            pPointer.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pPointer.Property.Value.Look = New PropertyCheckboxLook
            pPointer.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pPointer.Property.Comment = "Determines whether an answer line is provided for each exercise."

            pPointer = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.UpDownButton5, "Grid Size", Me, "GridSize", "")
            pPointer.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pPointer.Property.Comment = "Sets the grid size in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 800."
            pPointer.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            pPointer = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.CheckBox, "Show Axes Values", Me, "ShowAxes", "")
            pPointer.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pPointer.Property.Value.Look = New PropertyCheckboxLook
            pPointer.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pPointer.Property.Comment = "Determines whether the axes values are shown on the grid."

            pPointer = propGrid.AppendProperty(pEnum, PropertyIdEnumeration.CheckBox, "Show Points", Me, "ShowCoordinates", "")
            pPointer.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pPointer.Property.Value.Look = New PropertyCheckboxLook
            pPointer.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pPointer.Property.Comment = "Determines whether coordinate points are shown on the grid."

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region "New"
        ''' <summary>
        ''' ElementName becomes the XML element name in WriteElement; a new set starts with four
        ''' exercises.
        ''' </summary>
        Public Sub New()
            ElementName = "Coordinates.RectangularCoordinates"
            Name = "Rectangular Coordinates"
            Instructions.Text = "Provide the coordinates for each point."
            HasAnswerBank = True
            NumberOfExercises = 4
        End Sub

#End Region

#Region "ExerciseSet"
        ''' <summary>
        ''' Order matters: CreateExercises builds from _valueSets, so fresh data must exist first,
        ''' and CreateStructure walks the Items that CreateExercises just filled.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            'reset structure (also creates exercises)
            GenerateNewData()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Exercises are not serialized, so after ReadElement has loaded _valueSets they are
        ''' rebuilt here. RefreshStructure gives them fonts and dimensions before the base setup
        ''' runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Int32)

            'reset exercises and structure
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Base refresh runs first, then each exercise's format, size and answer line are
        ''' reapplied.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region "Create Data"
        ''' <summary>
        ''' Random.Next(-4, 5) excludes its upper bound, so each coordinate is in -4..4, giving 81
        ''' distinct points. A duplicate point is retried; the counter reaches 1000 on the 1001st
        ''' attempt, which is accepted even if it repeats, and DuplicateCount records it. For
        ''' example, with NumberOfExercises = 90, every exercise after the 81st must be a duplicate
        ''' and costs 1001 draws.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            _valueSets.Clear()
            ' Resetting here keeps counts from an earlier generation out of this one.
            DuplicateCount = 0

            Dim varCounter As Int32
            Dim objRandom As New Random
            Dim intAttemptCounter As Int32

            For varCounter = 0 To NumberOfExercises - 1
                intAttemptCounter = 0
                Dim objValueSet As RectangularCoordinatesValueSet
                Do
                    objValueSet = New RectangularCoordinatesValueSet
                    objValueSet.XCoordinate = objRandom.Next(-4, 5)
                    objValueSet.YCoordinate = objRandom.Next(-4, 5)

                    'Check to see if current value set duplicates a previous value set (only ability to check some duplicates)
                    If Not IsDuplicate(objValueSet) Then
                        objValueSet.CalculateSolution()
                        _valueSets.Add(objValueSet)
                        Exit Do
                    ElseIf intAttemptCounter = 1000 Then
                        objValueSet.CalculateSolution()
                        _valueSets.Add(objValueSet)
                        DuplicateCount += 1
                    End If

                    intAttemptCounter += 1
                Loop Until intAttemptCounter > 1000
            Next

            ' ShowDuplicates is only ever set to True here, never cleared.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Linear scan of the sets accepted so far; a match needs both X and Y equal, so (2, 3) and
        ''' (3, 2) are different points.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As RectangularCoordinatesValueSet) As Boolean
            Dim i As Integer
            For i = 0 To _valueSets.Count - 1
                If _valueSets(i).XCoordinate = valueSet.XCoordinate And _
                    _valueSets(i).YCoordinate = valueSet.YCoordinate Then Return True
            Next
            'no duplicate was found
            Return False
        End Function

#End Region

#Region "Structure"
        ''' <summary>
        ''' Each exercise receives the value set object itself, not a copy. ExerciseIndex is its
        ''' position, which EditItem uses to address the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()

            Dim varCounter As Int32
            For varCounter = 0 To (_valueSets.Count - 1)
                Dim objExercise As New RectangularCoordinatesExercise(_valueSets(varCounter))
                objExercise.ExerciseIndex = varCounter

                Items.Add(objExercise)
            Next
        End Sub

        ''' <summary>
        ''' Shadows hides the base CreateStructure, so a call through a base-typed reference does
        ''' not reach this one. The typed For Each casts every item, and a foreign item type throws
        ''' InvalidCastException.
        ''' </summary>
        Public Shadows Sub CreateStructure()
            Dim objExercise As RectangularCoordinatesExercise
            For Each objExercise In Items
                objExercise.CreateStructure(_columns, _rows)
            Next
        End Sub

        ''' <summary>
        ''' Formatting runs over all exercises before any measuring, because CalculateDimensions
        ''' depends on the label font and text set during formatting.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim objExercise As RectangularCoordinatesExercise
            For Each objExercise In Items
                objExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, GridSize, ShowAxes, ShowCoordinates)
                objExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each objExercise In Items
                objExercise.CalculateDimensions()
            Next
            SetAnswerLines()
        End Sub

        Public Sub SetAnswerLines()
            Dim objExercise As Exercise
            For Each objExercise In Items
                objExercise.SetAnswerLineVisibility(AnswerLine)
            Next
        End Sub

#End Region

#Region "Shuffle"
        ''' <summary>
        ''' The same scrambled index list reorders both _valueSets and Items, which keeps them
        ''' aligned. Objects are cloned into temporary collections, the originals are cleared, and
        ''' clones are added back.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim objTempValueSets As New TCollection(Of RectangularCoordinatesValueSet)
            Dim objItems As New ItemCollection
            Dim objValues As TCollection(Of Int32) = ZallaLor.MathResourceStudio.Math.Utilities.GetScrambledIntegers(_valueSets.Count)
            Dim varCounter As Int32

            'copy scrambled exercises into temp item collection (context array and items)
            For varCounter = 0 To _valueSets.Count - 1
                ' Using objValues(varCounter) for both collections moves a value set and its
                ' exercise to the same new position.
                objTempValueSets.Add(DirectCast(_valueSets(objValues(varCounter)).Clone, RectangularCoordinatesValueSet))
                objItems.Add(DirectCast(Items(objValues(varCounter)).Clone, Exercise))
            Next

            'clean up originals
            _valueSets.Clear()
            Items.Clear()

            'copy back the value sets from temp collections
            Dim objValueSet As RectangularCoordinatesValueSet
            For Each objValueSet In objTempValueSets
                _valueSets.Add(DirectCast(objValueSet.Clone, RectangularCoordinatesValueSet))
            Next

            'copy back the items from temp collections
            Dim objExercise As Exercise
            For Each objExercise In objItems
                Items.Add(DirectCast(objExercise.Clone, Exercise))
            Next
        End Sub
#End Region

#Region "Read and Write XML"

        ''' <summary>
        ''' Writes properties, then base content, then a ValueSets element with one child per value
        ''' set. ReadElement searches for that ValueSets name in the same namespace, so the two must
        ''' change together.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write properties
            writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write content from base class(es)
            writer = MyBase.WriteElement(writer)

            'write value sets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            Dim objValueSet As RectangularCoordinatesValueSet
            For Each objValueSet In _valueSets
                writer = objValueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Options carry only the "General" properties and base options, never the value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement("Options", "http://www.zallalor.com")

            'write properties
            writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write options from base class(es)
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' A Nothing iterator is ignored. Loaded sets are appended to whatever _valueSets already
        ''' holds.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then

                'read properties
                ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

                'read from base class(es)
                MyBase.ReadElement(iterator)


                'read this class
                Dim valueSets As XPathNodeIterator
                ' SelectDescendants with matchSelf True can match the current node as well;
                ' MoveNext positions on the first ValueSets found.
                valueSets = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                valueSets.MoveNext()

                ' Each child element is one value set, whose own child elements are passed to
                ' ReadXml.
                valueSets = valueSets.Current.SelectChildren(XPathNodeType.Element)

                If valueSets.Count > 0 Then
                    While valueSets.MoveNext
                        Dim set1 As New RectangularCoordinatesValueSet
                        Dim property1 As XPathNodeIterator
                        property1 = valueSets.Current.SelectChildren(XPathNodeType.Element)
                        set1.ReadXml(property1)
                        _valueSets.Add(set1)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then

                'read properties
                ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

                'read options from base class(es)
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

#Region "Edit"
        ''' <summary>
        ''' Only exercise items are edited. Without an explicit Return the function yields False,
        ''' which is also the result whenever Edit returns False, as it does for
        ''' RectangularCoordinatesExercise.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As RectangularCoordinatesExercise = DirectCast(item, RectangularCoordinatesExercise)

                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                        Return True
                    End If
                End If
            End If
        End Function


#End Region

#Region "Clone"
        ''' <summary>
        ''' MemberwiseClone shares references such as _valueSets with the original; the copy is then
        ''' handed to the inherited Clone overload.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'copy structure
            Dim objNewGeneratedBy As RectangularCoordinates = DirectCast(MyBase.MemberwiseClone(), RectangularCoordinates)

            'copy base classes and local classes
            objNewGeneratedBy = DirectCast(Clone(objNewGeneratedBy), RectangularCoordinates)

            Return objNewGeneratedBy
        End Function
#End Region

    End Class
End Namespace
