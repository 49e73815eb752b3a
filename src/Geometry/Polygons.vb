' Builds a polygon-identification exercise set. It keeps a catalogue of named polygons with side
' counts and draws the active ones at random into value sets, one per exercise.
' ExerciseSetGenerate runs GenerateNewData, SetSolutions, CreateExercises and CreateStructure in
' that order, so value sets exist before solutions are set, and exercises are then built from them
' by index. The catalogue and value sets are shared state that is saved and restored through the
' XML read and write methods. The property grid and a selector dialog change the task, size and
' active polygons and trigger regeneration, and answer lines are sized across all exercises to the
' widest answer label.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Geometry

    ''' <summary>
    ''' Keeps ValueSets and Items in step: CreateExercises builds Items(i) from ValueSets(i), and
    ''' Shuffle reorders both with the same indexes.
    ''' </summary>
    Public Class Polygons
        Inherits ExerciseSet

        ' Value sets for Error checking
        Private _valueSets As New TCollection(Of PolygonsValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of PolygonsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Passed to each value set's CalculateSolution, so changing it alters the solutions
        ''' without drawing new polygons.
        ''' </summary>
        Private _task As PolygonsTaskEnumeration = PolygonsTaskEnumeration.Identify
        <System.ComponentModel.Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Identify", "Identify, Sides, Vertices"})> _
        Public Property Task() As PolygonsTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As PolygonsTaskEnumeration)
                _task = value
            End Set
        End Property

        ''' <summary>
        ''' Whatever is assigned, the setter stores an empty string, so this text never carries
        ''' data; it only gives the edit-button row added in GetProperties a property to bind to.
        ''' </summary>
        Private _selectPolygonItems As String = String.Empty
        <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio.Properties.TypeConverters.ConverterGeneric))> _
        Public Property SelectPolygonItems() As String
            Get
                Return _selectPolygonItems
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _selectPolygonItems = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the catalogue in a fixed order; PolygonSelector lists it in that order and
        ''' EditItem matches checklist row i to PolygonItems(i), so reordering must happen in both
        ''' or neither.
        ''' </summary>
        Private _polygonItems As New TCollection(Of PolygonItem)
        Public ReadOnly Property PolygonItems() As TCollection(Of PolygonItem)
            Get
                Return _polygonItems
            End Get
        End Property

        ''' <summary>
        ''' Passed to every exercise in RefreshStructure, in hundredths of an inch per the grid
        ''' comment, so the default 160 is 1.6 inches; the grid validator limits it to 50 through
        ''' 500.
        ''' </summary>
        Private _polygonSize As Integer = 160
        <System.ComponentModel.Browsable(True), _
         VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 50, 500)> _
        Public Property PolygonSize() As Integer
            Get
                Return _polygonSize
            End Get
            Set(ByVal value As Integer)
                _polygonSize = value
            End Set
        End Property

#Region " SPGrid "
        ' Provides properties for a SmartPropertyGrid control.
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            ' Add the page properties from the base class first.  
            ' This has the initial pre-category items ending with <--> and 
            ' the categories for ExerciseSet Structure, Exercise Structure, 
            ' Numbering, Appearance, Grid, and Page Margins 
            Dim i As VisualHint.SmartPropertyGrid.PropertyEnumerator
            ' The rows below are appended under the enumerator returned by the base class, so they
            ' appear after its initial groups and before GetFinalProperties adds the
            ' unit-of-measure groups.
            i = GetInitialProperties(propGrid)
            Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator

            ' Property: Answer Lines
            p = propGrid.AppendProperty(i, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            p.Property.Comment = "Determines whether an answer line is provided for each exercise."
            ' Property: Task
            p = propGrid.AppendProperty(i, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Sets the row height to the number of display strings, which is two for the values
            ' named on the Task attribute.
            p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
            p.Property.Comment = "Sets the task for this activity."
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            ' Property: Select Polygons
            p = propGrid.AppendProperty(i, PropertyIdEnumeration.ButtonEditElementExtra1, "Polygons", Me, "SelectPolygonItems", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            ' The polygon list is tagged for full generation, while Task is tagged for an update
            ' and the answer-line and size rows only for a document refresh.
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Selects the active polygons."
            ' Property: Polygon Size
            p = propGrid.AppendProperty(i, PropertyIdEnumeration.UpDownButton5, "Polygon Size", Me, "PolygonSize", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            p.Property.Comment = "Sets the size of the polygon in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."
            ' Add the final page properties from the base class.  
            ' This has the Unit of Measure 'categories' for Grid and Page Margins
            GetFinalProperties(propGrid)
        End Sub
#End Region

        Public Sub New()
            MyBase.New()
            ' ElementName should be in the form <Strand>.<ExerciseSet class name>
            ElementName = "Geometry.Polygons"
            Name = "Polygons"
            Instructions.Text = "Identify the polygons."
            ' Enables the answer bank that EditItem(item) updates after an exercise is edited.
            HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' Each step needs the previous one: solutions need value sets, exercises are built from
        ''' value sets, and structure is created from exercises; the base call runs last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the value sets read from the file instead of drawing new ones, so the saved
        ''' exercises reappear; solutions, exercises and structure are rebuilt from them and
        ''' refreshed before the base setup gets the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            'NOTE: GenerateNewData is not called here.
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ' Update  
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Recalculates only the solutions; the value sets and exercise objects stay as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

#Region " GenerateNewData "
        ''' <summary>
        ''' Fills the default catalogue of 22 polygons, 12 of them set Active; the others keep
        ''' PolygonItem's default Active value. It runs only when the catalogue is empty, so a
        ''' catalogue read from a file or from options is never replaced.
        ''' </summary>
        Private Sub LoadPolygonItems()
            PolygonItems.Clear()
            Dim polygonItem As PolygonItem
            polygonItem = New PolygonItem
            polygonItem.Name = "Equilateral Triangle"
            polygonItem.Active = True
            polygonItem.Sides = 3
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Isosceles Triangle"
            polygonItem.Active = True
            polygonItem.Sides = 3
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Right Triangle"
            polygonItem.Active = True
            polygonItem.Sides = 3
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Scalene Triangle"
            polygonItem.Active = True
            polygonItem.Sides = 3
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Square"
            polygonItem.Active = True
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Rectangle"
            polygonItem.Active = True
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Trapezoid"
            polygonItem.Active = True
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Parallelogram"
            polygonItem.Active = True
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Rhombus"
            polygonItem.Active = True
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Quadrilateral"
            polygonItem.Sides = 4
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Pentagon"
            polygonItem.Active = True
            polygonItem.Sides = 5
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Pentagon"
            polygonItem.Sides = 5
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Hexagon"
            polygonItem.Active = True
            polygonItem.Sides = 6
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Hexagon"
            polygonItem.Sides = 6
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Heptagon"
            polygonItem.Sides = 7
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Heptagon"
            polygonItem.Sides = 7
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Octagon"
            polygonItem.Active = True
            polygonItem.Sides = 8
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Octagon"
            polygonItem.Sides = 8
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Nonagon"
            polygonItem.Sides = 9
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Nonagon"
            polygonItem.Sides = 9
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Regular Decagon"
            polygonItem.Sides = 10
            PolygonItems.Add(polygonItem)

            polygonItem = New PolygonItem
            polygonItem.Name = "Irregular Decagon"
            polygonItem.Sides = 10
            PolygonItems.Add(polygonItem)

        End Sub
        ''' <summary>
        ''' Draws NumberOfExercises value sets at random from clones of the active catalogue entries
        ''' and tries up to 1001 times per exercise to find one that isn't already drawn. When every
        ''' attempt is a duplicate, the last draw is kept and counted. For example, with 4 active
        ''' polygons and 6 exercises, the first 4 are almost certainly distinct and the last 2 are
        ''' accepted as duplicates, giving DuplicateCount 2 and ShowDuplicates True.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim random As New Random
            Dim index As Integer
            Dim selectedItem As PolygonItem

            ' Loads the catalogue lazily, so options or a saved file can supply it first.
            If PolygonItems.Count = 0 Then LoadPolygonItems()

            Dim activePolygonItems As New TCollection(Of PolygonItem)

            For Each polygonItem As PolygonItem In PolygonItems
                If polygonItem.Active Then
                    Try
                        ' Leaves an entry out of the draw pool, without an error, if its Clone
                        ' result can't be cast to PolygonItem.
                        selectedItem = CType(polygonItem.Clone, PolygonItem)
                        activePolygonItems.Add(selectedItem)
                    Catch iec As InvalidCastException

                    End Try
                End If
            Next
            ' With no active polygons, the method returns before anything is cleared, so the
            ' existing value sets and DuplicateCount stay unchanged.
            If activePolygonItems.Count = 0 Then Exit Sub

            ValueSets.Clear()
            DuplicateCount = 0
            For valueSet As Integer = 0 To NumberOfExercises - 1
                ' i runs from 0 to 1000, which allows up to 1001 draws per exercise.
                For i As Integer = 0 To 1000
                    Dim newValueSet As New PolygonsValueSet
                    ' Random.Next excludes its upper bound, so index ranges from 0 to Count - 1.
                    index = random.Next(0, activePolygonItems.Count)
                    newValueSet.Name = activePolygonItems.Item(index).Name
                    newValueSet.Sides = activePolygonItems.Item(index).Sides
                    If Not IsDuplicate(newValueSet) Then
                        ValueSets.Add(newValueSet)
                        Exit For
                    Else
                        ' Keeps only the final attempt's duplicate, so each exercise still gets
                        ' exactly one value set and ValueSets ends with NumberOfExercises entries.
                        If i = 1000 Then
                            ValueSets.Add(newValueSet)
                            DuplicateCount += 1
                        End If
                    End If
                Next
            Next
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub
        ''' <summary>
        ''' Scans the value sets added so far and compares each with PolygonsValueSet.IsEqual; it
        ''' returns False when ValueSets is empty.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As PolygonsValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1
                If ValueSets.Item(i).IsEqual(valueSet) Then
                    Return True
                End If
            Next
            Return False
        End Function
#End Region

        ''' <summary>
        ''' Solutions depend on Task, so this must run again whenever Task changes or the value sets
        ''' are replaced.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueset As PolygonsValueSet In ValueSets
                valueset.CalculateSolution(Task)
            Next
        End Sub

        ''' <summary>
        ''' Replaces all exercises with one per value set and sets ExerciseIndex to that value set's
        ''' position; EditItem(item) uses this index for the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Dim item As PolygonsExercise
            Items.Clear()
            For i As Integer = 0 To ValueSets.Count - 1
                item = New PolygonsExercise(ValueSets(i))
                item.ExerciseIndex = i
                Items.Add(item)
            Next
        End Sub
        ''' <summary>
        ''' Must follow CreateExercises, because it builds structure only for the current Items.
        ''' </summary>
        Public Sub CreateStructure()
            For Each item As Exercise In Items
                item.CreateStructure()
            Next
        End Sub
        Public Sub RefreshStructure()
            Dim item As PolygonsExercise
            ' The For Each converts each element to PolygonsExercise, so Items must hold only that
            ' type here.
            For Each item In Items
                item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, PolygonSize)
                item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                item.CalculateDimensions()
            Next
            ' Runs after every item is formatted and measured, so the widest label reflects the
            ' current fonts and polygon size.
            SetAnswerLines()
        End Sub
        ''' <summary>
        ''' Uses two passes so every answer line has the same width: the first finds the widest
        ''' answer label and the second applies it. For labels 40, 85 and 60 wide, every line
        ''' becomes 85; with no items the width stays 0.
        ''' </summary>
        Public Sub SetAnswerLines()
            Dim maxAnswerWidth As Integer
            Dim index As Integer
            Dim item As Exercise
            Dim showAnswerLines As Boolean = AnswerLine

            For Each item In Items
                index = item.AcquireAnswerLabelWidth
                If index > maxAnswerWidth Then
                    maxAnswerWidth = index
                End If
            Next
            For Each item In Items
                item.AnswerLineWidth = maxAnswerWidth
                item.SetAnswerLineVisibility(showAnswerLines)
            Next
        End Sub
        ''' <summary>
        ''' Uses the scrambled integers as source indexes for both ValueSets and Items, so each
        ''' exercise stays paired with its value set; if the scramble is 2, 0, 1, the new first
        ''' entry is the old third. Both collections are then refilled from further clones of the
        ''' scrambled copies. Items must have at least as many entries as ValueSets, which
        ''' CreateExercises ensures.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSet As PolygonsValueSet
            Dim scrambleItems As New TCollection(Of PolygonsValueSet)
            Dim scrambleExercises As New ItemCollection
            Dim item As Exercise
            Dim scramble As TCollection(Of Integer) = ZallaLor.MathResourceStudio.Math.Utilities.GetScrambledIntegers(ValueSets.Count)
            For i As Integer = 0 To ValueSets.Count - 1
                scrambleItems.Add(CType(ValueSets(scramble(i)).Clone, PolygonsValueSet))
                scrambleExercises.Add(CType(Items(scramble(i)).Clone, Exercise))
            Next
            ' Clear current collections
            ValueSets.Clear()
            Items.Clear()
            ' Add from scrambled
            For Each valueSet In scrambleItems
                ValueSets.Add(CType(valueSet.Clone, PolygonsValueSet))
            Next
            For Each item In scrambleExercises
                Items.Add(CType(item.Clone, Exercise))
            Next
        End Sub

        ''' <summary>
        ''' Writes one element named by ElementName that holds the General properties, the base
        ''' content, a Polygons child with the catalogue and a ValueSets child; ReadElement finds
        ''' Polygons and ValueSets by name in this layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("Polygons", "http://www.zallalor.com")
            For Each item As PolygonItem In PolygonItems
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each item As PolygonsValueSet In ValueSets
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()
            ' Closes the outer ElementName element; the two earlier end calls closed Polygons and
            ' ValueSets.
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Works like WriteElement without the value sets: the General properties, base options and
        ''' catalogue are wrapped in an Options element, so options carry the polygon selection but
        ''' no drawn exercises.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteStartElement("Polygons", "http://www.zallalor.com")
            For Each item As PolygonItem In PolygonItems
                writer = item.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads the properties and base content, then every child of the first Polygons descendant
        ''' into the catalogue and every child of the first ValueSets descendant into the value
        ''' sets; each entry reads its own child elements. Entries are appended to whatever the
        ''' collections already hold.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim updateIterator As XPathNodeIterator
            Dim valueSetIterator As XPathNodeIterator
            Dim polygonItemIterator As XPathNodeIterator
            Dim descendIterator As XPathNodeIterator

            ' Passing True lets the current node itself match, as well as its descendants.
            descendIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
            descendIterator.MoveNext()
            polygonItemIterator = descendIterator.Current.SelectChildren(XPathNodeType.Element)
            If polygonItemIterator.Count > 0 Then
                While polygonItemIterator.MoveNext
                    Dim newPolygonItem As New PolygonItem
                    updateIterator = polygonItemIterator.Current.SelectChildren(XPathNodeType.Element)
                    newPolygonItem.ReadXml(updateIterator)
                    PolygonItems.Add(newPolygonItem)
                End While
            End If

            descendIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            descendIterator.MoveNext()
            valueSetIterator = descendIterator.Current.SelectChildren(XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                While valueSetIterator.MoveNext
                    Dim aValueSet As New PolygonsValueSet
                    updateIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
                    aValueSet.ReadXml(updateIterator)
                    ValueSets.Add(aValueSet)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Unlike ReadElement, this checks that a Polygons element exists before moving to it, so
        ''' options without a catalogue leave PolygonItems unchanged.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
            Dim updateIterator As XPathNodeIterator
            Dim descendIterator As XPathNodeIterator

            descendIterator = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
            If descendIterator.Count > 0 Then
                descendIterator.MoveNext()
                updateIterator = descendIterator.Current.SelectChildren(XPathNodeType.Element)
                If updateIterator.Count > 0 Then
                    While updateIterator.MoveNext
                        Dim newPolygonItem As New PolygonItem
                        ' Reuses descendIterator for each polygon's child elements; the outer
                        ' search is no longer needed at this point.
                        descendIterator = updateIterator.Current.SelectChildren(XPathNodeType.Element)
                        newPolygonItem.ReadXml(descendIterator)
                        PolygonItems.Add(newPolygonItem)
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns True only when an exercise was edited, after replacing its answer-bank entry
        ''' with the new formatted solution. A null item, a non-exercise item or an edit that
        ''' returns False all give False, the default Boolean value.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item Is Nothing Then Return Nothing
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                ' Assumes an exercise here is a PolygonsExercise, which is what CreateExercises
                ' builds.
                With CType(item, PolygonsExercise)
                    If .Edit Then
                        AnswerBank.ChangeAnswerBank(.ExerciseIndex, .AcquireFormattedSolution())
                        Return True
                    End If
                End With
            End If
        End Function
        ''' <summary>
        ''' Ignores propertyId: it opens the polygon selector, copies the check states to the
        ''' catalogue by row index and regenerates everything. Returns False unless the dialog
        ''' closes with OK.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            ' Load the dialog box 
            Dim frmSelectForm As New PolygonSelector(PolygonItems)
            ' Initialize the dialog box, and show it 
            Dim DialogResult As System.Windows.Forms.DialogResult = frmSelectForm.ShowDialog()
            If DialogResult = Windows.Forms.DialogResult.OK Then
                For i As Integer = 0 To frmSelectForm.CheckListValues.Items.Count - 1
                    ' Checked and unchecked rows set Active; an indeterminate row leaves the
                    ' entry's Active value unchanged.
                    If frmSelectForm.CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                        PolygonItems.Item(i).Active = True
                    ElseIf frmSelectForm.CheckListValues.GetItemCheckState(i) = CheckState.Unchecked Then
                        PolygonItems.Item(i).Active = False
                    End If
                Next
                ' The selector refuses OK while no row is checked, so regeneration here has at
                ' least one row set Active.
                ExerciseSetGenerate()
                Return True
            End If
        End Function

        ''' <summary>
        ''' Replaces the value sets (through TCollection.Clone) and the catalogue (with a new
        ''' collection of cloned entries) on the member-wise copy, then hands the copy to the base
        ''' Clone overload.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' Copy shallow references
            Dim clonedItem As Polygons = CType(Me.MemberwiseClone, Polygons)
            ' Copy deep references
            clonedItem._valueSets = CType(ValueSets.Clone, TCollection(Of PolygonsValueSet))
            clonedItem._polygonItems = New TCollection(Of PolygonItem)
            For Each item As PolygonItem In PolygonItems
                clonedItem._polygonItems.Add(CType(item.Clone, PolygonItem))
            Next

            ' Apply Clone method on ancestor for remaining cloning.
            clonedItem = CType(Clone(clonedItem), Polygons)

            Return clonedItem

        End Function

        ''' <summary>
        ''' Disposes each exercise only when disposing is True and the set isn't already disposed;
        ''' Disposed is set True on every call.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Dim item As PolygonsExercise
            If Not Me.Disposed Then
                If disposing Then
                    For Each item In Items
                        item.Dispose()
                    Next
                End If
            End If
            Me.Disposed = True
        End Sub

    End Class

End Namespace
