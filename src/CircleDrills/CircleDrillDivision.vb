' Generates and keeps a set of circle division drills: each value set holds a target and ten
' distinct numbers drawn from a chosen range, and each becomes one exercise in the item list. The
' properties set the target, range, distribution, decimal places and drawn size, and they are
' shown in a property grid. ExerciseSetGenerate runs in a fixed order: draw numbers, compute the
' division solutions, build the exercises, then build their structure. After an open, the
' exercises are rebuilt from the value sets read from XML rather than from newly drawn ones.
' Shuffle, Clone and the XML methods keep ValueSets and Items paired by index.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace CircleDrills
    Public Class CircleDrillDivision
        Inherits DocData.ExerciseSet

#Region "Members"
        ''' <summary>
        ''' One value set per exercise; CreateExercises builds item i from value set i, so the two
        ''' collections stay index-aligned.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of CircleDrillValueSet)
#End Region

#Region "Properties"
        Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of CircleDrillValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        Private _target As Decimal = 10
        <Browsable(True)> _
        Public Property Target() As Decimal
            Get
                Return _target
            End Get
            Set(ByVal value As Decimal)
                _target = value
            End Set
        End Property

        Private _rangeHigh As Integer = 20
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property
        Private _rangeLow As Integer = 1
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property
        Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
        <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
        Public Property Distribution() As Enums.DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As Enums.DistributionEnumeration)
                _distribution = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the decimal-places setting as text, starting as "0"; GenerateNewData passes it as
        ''' the Decimals argument of AcquireDecimalMultipliers.
        ''' </summary>
        Private _decimals As String = 0
        <Browsable(True), Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property Decimals() As String
            Get
                Return _decimals
            End Get
            Set(ByVal value As String)
                _decimals = value
            End Set
        End Property
        ''' <summary>
        ''' Drawn size, in the units the grid comment gives; it is used only in RefreshStructure,
        ''' not in number generation.
        ''' </summary>
        Private _circleDrillDisplaySize As Integer = 300
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {100, 700})> _
        Public Property CircleDrillDisplaySize() As Integer
            Get
                Return _circleDrillDisplaySize
            End Get
            Set(ByVal value As Integer)
                _circleDrillDisplaySize = value
            End Set
        End Property
        ''' <summary>
        ''' Builds the grid entries in three steps: base entries first, then this class's six
        ''' entries under the enumerator the base returns, then the derived entries.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pEn As PropertyEnumerator = Nothing
            Dim pe As PropertyEnumerator = Nothing
            Dim sMinRange As String
            Dim sMaxRange As String
            Dim iRange As Integer
            'start with the base class properties
            pEn = GetInitialProperties(propGrid)

            ' Builds the range text shown in the Target comment with current-culture grouping, for
            ' example "-9,999 to 9,999" under an English culture.
            sMinRange = (-9999).ToString("N0", CultureInfo.CurrentCulture)
            sMaxRange = " to "
            iRange = 9999
            sMaxRange += iRange.ToString("N0", CultureInfo.CurrentCulture)
            pe = propGrid.AppendProperty(pEn, Enums.PropertyIdEnumeration.General, "Target Number", Me, "Target", "")
            ' The grid validator allows -9999 to 9999 for Target, which is wider than the -999 to
            ' 999 attribute limits on the range properties.
            pe.Property.Value.Validator = New PropertyValidatorMinMax(New Decimal(-9999), New Decimal(9999))
            ' Tagged so that a change calls for regenerating the numbers, because the target is
            ' copied into each value set when data is generated.
            pe.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Sets the target value in the center of the circle. Decimal values are allowed. Valid range: " & sMinRange & sMaxRange

            ' Rebuilds the range text as -999 to 999 to match the validator attributes on
            ' RangeHigh and RangeLow; Range Low reuses the same two strings.
            iRange = -999
            sMinRange = iRange.ToString("N0", CultureInfo.CurrentCulture)
            sMaxRange = " to "
            iRange = 999
            sMaxRange += iRange.ToString("N0", CultureInfo.CurrentCulture)
            pe = propGrid.AppendProperty(pEn, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
            pe.Property.Comment = "Sets the high end of the value range. Valid range: " & sMinRange & sMaxRange
            pe.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(pEn, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
            pe.Property.Comment = "Sets the low end of the value range. Valid range: " & sMinRange & sMaxRange
            pe.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

            ' The Distribution entry is drawn as radio buttons, one for each displayed value.
            pe = propGrid.AppendProperty(pEn, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New PropertyRadioButtonLook
            ' Sets the row height to the number of displayed values, so each radio option gets its
            ' own line, two for the two display strings on the property.
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            pe.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

            pe = propGrid.AppendProperty(pEn, 8001, "Decimals", Me, "Decimals", "")
            pe.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = "Sets the number of decimal places in each number."

            ' Drill Diameter has a DocumentRefresh tag rather than a generate tag, because
            ' changing the size affects only the layout in RefreshStructure and not the numbers.
            pe = propGrid.AppendProperty(pEn, Enums.PropertyIdEnumeration.UpDownButton5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = "Sets the diameter of the circle drill in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."
            'then the derived class properties
            GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Sets the element name used as the XML tag in WriteElement, two exercises by default, and
        ''' no answer bank.
        ''' </summary>
        Public Sub New()
            Me.ElementName = "CircleDrills.CircleDrillDivision"
            Me.Name = "Circle Drills Division"
            Me.NumberOfExercises = 2
            Me.Instructions.Text = "Divide."

            Me.HasAnswerBank = False
        End Sub
        ''' <summary>
        ''' The order is needed: solutions need value sets, exercises are built from value sets with
        ''' their solutions, and structure is built on the exercises just created.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub
        ''' <summary>
        ''' No new numbers are drawn here; the value sets loaded by ReadElement are reused,
        ''' solutions are recomputed, and exercises are rebuilt and formatted for display.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)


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
        ''' Only solutions are recomputed, so existing numbers and exercises are kept.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub
        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises sets of ten numbers each, trying to keep the
        ''' numbers within one set distinct.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' If the low is more than the high value, switch them. 
            Dim iMinRange As Integer = Me.RangeLow
            Dim iMaxRange As Integer = Me.RangeHigh
            ' Only the low bound is reassigned by the check; the high bound stays as read from
            ' RangeHigh.
            iMinRange = Math.Utilities.CheckMinValue(iMinRange, iMaxRange)

            ' declare
            Dim DigitRanges As MyCollections.TCollection(Of Math.DigitRange) = Math.Utilities.SetRanges(iMinRange, iMaxRange)
            Dim bNoNewDuplicate As Boolean
            Dim dNewValue As Decimal
            ' This array is declared once for all value sets and emptied at the start of each.
            ' ReDim Preserve allocates a new array, so the array already passed to AddValues is
            ' not altered.
            Dim dDuplicateIgnoreRanges() As Decimal = Nothing
            Dim adMultipliers() As Decimal
            ' The multiplier table built from the Decimals setting; each drawn integer is scaled
            ' by an entry picked at a random index.
            adMultipliers = Math.Utilities.AcquireDecimalMultipliers(Me.Decimals, 100)

            ' Clear any existing value sets.
            Me.ValueSets.Clear()
            ' Set the initial value for the duplicate count.
            Me.DuplicateCount = 0

            ' One pass per exercise; every set starts with an empty list of accepted numbers, so
            ' duplicates are checked only within a set and not across sets.
            For iValueSets As Integer = 0 To Me.NumberOfExercises - 1
                ' Add a new value set.
                Dim epvs As New CircleDrillValueSet
                epvs.Target = Me.Target
                dDuplicateIgnoreRanges = Nothing
                ' Add all ten numbers
                For iNewValues As Integer = 0 To 9
                    ' Set the initial condition for an acceptable new value number.
                    bNoNewDuplicate = True
                    ' Up to 101 draws (0 to 100) for each slot; the first draw not already in the
                    ' set is kept.
                    For iAttempts As Integer = 0 To 100
                        ' Set a new value.
                        dNewValue = Math.Utilities.GetDistributedRandomInteger(iMinRange, iMaxRange, Distribution, DigitRanges)
                        ' Incorporate decimals if selected.
                        dNewValue = dNewValue * adMultipliers(Math.Utilities.GetRandomCounter100())
                        ' check to see if already exists
                        If Not IsDuplicate(dNewValue, dDuplicateIgnoreRanges) Then
                            ' add new number to the duplicate ignore range
                            ReDim Preserve dDuplicateIgnoreRanges(iNewValues)
                            ' The array grows by one for each slot, so after the third number it
                            ' holds three values and at the end it holds ten.
                            dDuplicateIgnoreRanges(iNewValues) = dNewValue
                            ' acceptable number has been acquired.
                            bNoNewDuplicate = False
                            Exit For
                        End If
                    Next
                    ' If all 101 draws were duplicates, the last draw is stored anyway, so a
                    ' narrow range, such as 1 to 5 with no decimals, yields repeated numbers
                    ' rather than a short set.
                    If bNoNewDuplicate Then
                        ' add new number to the duplicate ignore range
                        ReDim Preserve dDuplicateIgnoreRanges(iNewValues)
                        dDuplicateIgnoreRanges(iNewValues) = dNewValue
                    End If
                Next
                ' add number to value set
                epvs.AddValues(dDuplicateIgnoreRanges)
                ' add value set to collection
                Me.ValueSets.Add(epvs)
            Next
        End Sub
        ''' <summary>
        ''' Compares for exact Decimal equality; with a Nothing array, as before the first number of
        ''' a set, nothing matches and the function returns the default False.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal newValue As Decimal, ByVal values() As Decimal) As Boolean
            If values IsNot Nothing Then
                For i As Integer = 0 To values.Length - 1
                    If newValue = values(i) Then Return True
                Next

            End If
        End Function
        ''' <summary>
        ''' The operation is set to Division before CalculateSolution, so a solution is never
        ''' computed with another operation.
        ''' </summary>
        Private Sub SetSolutions()
            For Each evs As CircleDrillValueSet In Me.ValueSets
                evs.Operation = Enums.OperationsEnumeration.Division
                evs.CalculateSolution()
            Next
        End Sub
        ''' <summary>
        ''' Clears Items and adds one exercise per value set, with ExerciseIndex equal to its
        ''' position; EditItem later uses that index to find the answer-bank entry.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()
            For iExerciseCount As Integer = 0 To Me.ValueSets.Count - 1
                ' Create the exercise and add it to the item collection.
                Dim ex As New CircleDrillExercise(Me.ValueSets(iExerciseCount), Enums.OperationsEnumeration.Division)
                ex.ExerciseIndex = iExerciseCount
                Me.Items.Add(ex)
            Next
        End Sub
        Public Sub CreateStructure()
            ' Every item is treated as an Exercise here, so Items must hold only exercises when
            ' this runs.
            For Each x As Items.Exercise In Me.Items
                x.CreateStructure()
            Next
        End Sub
        Public Sub RefreshStructure()
            ' Every item is cast to CircleDrillExercise, which holds true for the items
            ' CreateExercises adds.
            For Each ex As CircleDrillExercise In Me.Items
                ' For the CircleDrillExercise, assign the drill size, font and colors for the tile characters.
                ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
                ' Assign the font and color for the exercise number.
                ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
                ' Dimensions are calculated last, after the format, size and number font are
                ' applied, because they may depend on all three.
                ex.CalculateDimensions()
            Next

        End Sub

        ''' <summary>
        ''' Reorders value sets and exercises with one shared permutation, so the value set and
        ''' exercise at each index still belong together.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim newValueSets As New MyCollections.TCollection(Of CircleDrillValueSet)
            Dim newItems As New Items.ItemCollection
            Dim scrambledIntegers As MyCollections.TCollection(Of Integer) = _
                   Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
            For i As Integer = 0 To Me.ValueSets.Count - 1
                newValueSets.Add(CType(Me.ValueSets.Item( _
                       scrambledIntegers.Item(i)).Clone, CircleDrillValueSet))
                ' Uses the same scrambled index as the value set, so Items must have as many
                ' entries as ValueSets.
                newItems.Add(CType(Me.Items.Item( _
                       scrambledIntegers.Item(i)).Clone, Items.Exercise))
            Next
            ' Clear the existing value sets and exercises.
            Me.ValueSets.Clear()
            Me.Items.Clear()
            ' Add the working collections to the original collections.
            For Each vs As CircleDrillValueSet In newValueSets
                ' Each entry is cloned again when it is put back, so the stored objects are not
                ' the ones held by the temporary lists.
                Me.ValueSets.Add(CType(vs.Clone, CircleDrillValueSet))
            Next
            For Each ex As Items.Exercise In newItems
                Me.Items.Add(CType(ex.Clone, Items.Exercise))
            Next
        End Sub
#End Region

#Region "xml Methods"
        ''' <summary>
        ''' Writes one element named by ElementName that holds the General properties, then the base
        ''' content, then a ValueSets wrapper with one child per value set.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            ' Uses the same namespace URI as the outer element; ReadElement searches for ValueSets
            ' in that namespace.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each vs As CircleDrillValueSet In Me.ValueSets
                writer = vs.WriteXml(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function
        ''' <summary>
        ''' Writes only the option settings (General properties and base options), without value
        ''' sets, inside an Options element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads properties and base content, then adds one value set for each child element of the
        ''' first ValueSets descendant found.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ' retrieve non-base properties
            Dim iteratorSub1 As XPathNodeIterator
            ' The final True includes the current node in the search; the MoveNext below positions
            ' the iterator on the first match before its children are selected.
            Dim i As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            i.MoveNext()
            i = i.Current.SelectChildren(XPathNodeType.Element)
            ' Read value sets are added to whatever ValueSets already holds; nothing is cleared
            ' first.
            If i.Count > 0 Then
                While i.MoveNext
                    Dim evs As New CircleDrillValueSet
                    iteratorSub1 = i.Current.SelectChildren(XPathNodeType.Element)
                    ' Each value set reads from the iterator over its own child elements, not the
                    ' value-set element itself.
                    evs.ReadXml(iteratorSub1)
                    Me.ValueSets.Add(evs)
                End While
            End If
        End Sub
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

#End Region
#Region "Editing"
        ''' <summary>
        ''' Returns True only when the item is an exercise and its Edit call reports a change; in
        ''' every other case the function returns the default False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If item IsNot Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim ex As CircleDrillExercise = CType(item, CircleDrillExercise)
                If ex.Edit Then
                    ' Refresh answer bank.
                    Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End Function
#End Region
#Region "Clone"
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies field references, so _valueSets is replaced with a cloned
            ' collection to keep the copy from sharing value sets with this instance.
            Dim lelem As CircleDrillDivision = CType(Me.MemberwiseClone, CircleDrillDivision)
            lelem._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of CircleDrillValueSet))
            ' The base Clone finishes copying the inherited parts into the same new object.
            lelem = CType(MyBase.Clone(lelem), CircleDrillDivision)
            Return lelem
        End Function
#End Region
    End Class

End Namespace
