Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates an exercise set which asks the reader to add pairs of numbers which 
    ''' add up to a common sum. The pairs of numbers are presented as slices of a pie 
    ''' and the completed exercise can be cut apart to make a new kind of card game.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class CircleDrillAddition
        Inherits ExerciseSet

#Region " Objects "

        ''' <summary>
        ''' Holds one value set per exercise. CreateExercises pairs ValueSets(i) with Items(i), and
        ''' Shuffle reorders both with the same permutation, so the two lists must keep the same
        ''' count and order.
        ''' </summary>
        Private _valueSets As New TCollection(Of CircleDrillValueSet)

#End Region

#Region " Properties "

        Public ReadOnly Property ValueSets() As TCollection(Of CircleDrillValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' This is a Decimal, unlike the integer range bounds. Its -9999 to 9999 limit is attached
        ''' in GetProperties rather than by an attribute.
        ''' </summary>
        Private _target As Decimal = 10
        <Browsable(True)> _
        Public Property Target() As Decimal
            Get
                Return _target
            End Get
            Set(ByVal Value As Decimal)
                _target = Value
            End Set
        End Property

        Private _rangeHigh As Integer = 20
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal Value As Integer)
                _rangeHigh = Value
            End Set
        End Property

        Private _rangeLow As Integer = 1
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal Value As Integer)
                _rangeLow = Value
            End Set
        End Property

        Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
        <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
        Public Property Distribution() As Enums.DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal Value As Enums.DistributionEnumeration)
                _distribution = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text and passed to AcquireDecimalMultipliers whenever new data is generated.
        ''' </summary>
        Private _decimals As String = CStr(0)
        <Browsable(True), _
        Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(UITypeEditor)), _
        TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property Decimals() As String
            Get
                Return _decimals
            End Get
            Set(ByVal Value As String)
                _decimals = Value
            End Set
        End Property

        ''' <summary>
        ''' Measured in hundredths of an inch, so the default 300 draws a circle 3 inches across. In
        ''' the grid it is tagged DocumentRefresh, while the other options here are tagged
        ''' ExerciseSetGenerate.
        ''' </summary>
        Private _circleDrillDisplaySize As Integer = 300
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 100, 700)> _
        Public Property CircleDrillDisplaySize() As Integer
            Get
                Return _circleDrillDisplaySize
            End Get
            Set(ByVal Value As Integer)
                _circleDrillDisplaySize = Value
            End Set
        End Property

#End Region

#Region " Overrides "

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This event is responsible setting up the <see cref="SmartPropertyGrid" /> when 
        '''     it is needed to display the item that inherits this interface.
        ''' </summary>
        ''' <param name="propGrid">The <see cref="SmartPropertyGrid" /> which displays 
        ''' the properties of this item.</param>
        ''' <remarks>
        ''' This event is responsible setting up the <see cref="SmartPropertyGrid" /> when 
        ''' it is needed to display the item that inherits this interface. This is 
        ''' done by enumerating the items properties and setting up the categories.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            ' get the categories needed for this item
            Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim eProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            ' GetInitialProperties must run before any AppendProperty call, because the appends
            ' use the enumerator it returns. GetFinalProperties runs after the last one.
            e = Me.GetInitialProperties(propGrid)

            ' set the properties
            Dim rangeLabel As String = (-9999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
                " to " & (9999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
            ' The label uses the "N0" format in the current culture, giving "-9,999 to 9,999"
            ' under en-US.
            eProp = propGrid.AppendProperty(e, Enums.PropertyIdEnumeration.General, "Target Number", Me, "Target", "")
            ' The validator takes Decimal bounds to match the Decimal Target property.
            eProp.Property.Value.Validator = New VisualHint.SmartPropertyGrid.PropertyValidatorMinMax(CType(-9999, Decimal), CType(9999, Decimal))
            eProp.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
            eProp.Property.Comment = "Sets the target value in the center of the circle. " & _
                "Decimal values are allowed. Valid range: " & rangeLabel

            rangeLabel = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
               " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
            eProp = propGrid.AppendProperty(e, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
            eProp.Property.Comment = "Sets the high end of the value range. Valid range: " & rangeLabel
            eProp.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
            eProp = propGrid.AppendProperty(e, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
            eProp.Property.Comment = "Sets the low end of the value range. Valid range: " & rangeLabel
            eProp.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

            eProp = propGrid.AppendProperty(e, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
            eProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            eProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Gives one row per displayed choice. With the two labels "Normal" and "Balanced" the
            ' row is twice the normal height, so both radio buttons show.
            eProp.Property.HeightMultiplier = eProp.Property.Value.GetDisplayedValues.Length
            eProp.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across " & _
                "the selected range."
            eProp.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

            eProp = propGrid.AppendProperty(e, 8001, "Decimals", Me, "Decimals", "")
            eProp.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
            eProp.Property.Comment = "Sets the number of decimal places in each number."

            eProp = propGrid.AppendProperty(e, Enums.PropertyIdEnumeration.UpDownButton5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
            eProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            eProp.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            eProp.Property.Comment = "Sets the diameter of the circle drill in 100's of an inch " & _
                "(25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

            ' send the categories off 
            Me.GetFinalProperties(propGrid)

        End Sub

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()

            ' set the basic settings
            Me.ElementName = "CircleDrills.CircleDrillAddition"
            Me.Name = "Circle Drills Addition"
            ' A new set defaults to two circles and no answer bank. ElementName is written as the
            ' XML element name by WriteElement.
            Me.NumberOfExercises = 2
            Me.Instructions.Text = "Add."
            Me.HasAnswerBank = False

        End Sub

#End Region

#Region " Methods "

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Generates new data and sets up the exercises in the Items collection 
        '''     based on the values in the ValueSets object.
        ''' </summary>
        ''' <remarks>
        ''' Each CircleDrillExercise pulls from its own 
        ''' <see cref="CircleDrillValueSet">CircleDrillValueSet</see> within the 
        ''' <see cref="TCollection">ValueSets</see> object. The number of 
        ''' exercises depends on the NumberOfExercises property.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub ExerciseSetGenerate()
            ' Order matters here. ValueSets are filled first, solutions are computed from them,
            ' Items are built from ValueSets, and structure is built on the new Items. The base
            ' call runs last.
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub
        
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Recalculates the solutions from the <see cref="TCollection">ValueSets</see> 
        '''     and rebuilds the exercises after a document has been opened.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' The data comes from the file, so GenerateNewData is skipped. RefreshStructure
            ' applies fonts, colors and diameter to the rebuilt Items.
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method sets up the CircleDrillExercise 
        '''     with the appearance attributes such as font, indentation, alignment, 
        '''     formatting and refresh characteristics.
        ''' </summary>
        ''' <remarks>
        ''' Additionally the <see cref="CircleDrillDisplaySize">CircleDrillDisplaySize</see> 
        ''' is also set up and CalculateDimensions called in case the CircleDrillDisplaySize 
        ''' was updated.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     The <see cref="ExerciseSetUpdate">ExerciseSetUpdate</see> method sets the 
        '''     solutions based on the values in the ValueSets object before calling the 
        '''     method in the base class.
        ''' </summary>
        ''' <remarks>
        ''' The purpose of the overriden <see cref="ExerciseSetUpdate">ExerciseSetUpdate</see> 
        ''' is to ensure the solutions to problems are recalculated after the <see cref="TCollection">ValueSets</see>
        ''' values have been updated. It then calls the method in the base class.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub ExerciseSetUpdate()
            ' Only solutions are recomputed here; Items are not rebuilt.
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method creates the data needed to generate a unit of CircleDrillAddition 
        '''     items.
        ''' </summary>
        ''' <remarks>
        ''' The method goes through the process of determining which values the problem 
        ''' will hold. The solutions in the <see cref="TCollection">ValueSets</see>
        ''' property will be determined by this method. This method is called by the 
        ''' <see cref="ExerciseSetGenerate">ExerciseSetGenerate</see> method.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub GenerateNewData()

            ' set ranges
            Dim lowValue As Integer = RangeLow
            Dim highValue As Integer = RangeHigh
            Dim uniqueValue As Boolean
            Dim valueDecimal As Decimal
            ' existingValues is emptied at the start of each circle. ReDim Preserve always
            ' allocates a new array, so the array already passed to AddValues is not overwritten.
            Dim existingValues As Decimal() = Nothing
            Dim ranges As TCollection(Of DigitRange)

            ' Ranges are built from the checked low bound, so CheckMinValue must run first.
            lowValue = CheckMinValue(lowValue, highValue)
            ranges = SetRanges(lowValue, highValue)

            ' read decimal values
            Dim decimalValues() As Decimal = AcquireDecimalMultipliers(Decimals, 100)

            ' generate the value sets
            ValueSets.Clear()
            Me.DuplicateCount = 0

            Dim i, it As Integer
            ' Builds NumberOfExercises circles, each with ten slices (it runs from 0 to 9).
            For i = 0 To Me.NumberOfExercises - 1

                Dim temp As New CircleDrillValueSet
                temp.Target = Target
                existingValues = Nothing

                ' generate each slice in the circle
                For it = 0 To 9

                    ' make sure there are no duplicates.
                    uniqueValue = True

                    Dim t As Integer
                    ' Allows up to 101 tries to find a value not already in the array.
                    For t = 0 To 100

                        valueDecimal = GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)
                        ' Each random integer is scaled by one of the multipliers from
                        ' AcquireDecimalMultipliers, picked by GetRandomCounter100. The list was
                        ' requested with 100 entries for this indexing.
                        valueDecimal = valueDecimal * decimalValues(GetRandomCounter100())

                        If Not IsDuplicate(valueDecimal, existingValues) Then

                            ' Grows the array to it + 1 entries so that slot it holds this slice.
                            ReDim Preserve existingValues(it)
                            existingValues(it) = valueDecimal
                            uniqueValue = False
                            Exit For

                        End If

                    Next

                    ' uniqueValue is still True only when every try was a duplicate. The last try
                    ' is then kept anyway, so a range and decimal setting with fewer than ten
                    ' distinct values produces repeated slices.
                    If uniqueValue Then

                        ReDim Preserve existingValues(it)
                        existingValues(it) = valueDecimal

                    End If

                Next


                ' existingValues holds exactly ten values at this point.
                temp.AddValues(existingValues)
                ValueSets.Add(temp)

            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method returns true if the new value passed to it matches one of 
        '''     the values passed in the array.
        ''' </summary>
        ''' <param name="newValue">The value to be compared against the values that 
        ''' already exist.</param>
        ''' <param name="values">The values to compare the new value against.</param>
        ''' <remarks>
        ''' Running the method will return true if the new value matches any of the 
        ''' values passed in the values array.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Private Overloads Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean

            ' A Nothing array counts as no match, so the first slice of the first circle is always
            ' accepted. The function returns False when nothing matches. Decimal equality is
            ' numeric, so 2.0 and 2 match.
            If values IsNot Nothing Then

                Dim d As Integer
                For d = 0 To values.Length - 1

                    If newValue = values(d) Then Return True

                Next

            End If

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method sets the solutions in the 
        '''     <see cref="TCollection">ValueSets</see> object.
        ''' </summary>
        ''' <remarks>
        ''' The purpose of this method is to set up the solutions in the 
        ''' <see cref="TCollection">ValueSets</see> object.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Private Sub SetSolutions()

            Dim vset As CircleDrillValueSet
            For Each vset In ValueSets

                ' Operation is set to Addition on every set, including sets read from a file, before the
                ' solution is recalculated.
                vset.Operation = Enums.OperationsEnumeration.Addition
                vset.CalculateSolution()

            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Populates the <see cref="ItemCollection">Items</see> with new 
        ''' <see cref="CircleDrillExercise">CircleDrillExercises</see>.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub CreateExercises()

            ' Discards the existing exercises. Each new one wraps the value set at the same index.
            Items.Clear()

            Dim i As Integer
            For i = 0 To ValueSets.Count - 1

                Dim excOne As New CircleDrillExercise(ValueSets(i), Enums.OperationsEnumeration.Addition)

                ' ExerciseIndex records the position in ValueSets. EditItem uses it to pick the
                ' answer bank entry.
                excOne.ExerciseIndex = i
                Items.Add(excOne)

            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method sets up the physical attributes of each
        '''     <see cref="Exercise">Exercise</see>. The 
        '''     <see cref="ExerciseStructure">structure</see> and alignment 
        '''     are set here.
        ''' </summary>
        ''' <remarks>
        ''' The meat of the method is located inside of each individual 
        ''' <see cref="Exercise">Exercise's</see>  CreateStructure 
        ''' method. This method primarily initializes the CreateStructure 
        ''' method for each item in the <see cref="ItemCollection">Items</see> 
        ''' collection.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Sub CreateStructure()

            Dim exc As Exercise
            For Each exc In Items

                exc.CreateStructure()

            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This method is called when the 
        '''     <see cref="ExerciseFormatting">format</see> or 
        '''     <see cref="ExerciseNumber">numbering</see> 
        '''     property is changed.
        ''' </summary>
        ''' <remarks>
        ''' This method process the format and numbering methods in the 
        ''' <see cref="CircleDrillExercise">CircleDrillExercise</see>. The font, bold, 
        ''' italic, underline and color are updated whenever these properties are 
        ''' changed.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Sub RefreshStructure()

            Dim exc As CircleDrillExercise
            ' The typed loop variable casts each item, so Items must contain only
            ' CircleDrillExercise objects or the cast throws InvalidCastException.
            For Each exc In Items

                exc.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
                exc.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                ' Runs after the format call so the dimensions reflect the new
                ' CircleDrillDisplaySize.
                exc.CalculateDimensions()

            Next

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Shuffles the problems in the <see cref="Items">Items</see> collection.
        ''' </summary>
        ''' <remarks>
        '''     This method randomly shuffles the data in a 
        '''     <see cref="DocData.ExerciseSet">ExerciseSet</see>. In a 
        '''     <see cref="Items.CircleDrillExercise">CircleDrillExercise</see> 
        '''     the data comes from two sources. The 
        '''     value from the <see cref="TCollection">ValueSets</see> property 
        '''     holds the target numbers which are then set up in the 
        '''     <see cref="Items.CircleDrillExercise">CircleDrillExercise</see> 
        '''     objects.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub Shuffle()

            ' random generator
            Dim valueScrambled As TCollection(Of Integer)
            Dim newValueSet As New TCollection(Of CircleDrillValueSet)
            Dim newItemCollection As New ItemCollection
            Dim currentIndex As Integer

            ' One permutation indexes both lists, keeping each exercise next to its value set.
            ' Items must have at least as many entries as ValueSets, which holds after
            ' CreateExercises.
            valueScrambled = GetScrambledIntegers(ValueSets.Count)

            For currentIndex = 0 To ValueSets.Count - 1

                newValueSet.Add(CType(ValueSets.Item(valueScrambled.Item(currentIndex)).Clone, CircleDrillValueSet))
                newItemCollection.Add(CType(Items.Item(valueScrambled.Item(currentIndex)).Clone, Items.Exercise))

            Next

            ' insert new indexes
            ValueSets.Clear()
            ' The originals are cleared only after all clones have been taken from them.
            Items.Clear()

            ' move all of the value sets to the new value set
            Dim csValue As CircleDrillValueSet
            For Each csValue In newValueSet

                ValueSets.Add(CType(csValue.Clone, CircleDrillValueSet))

            Next

            ' move all of the exercises to the new item collection
            Dim exc As Items.Exercise
            For Each exc In newItemCollection

                Items.Add(CType(exc.Clone, Items.Exercise))

            Next

        End Sub

#Region " Read/Write Methods "

#Region " WriteXml "

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Saves the object to a XmlTextWriter object.
        ''' </summary>
        ''' <param name="writer">The 
        ''' <see cref="Systems.Xml.XmlTextWriter">XmlTextWriter</see> to write to.</param>
        ''' <returns>A <see cref="Systems.Xml.XmlTextWriter">XmlTextWriter</see> with 
        ''' the output data from the object.</returns>
        ''' <remarks>
        '''     Save the object to a XmlTextWriter object. The XmlTextWriter holds the 
        '''     information in XML form.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' element name
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            ' properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            ' write the base properties
            writer = MyBase.WriteElement(writer)

            ' save ValueSets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            ' Each set writes its own child element inside ValueSets. ReadElement reads every
            ' child element of the first ValueSets element back as one set.
            Dim vset As CircleDrillValueSet
            For Each vset In ValueSets

                writer = vset.WriteXml(writer)

            Next

            writer.WriteEndElement()

            ' Closes the element opened with ElementName, after the base class and ValueSets have
            ' written inside it.
            writer.WriteEndElement()

            Return writer

        End Function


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

#End Region

#Region " ReadXml "

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Loads the object from a XPathNodeIterator object.
        ''' </summary>
        ''' <param name="iterator">The iterator that represents the object that will 
        '''     fill the new data object.</param>
        ''' <remarks>
        '''     This function takes the iterator and converts it into a new data 
        '''     object.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then
                Exit Sub
            End If

            ' set the general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            ' set up ValueSets
            Dim valueIterator, evIterator As System.Xml.XPath.XPathNodeIterator
            ' Selects descendants named ValueSets in the namespace WriteElement used, including
            ' the current node itself. Only the first match is read.
            valueIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueIterator.MoveNext()
            evIterator = valueIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If evIterator.Count > 0 Then

                While evIterator.MoveNext()

                    Dim vset As New CircleDrillValueSet
                    valueIterator = evIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    vset.ReadXml(valueIterator)
                    ' Sets are appended; ValueSets is not cleared first.
                    ValueSets.Add(vset)

                End While

            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator Is Nothing Then
                Exit Sub
            End If

            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End Sub

#End Region

        ''' <summary>
        ''' Returns False when item is Nothing, is not an exercise, or Edit returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

            If item IsNot Nothing Then

                If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then

                    ' CType throws InvalidCastException if an item of type Exercise is not a
                    ' CircleDrillExercise.
                    Dim exc As CircleDrillExercise = CType(item, CircleDrillExercise)

                    If exc.Edit() Then

                        ' The answer bank entry at this exercise's index is replaced with the
                        ' newly formatted solution.
                        AnswerBank.ChangeAnswerBank(exc.ExerciseIndex, exc.AcquireFormattedSolution())
                        Return True

                    End If

                End If

            End If

        End Function

#End Region

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Overridden Cloning method.
        ''' </summary>
        ''' <remarks>
        ''' This is the same version of cloning that is used in the entire program 
        ''' as well as the <see cref="ZallaLor.MathResourceStudio">Math Resource Studio.</see> 
        ''' first cloning is done by the MemberWiseClone method that is native to .NET, 
        ''' which just does a shallow copy. Then each 
        ''' <see cref="ZallaLor.MathResourceStudio.MyCollections.TCollection">TCollection</see> 
        ''' is cloned. At this point there should not be any more collections that 
        ''' are cloned on down below since each object after this one are primitives.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function Clone() As Object

            ' MemberwiseClone copies field references, so the copy shares the same _valueSets
            ' collection until the next step replaces it with a clone.
            Dim copy As CircleDrillAddition = CType(Me.MemberwiseClone, CircleDrillAddition)

            ' copy shallow
            copy._valueSets = CType(ValueSets.Clone, TCollection(Of CircleDrillValueSet))

            ' do deep items
            copy = CType(Clone(copy), CircleDrillAddition)

            Return copy

        End Function

#End Region

    End Class

End Namespace
