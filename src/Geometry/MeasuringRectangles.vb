' Defines an exercise set that asks for rectangles to be measured, optionally with their perimeter
' and area. GenerateNewData draws random width and height pairs within the configured bounds into
' value sets, skipping sets whose measured sizes repeat. SetSolutions then pushes the Perimeter
' and Area flags into each set, and CreateExercises wraps each set in an exercise whose index
' links it to the answer bank. CreateStructure and RefreshStructure lay those exercises out.
' ValueSets and Items are kept in matching order throughout, including in Shuffle, and grid
' settings are tagged either to regenerate data or only to update solutions.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.DocData
Imports System.Xml
Imports System.Xml.XPath

Namespace Geometry

    Public Class MeasuringRectangles : Inherits ExerciseSet

#Region " ZallaLor.MathResourceStudio.Math Components "

#Region " Values "

        ''' <summary>
        ''' One entry per exercise, in the same order as Items; index i names both the value set and
        ''' its exercise.
        ''' </summary>
        Private _valueSets As New TCollection(Of MeasuringRectanglesValueSet)
        ''' <summary>
        ''' The default "cm" is one of the grid's listed choices. Each value set receives this
        ''' string before its SetDimensions call.
        ''' </summary>
        Private _measureToNearest As String = "cm"
        ''' <summary>
        ''' Copied into every value set by SetSolutions before CalculatePerimeterArea runs.
        ''' </summary>
        Private _perimeter As Boolean
        Private _area As Boolean
        ''' <summary>
        ''' Sizes are in hundredths of an inch, per the grid comments. The defaults of 50 to 200 sit
        ''' inside the validator range of 50 to 1300.
        ''' </summary>
        Private _maxWidth As Integer = 200
        Private _minWidth As Integer = 50
        Private _maxHeight As Integer = 200
        Private _minHeight As Integer = 50

        Public ReadOnly Property ValueSets() As TCollection(Of MeasuringRectanglesValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The grid offers these seven strings; the chosen one is passed unchanged to each value
        ''' set.
        ''' </summary>
        <PropertyValueDisplayedAs("cm", "mm", "1""", "1/2""", "1/4""", "1/8""", "1/16""")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MeasureToNearest() As String
            Get
                Return _measureToNearest
            End Get
            Set(ByVal Value As String)
                _measureToNearest = Value
            End Set
        End Property

        ''' <summary>
        ''' Both Boolean states get empty labels, because GetProperties gives this property a
        ''' checkbox look.
        ''' </summary>
        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Perimeter() As Boolean
            Get
                Return _perimeter
            End Get
            Set(ByVal Value As Boolean)
                _perimeter = Value
            End Set
        End Property

        <PropertyValueDisplayedAs("", "")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Area() As Boolean
            Get
                Return _area
            End Get
            Set(ByVal Value As Boolean)
                _area = Value
            End Set
        End Property

        ''' <summary>
        ''' The validator limits grid input to 50 through 1300, but the setter accepts any value. A
        ''' minimum above its maximum goes through Utilities.CheckMinValue in GenerateNewData.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal Value As Integer)
                _maxWidth = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal Value As Integer)
                _minWidth = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal Value As Integer)
                _maxHeight = Value
            End Set
        End Property

        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
        <System.ComponentModel.Browsable(True)> _
        Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal Value As Integer)
                _minHeight = Value
            End Set
        End Property

#End Region

#End Region

#Region " Base Properties "

        ''' <summary>
        ''' Builds this set's grid page between GetInitialProperties and GetFinalProperties.
        ''' Settings that change which rectangles exist are tagged ExerciseSetGenerate. Perimeter
        ''' and Area only add tasks, so they are tagged ExerciseSetUpdate, matching
        ''' ExerciseSetUpdate, which reruns SetSolutions without drawing new rectangles.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim p1, p2 As PropertyEnumerator
            Dim sub1 As PropertyEnumerator
            p1 = GetInitialProperties(propGrid)

            'Specific
            p2 = propGrid.AppendProperty(p1, PropertyIdEnumeration.General, "Measure to Nearest", Me, "MeasureToNearest", "")
            p2.Property.Feel = propGrid.GetRegisteredFeel("list")
            p2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p2.Property.Comment = "Sets the measuring task."

            p2 = propGrid.AppendProperty(p1, PropertyIdEnumeration.CheckBox, "Perimeter", Me, "Perimeter", "")
            p2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p2.Property.Value.Look = New PropertyCheckboxLook
            p2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            p2.Property.Comment = "Sets the additional task of calculating the perimeter of the rectangle."

            p2 = propGrid.AppendProperty(p1, PropertyIdEnumeration.CheckBox, "Area", Me, "Area", "")
            p2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p2.Property.Value.Look = New PropertyCheckboxLook
            p2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            p2.Property.Comment = "Sets the additional task of calculating the area of the rectangle."

            Dim gw As PropertyEnumerator
            ' Width and Height each get a subcategory holding Minimum and Maximum up-down editors,
            ' bound by property name.
            sub1 = propGrid.AppendSubCategory(p1, PropertyIdEnumeration.General, "Width")
            gw = propGrid.AppendProperty(sub1, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinWidth", "")
            gw.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            gw.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            gw.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 50 to 1300"
            gw = propGrid.AppendProperty(sub1, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxWidth", "")
            gw.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            gw.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            gw.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 50 to 1300"

            Dim gh As PropertyEnumerator
            sub1 = propGrid.AppendSubCategory(p1, PropertyIdEnumeration.General, "Height")
            gh = propGrid.AppendProperty(sub1, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinHeight", "")
            gh.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            gh.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            gh.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 50 to 1300"
            gh = propGrid.AppendProperty(sub1, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxHeight", "")
            gh.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            gh.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            gh.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                "Valid values: 50 to 1300"

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " ZallaLor.MathResourceStudio.Math Functions "

#Region " Main Functions "

        ''' <summary>
        ''' ElementName becomes the XML tag written by WriteElement, and HasAnswerBank enables the
        ''' answer bank that EditItem updates.
        ''' </summary>
        Public Sub New()
            ElementName = "Geometry.MeasuringRectangles"
            Name = "Measuring Rectangles"
            Instructions.Text = "Measure the rectangles."
            HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' The order matters: value sets must exist before solutions are set, solutions before
        ''' exercises are built from the sets, and exercises before their structure is created.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Rebuilds from the existing value sets without drawing new data. SetDimensions first
        ''' reapplies the current MeasureToNearest to each set, then solutions, exercises, structure
        ''' and formatting follow in that order.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            SetDimensions()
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
        ''' Keeps the existing rectangles and only recomputes perimeter and area from the current
        ''' flags.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Each attempt draws a width and a height, copies MeasureToNearest, and calls
        ''' SetDimensions so the duplicate check sees measured sizes. A unique attempt is kept at
        ''' once. Otherwise up to 1001 attempts are made, and on the last (count = 1000) the
        ''' duplicate is kept anyway and counted, so each exercise gets exactly one set.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim i, count As Integer
            Dim width, height As Integer
            Dim minimumWidth, maximumWidth As Integer
            Dim minimumHeight, maximumHeight As Integer
            Dim rnd As New Random
            minimumWidth = MinWidth
            maximumWidth = MaxWidth
            minimumHeight = MinHeight
            maximumHeight = MaxHeight
            ' Random.Next throws if a minimum exceeds its maximum + 1, so both minimums are passed
            ' through CheckMinValue against their maximums first.
            minimumWidth = Utilities.CheckMinValue(minimumWidth, maximumWidth)
            minimumHeight = Utilities.CheckMinValue(minimumHeight, maximumHeight)
            ' Old sets and the duplicate tally are discarded so each generation starts empty.
            ValueSets.Clear()
            DuplicateCount = 0

            For i = 0 To NumberOfExercises - 1
                count = 0
                Dim newVSet As MeasuringRectanglesValueSet
                Do
                    newVSet = New MeasuringRectanglesValueSet
                    ' Next excludes its upper bound, so + 1 lets the maximum itself be drawn; 50
                    ' to 200 gives 151 possible widths.
                    width = rnd.Next(minimumWidth, maximumWidth + 1)
                    height = rnd.Next(minimumHeight, maximumHeight + 1)

                    newVSet.MeasureToNearest = MeasureToNearest
                    newVSet.BaseWidth = width
                    newVSet.BaseHeight = height

                    newVSet.SetDimensions()

                    If Not IsDuplicate(newVSet) Then
                        ValueSets.Add(newVSet)
                        Exit Do
                    Else
                        ' Reached on the 1001st attempt; after the add, count becomes 1001 and the
                        ' loop ends.
                        If count = 1000 Then
                            ValueSets.Add(newVSet)
                            DuplicateCount += 1
                        End If
                    End If
                    count += 1
                Loop Until count > 1000
            Next

            ' This method only turns ShowDuplicates on; it never turns it off.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Compares measured Width and Height, not the base sizes, so two raw sizes that round to
        ''' the same measurement count as duplicates. It is a linear scan of the sets added so far.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As MeasuringRectanglesValueSet) As Boolean
            Dim i As Integer
            For i = 0 To ValueSets.Count - 1
                If ValueSets(i).Width = valueSet.Width And ValueSets(i).Height = valueSet.Height Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Lets a MeasureToNearest change reach loaded sets without redrawing their base sizes.
        ''' </summary>
        Private Sub SetDimensions()
            Dim valueset As MeasuringRectanglesValueSet
            For Each valueset In ValueSets
                valueset.MeasureToNearest = MeasureToNearest
                valueset.SetDimensions()
            Next
        End Sub

        Private Sub SetSolutions()
            Dim valueSet As MeasuringRectanglesValueSet
            For Each valueSet In ValueSets
                valueSet.Area = Area
                valueSet.Perimeter = Perimeter
                valueSet.CalculatePerimeterArea()
            Next
        End Sub

        ''' <summary>
        ''' ExerciseIndex i ties each exercise to ValueSets(i) and to its answer bank slot in
        ''' EditItem.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim i As Integer
            Dim nextExercise As MeasuringRectanglesExercise
            For i = 0 To ValueSets.Count - 1
                nextExercise = New MeasuringRectanglesExercise(ValueSets(i))
                nextExercise.ExerciseIndex = i
                Items.Add(nextExercise)
            Next
        End Sub

        ''' <summary>
        ''' Each item is cast to Exercise, which holds for the items CreateExercises adds.
        ''' </summary>
        Public Sub CreateStructure()
            Dim nextExercise As Items.Exercise
            Dim item As Items.Item
            For Each item In Items
                nextExercise = CType(item, Items.Exercise)
                nextExercise.CreateStructure()
            Next
        End Sub

        Public Sub RefreshStructure()
            Dim nextExercise As MeasuringRectanglesExercise
            Dim item As Items.Item
            Dim newBaseFont As Font
            Dim newNumberFont As Font
            Dim sizeoffont As Single
            newBaseFont = Appearance.MyFont
            ' The number font is 70% of the base size, so a 10 pt base font gives 7 pt numbers. It
            ' is created on each call and disposed after the loop, while the base font belongs to
            ' Appearance and is not disposed.
            sizeoffont = CSng(newBaseFont.Size * 0.7)
            newNumberFont = New Font(newBaseFont.FontFamily, _
                                     sizeoffont, _
                                     newBaseFont.Style)
            For Each item In Items
                nextExercise = CType(item, MeasuringRectanglesExercise)
                nextExercise.RefreshStructureFormat(newBaseFont, _
                                                    newNumberFont, _
                                                    Appearance.MyKeyColor)
                nextExercise.RefreshExerciseNumber( _
                            Numbering.MyFont, Numbering.MyColor)
                nextExercise.CalculateDimensions()
            Next
            newNumberFont.Dispose()
        End Sub

        ''' <summary>
        ''' Applies one scrambled index list to both collections, so exercise i stays paired with
        ''' value set i. Entries are cloned into temporary collections before the originals are
        ''' cleared, then cloned again on the way back.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim scramble As TCollection(Of Integer)
            Dim newVSets As New TCollection(Of MeasuringRectanglesValueSet)
            Dim newItems As New ItemCollection
            Dim nextVSet As MeasuringRectanglesValueSet
            Dim nextExercise As Items.Exercise
            scramble = Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim i As Integer
            For i = 0 To ValueSets.Count - 1
                newVSets.Add(CType(ValueSets(scramble(i)).Clone, MeasuringRectanglesValueSet))
                newItems.Add(CType(Items(scramble(i)).Clone, Items.Exercise))
            Next
            ValueSets.Clear()
            Items.Clear()
            For Each nextVSet In newVSets
                ValueSets.Add(CType(nextVSet.Clone, MeasuringRectanglesValueSet))
            Next
            For Each nextExercise In newItems
                Items.Add(CType(nextExercise.Clone, Items.Exercise))
            Next
        End Sub

#End Region

#Region " File Methods "

        ''' <summary>
        ''' Writes the set element with General properties first, then base content, then a
        ''' ValueSets wrapper holding one child per set in order; ReadElement expects this layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            Dim valueSet As MeasuringRectanglesValueSet
            For Each valueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            ' The first close ends ValueSets and the second ends the set element.
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Options carry only settings and base options, with no value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Mirrors WriteElement. It reads properties and base data, moves to the first ValueSets
        ''' descendant, and builds one value set from each child element's own children. New sets
        ''' are appended without clearing ValueSets, and no dimensions or solutions are computed
        ''' here; SetupAfterOpen does that.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)
                Dim iter, iter2 As System.Xml.XPath.XPathNodeIterator

                iter2 = iterator.Current.SelectDescendants( _
                        "ValueSets", "http://www.zallalor.com", True)
                iter2.MoveNext()

                iter2 = iter2.Current.SelectChildren( _
                    Xml.XPath.XPathNodeType.Element)
                ' Skips the loop when ValueSets has no child elements.
                If iter2.Count > 0 Then
                    Do While iter2.MoveNext()
                        Dim valueSet As New MeasuringRectanglesValueSet
                        iter = iter2.Current.SelectChildren( _
                        Xml.XPath.XPathNodeType.Element)
                        valueSet.ReadXml(iter)
                        ValueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

#Region " Edit Methods "

        ''' <summary>
        ''' Returns True only when the exercise's Edit succeeds, after that exercise's answer bank
        ''' entry is replaced. Every other path reaches End Function and returns the default False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim exercise As MeasuringRectanglesExercise
                    exercise = CType(item, MeasuringRectanglesExercise)
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing the ValueSets collection, so that
        ''' field is swapped for a cloned collection before the copy goes through the Clone overload
        ''' that takes it.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim otherES As MeasuringRectangles
            otherES = CType(Me.MemberwiseClone(), MeasuringRectangles)
            otherES._valueSets = CType(ValueSets.Clone, TCollection(Of MeasuringRectanglesValueSet))
            otherES = CType(Clone(otherES), MeasuringRectangles)
            Return otherES
        End Function

#End Region

#End Region

    End Class

End Namespace
