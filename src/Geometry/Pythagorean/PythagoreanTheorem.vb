' Builds a set of Pythagorean theorem exercises from random triangle sizes and unit scales, with
' one PythagoreanTheoremExercise per value set. ExerciseSetGenerate runs GenerateNewData,
' CreateExercises and CreateStructure in that order. SetupAfterOpen skips generation: it rebuilds
' exercises from the value sets that ReadElement loaded, then formats them with RefreshStructure.
' ValueSets and Items are kept in matching order, and each exercise's ExerciseIndex ties it to its
' answer-bank entry. Settings are exposed in a property grid and, together with the value sets,
' written to and read from XML.
Imports System.ComponentModel
Imports System.Xml
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties

Imports VisualHint.SmartPropertyGrid

Namespace Geometry.Pythagorean

    Public Class PythagoreanTheorem
        Inherits ExerciseSet

#Region " Private Variables "
        ''' <summary>
        ''' Parallel to Items: the value set at position i feeds the exercise at position i, which
        ''' CreateExercises and Shuffle rely on.
        ''' </summary>
        Private _valueSets As New TCollection(Of PythagoreanTheoremValueSet)
        Private _unitSize As UnitSizeEnumeration = UnitSizeEnumeration.Small
        ''' <summary>
        ''' Defaults span widths 200 to 300 and heights 75 to 150, which the grid descriptions give
        ''' in hundredths of an inch.
        ''' </summary>
        Private _maxWidth As Integer = 300
        Private _minWidth As Integer = 200
        Private _maxHeight As Integer = 150
        Private _minHeight As Integer = 75
#End Region ' Private Variables

#Region " Properties "
        ''' <summary>
        ''' There is no setter: callers change the collection's contents, not the collection itself.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of PythagoreanTheoremValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs(New String() {"Small", "Medium", "Large"})> _
        Public Property UnitSize() As UnitSizeEnumeration
            Get
                Return _unitSize
            End Get
            Set(ByVal Value As UnitSizeEnumeration)
                _unitSize = Value
            End Set
        End Property  'UnitSize

        ''' <summary>
        ''' The 50 to 700 range comes from the grid's validator attribute. The setter accepts any
        ''' value and does not compare it with MinWidth; the same holds for the other three size
        ''' properties.
        ''' </summary>
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
        Public Property MaxWidth() As Integer
            Get
                Return _maxWidth
            End Get
            Set(ByVal Value As Integer)
                _maxWidth = Value
            End Set
        End Property  'MaxWidth

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
        Public Property MinWidth() As Integer
            Get
                Return _minWidth
            End Get
            Set(ByVal Value As Integer)
                _minWidth = Value
            End Set
        End Property  'MinWidth

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
        Public Property MaxHeight() As Integer
            Get
                Return _maxHeight
            End Get
            Set(ByVal Value As Integer)
                _maxHeight = Value
            End Set
        End Property  'MaxHeight

        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 700)> _
        Public Property MinHeight() As Integer
            Get
                Return _minHeight
            End Get
            Set(ByVal Value As Integer)
                _minHeight = Value
            End Set
        End Property  'MinHeight
#End Region ' Properties

#Region " Property Grid Settings "
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim prop, mainProp As PropertyEnumerator
            Dim mainCat As PropertyEnumerator = Nothing
            ' The grid is built in this order: inherited leading properties, Answer Lines, Unit
            ' Size, the Width and Height subcategories, then inherited trailing properties. Answer
            ' Lines is tagged DocumentRefresh, while the unit and size settings are tagged
            ' ExerciseSetGenerate.
            mainCat = Me.GetInitialProperties(propGrid)

            ' AnswerLine
            mainProp = propGrid.AppendProperty(mainCat, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
            mainProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            mainProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            mainProp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            mainProp.Property.Comment = "Determines whether an answer line is provided for each exercise."

            ' UnitSize
            mainProp = propGrid.AppendProperty(mainCat, PropertyIdEnumeration.RadioButton, "Unit Size", Me, "UnitSize", "")
            mainProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            mainProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' The row is made as tall as the number of displayed choices, three from the attribute
            ' on UnitSize, so every radio button fits.
            mainProp.Property.HeightMultiplier = mainProp.Property.Value.GetDisplayedValues.Length
            mainProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            mainProp.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

            ' Width
            mainProp = propGrid.AppendSubCategory(mainCat, PropertyIdEnumeration.General, "Width")

            ' MinWidth
            prop = propGrid.AppendProperty(mainProp, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the minimum width of the triangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                    "Valid values: 50 to 700"
            ' MaxWidth
            prop = propGrid.AppendProperty(mainProp, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the maximum width of the triangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                    "Valid values: 50 to 700"


            ' Height
            mainProp = propGrid.AppendSubCategory(mainCat, PropertyIdEnumeration.General, "Height")

            ' MinHeight
            prop = propGrid.AppendProperty(mainProp, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinHeight", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the minimum height of the triangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                    "Valid values: 50 to 700"
            ' MaxHeight
            prop = propGrid.AppendProperty(mainProp, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxHeight", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the maximum height of the triangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                    "Valid values: 50 to 700"


            Me.GetFinalProperties(propGrid)

        End Sub  ' GetProperties
#End Region ' Property Grid

#Region " Public Subs "

#Region " Constructors "
        ''' <summary>
        ''' Initializes a new instance and protects the resources
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' ElementName is also the XML element name that WriteElement opens.
            Me.ElementName = "Geometry.Pythagorean.PythagoreanTheorem"
            Me.Name = "Pythagorean Theorem"
            Me.Instructions.Text = "Find the length of the side."
            ' An answer bank is enabled; EditItem updates it when an exercise is edited.
            Me.HasAnswerBank = True
        End Sub
#End Region ' Constructors

#Region " Exercise Set Subs "
        Public Overrides Sub ExerciseSetGenerate()
            ' Order matters: data first, then one exercise per value set, then each exercise's
            ' structure, before the base class finishes.
            Me.GenerateNewData()
            Me.CreateExercises()
            Me.CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub  ' ExerciseSetGenerate

        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' After opening a file, the loaded value sets become exercises without new data being
            ' generated, and RefreshStructure then formats and measures them.
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            ' The base refresh runs first; then fonts, colours, sizes and answer lines are
            ' reapplied to every exercise.
            MyBase.Refresh()
            Me.RefreshStructure()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub  ' ESet Values Changed
#End Region ' ExerciseSet Subs

#Region " Data Subs "
        Public Overrides Sub GenerateNewData()
            Dim valueSet As PythagoreanTheoremValueSet
            Dim i, tryCount, heightLow, heightHigh, widthLow, widthHigh, _
                unitLow, unitHigh As Integer
            Dim rnd As New Random
            ' Get min & max values
            widthLow = Me.MinWidth
            widthHigh = Me.MaxWidth
            heightLow = Me.MinHeight
            heightHigh = Me.MaxHeight
            ' Unit bounds are whole percentages, turned into a decimal scale factor when each
            ' value set is made.
            unitLow = Me.GetUnitValueLow
            unitHigh = Me.GetUnitValueHigh
            ' Test against elegant range
            widthLow = Math.Utilities.CheckMinValue(widthLow, widthHigh)
            heightLow = Math.Utilities.CheckMinValue(heightLow, heightHigh)

            ' Flush & repopulate arrays
            Me.ValueSets.Clear()
            ' DuplicateCount restarts at zero along with the cleared list, so it counts only
            ' duplicates from this run.
            Me.DuplicateCount = 0

            ' Each pass adds exactly one value set. The first unique draw exits the loop.
            ' Otherwise, the draw made when tryCount is 1000, the 1001st, is kept anyway and
            ' counted, after which tryCount reaches 1001 and the loop ends.
            For i = 0 To Me.NumberOfExercises - 1
                tryCount = 0
                Do
                    ' Generate a new valueSet
                    valueSet = New PythagoreanTheoremValueSet
                    ' Assign properties
                    valueSet.ShapeWidth = rnd.Next(widthLow, widthHigh + 1)
                    valueSet.ShapeHeight = rnd.Next(heightLow, heightHigh + 1)
                    ' Random.Next excludes its upper bound here. Small gives 5 to 9, that is 0.05
                    ' to 0.09; Medium gives 0.10 to 0.79; Large gives 0.80 to 1.99.
                    valueSet.ValuesAdjustment = CDec(rnd.Next(unitLow, unitHigh) * 0.01)

                    ' If not duplicate, exit loop
                    If Not Me.IsDuplicate(valueSet) Then
                        Me.ValueSets.Add(valueSet)
                        Exit Do
                        ' Otherwise try up to a thousand more times
                    Else
                        If tryCount = 1000 Then
                            Me.ValueSets.Add(valueSet)
                            Me.DuplicateCount += 1
                        End If
                        tryCount += 1
                    End If
                Loop Until tryCount > 1000
            Next i
            ' ShowDuplicates is set only when duplicates occurred; this method does not reset it
            ' otherwise.
            If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
        End Sub  'GenerateNewData

        Private Function IsDuplicate(ByVal valueSet As PythagoreanTheoremValueSet) As Boolean
            Dim i As Integer
            ' A value set is a duplicate only when width, height and adjustment all match an
            ' earlier one. The linear scan makes generation quadratic in the number of exercises.
            For i = 0 To Me.ValueSets.Count - 1
                If Me.ValueSets.Item(i).ShapeWidth = valueSet.ShapeWidth And _
                   Me.ValueSets.Item(i).ShapeHeight = valueSet.ShapeHeight And _
                   Me.ValueSets.Item(i).ValuesAdjustment = valueSet.ValuesAdjustment Then _
                    Return True
            Next i
            Return False
        End Function


        Private Function GetUnitValueLow() As Integer
            ' A UnitSize outside the three cases falls through and returns the Integer default 0,
            ' and GetUnitValueHigh does the same.
            Select Case Me.UnitSize
                Case UnitSizeEnumeration.Small
                    Return 5
                Case UnitSizeEnumeration.Medium
                    Return 10
                Case UnitSizeEnumeration.Large
                    Return 80
            End Select
        End Function

        Private Function GetUnitValueHigh() As Integer
            Select Case Me.UnitSize
                Case UnitSizeEnumeration.Small
                    Return 10
                Case UnitSizeEnumeration.Medium
                    Return 80
                Case UnitSizeEnumeration.Large
                    Return 200
            End Select
        End Function
#End Region ' Data Subs

#Region " Structure Subs "
        Public Sub CreateExercises()
            ' Clear the collection 
            Me.Items.Clear()
            Dim i As Integer
            Dim exercise As PythagoreanTheoremExercise
            ' Items is rebuilt from scratch. ExerciseIndex records position i, which EditItem
            ' later uses as the answer-bank slot.
            For i = 0 To Me.ValueSets.Count - 1
                ' Add exercise for each valueSet
                exercise = New PythagoreanTheoremExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next i
        End Sub  ' CreateExercises

        Public Sub CreateStructure()
            Dim exercise As Exercise
            ' Each exercise builds its own parts; this loop only delegates to them.
            For Each exercise In Me.Items
                exercise.CreateStructure()
            Next exercise
        End Sub
        Public Sub RefreshStructure()
            Dim exercise As PythagoreanTheoremExercise
            ' Get appearance font info and update values
            Dim font As Drawing.Font = Me.Appearance.MyFont
            ' The answer font is 70% of the appearance font with the same family and style; for
            ' example, 12 pt becomes 8.4 pt.
            Dim fontSize As Single = CSng(font.Size * 0.7)
            Dim fontAnswer As New Drawing.Font(font.FontFamily, fontSize, font.Style)
            For Each exercise In Me.Items
                ' Formatting and numbering must be applied before CalculateDimensions, because
                ' that call measures their results.
                exercise.RefreshStructureFormat(font, _
                                                fontAnswer, _
                                                Me.Appearance.MyColor, _
                                                Me.Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
                exercise.CalculateDimensions()
            Next exercise
            ' The answer font is disposed only after every exercise has been formatted.
            ' Answer-line visibility is then applied from the AnswerLine setting.
            fontAnswer.Dispose()
            Me.SetAnswerLines()
        End Sub

        Public Sub SetAnswerLines()
            Dim exercise As Exercise
            For Each exercise In Me.Items
                exercise.SetAnswerLineVisibility(Me.AnswerLine)
            Next exercise
        End Sub
#End Region ' Structure Subs

#Region " Shuffle Subs "
        ''' <summary>
        ''' Shuffles the exercises
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSet As PythagoreanTheoremValueSet
            Dim newValueSets As New TCollection(Of PythagoreanTheoremValueSet)
            Dim newExercises As New ItemCollection
            Dim scrambledArray As TCollection(Of Integer) = _
                    Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
            Dim i As Integer
            Dim exercise As Exercise
            ' Add in random order
            For i = 0 To Me.ValueSets.Count - 1
                newValueSets.Add(CType(Me.ValueSets(scrambledArray(i)).Clone, PythagoreanTheoremValueSet))
                newExercises.Add(CType(Me.Items.Item(scrambledArray(i)).Clone, Exercise))
            Next i
            ' The originals are cleared only after clones are taken. Clones of those clones are
            ' then put back, so the new lists share nothing with the temporary ones.
            Me.ValueSets.Clear()
            Me.Items.Clear()

            ' Then save locally valueSets
            For Each valueSet In newValueSets
                Me.ValueSets.Add(CType(valueSet.Clone, PythagoreanTheoremValueSet))
            Next valueSet
            ' Then save locally exercises
            For Each exercise In newExercises
                Me.Items.Add(CType(exercise.Clone, Exercise))
            Next exercise
        End Sub   ' Shuffle
#End Region ' Shuffle Subs

#Region " Read / Write XML "
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing = True Then
                Throw New ArgumentNullException("writer")
            End If
            ' The element holds general properties, then base properties, then a ValueSets wrapper
            ' with one element per value set; ReadElement reads them in the same order.
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            ' Write general properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Write base properties
            writer = MyBase.WriteElement(writer)
            ' Write exercise data
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            Dim valueSet As PythagoreanTheoremValueSet
            For Each valueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next valueSet
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing = True Then
                Throw New ArgumentNullException("writer")
            End If
            ' Options carry only the settings under an Options element, without any value sets.
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            ' Write general properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Write base properties
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            Dim subIterator As XPath.XPathNodeIterator
            ' Loaded value sets are appended without clearing ValueSets first, so this expects the
            ' empty collection of a newly constructed set.
            If iterator Is Nothing = False Then
                ' Read general properties
                XmlUtilities.ReadProperties(iterator, Me, "General")
                ' Read base properties
                MyBase.ReadElement(iterator)
                ' Read value sets
                Dim newIterator As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", _
                                                                                       "http://www.zallalor.com", True)
                ' Moves to the first ValueSets element found. Each element child of it is one
                ' value set, and that child's own element children are passed to the value set's
                ' ReadXml.
                newIterator.MoveNext()
                newIterator = newIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                If newIterator.Count > 0 Then
                    Dim valueSet As PythagoreanTheoremValueSet
                    While newIterator.MoveNext()
                        valueSet = New PythagoreanTheoremValueSet
                        subIterator = newIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                        valueSet.ReadXml(subIterator)
                        Me.ValueSets.Add(valueSet)
                    End While
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing = False Then
                ' Read general properties
                XmlUtilities.ReadProperties(iterator, Me, "General")
                ' Read base properties
                MyBase.ReadOptions(iterator)
            End If
        End Sub
#End Region 'XML Management

#Region " Edit and Clone "
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            ' Only exercise items are edited. If Edit reports a change, the answer-bank entry at
            ' the exercise's index gets its new formatted solution and True is returned; otherwise
            ' the default False is returned.
            If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As PythagoreanTheoremExercise = CType(item, PythagoreanTheoremExercise)
                If exercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone would share the value-set collection, so it is cloned separately
            ' before the inherited Clone overload finishes the copy.
            Dim newPythagoreanTheorem As PythagoreanTheorem = CType(MyClass.MemberwiseClone, PythagoreanTheorem)
            ' Create the clone
            newPythagoreanTheorem._valueSets = CType(Me.ValueSets.Clone, TCollection(Of PythagoreanTheoremValueSet))
            newPythagoreanTheorem = CType(Me.Clone(newPythagoreanTheorem), PythagoreanTheorem)
            Return newPythagoreanTheorem
        End Function
#End Region ' Edit and Clone

#End Region ' Public Subs

    End Class
End Namespace
