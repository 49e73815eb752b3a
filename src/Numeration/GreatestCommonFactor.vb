' Builds and maintains a set of greatest-common-factor exercises. GenerateNewData draws random
' pairs within RangeLow to RangeHigh into _valueSets, SetSolutions copies the IncludeOneAndNumber
' setting onto each pair and computes its answer, CreateExercises wraps each pair in an exercise
' item, and CreateStructure and RefreshStructure build and lay out those items. _valueSets is the
' shared state that generation, shuffling, XML reading and writing and cloning all work on, while
' Items holds the exercises built from it. Range and distribution grid entries are tagged
' ExerciseSetGenerate, whose override redraws all data; IncludeOneAndNumber is tagged
' ExerciseSetUpdate, whose override only recomputes solutions.
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.DocData
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Properties

Namespace Numeration
Public Class GreatestCommonFactor : Inherits ExerciseSet

    ''' <summary>
    ''' Holds one pair per exercise in exercise order; CreateExercises and Shuffle rely on Items
    ''' matching it position for position, so both must keep the same length and order.
    ''' </summary>
    Private _valueSets As New TCollection(Of GreatestCommonFactorValueSet)
    ''' <summary>
    ''' Defaults give a 10 to 100 range; the grid validators allow 1 to 999, but the setters do not
    ''' check that low stays below high, so GenerateNewData passes both through
    ''' Utilities.CheckMinValue before use.
    ''' </summary>
    Private _rangeHigh As Integer = 100
    Private _rangeLow As Integer = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' The pairs do not read this directly; SetSolutions copies it onto every value set before each
    ''' solution is calculated.
    ''' </summary>
    Private _includeOneAndNumber As Boolean = True

    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 999)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    <System.ComponentModel.Browsable(True)> _
    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal Value As Boolean)
            _includeOneAndNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Every entry is appended under propEnum, the parent returned by GetInitialProperties, and
    ''' GetFinalProperties is called only after all of this set's entries are in place.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim propEnum, currEnum As PropertyEnumerator

        propEnum = GetInitialProperties(propGrid)

        currEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Answer Lines", _
                                           Me, "AnswerLine", "")
        currEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        currEnum.Property.Value.Look = New PropertyCheckboxLook
        currEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        currEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

        'Range High
        Dim lowerRange As String = 1.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeDivider As String = " to "
        Dim upperRange As String = 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ' Built from the same 1 and 999 bounds the validators on RangeHigh and RangeLow use, with
        ' current-culture grouping, so under en-US the comment reads "1 to 999".
        Dim allowedRange As String = lowerRange & rangeDivider & upperRange

        currEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        currEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & allowedRange
        currEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        currEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        currEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & allowedRange
        currEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, _
                                           "Distribution", "")
        currEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        currEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Set to the number of displayed values, two for the Normal and Balanced labels, so the
        ' grid row is tall enough for every radio button.
        currEnum.Property.HeightMultiplier = _
            currEnum.Property.Value.GetDisplayedValues.Length
        currEnum.Property.Comment = _
            "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        currEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        currEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Include 1 and Number", _
                                           Me, "IncludeOneAndNumber", "")
        currEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        currEnum.Property.Value.Look = New PropertyCheckboxLook
        ' Tagged as an update rather than a generate because changing it does not need new pairs;
        ' the ExerciseSetUpdate override only reruns SetSolutions on the existing ones.
        currEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        currEnum.Property.Comment = "Sets whether 1 and the original number are included in the factors."

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ' ElementName is the name WriteElement uses for this set's XML element.
        ElementName = "Numeration.GreatestCommonFactor"
        Name = "Greatest Common Factor"
        Instructions.Text = "Find the greatest common factor."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Solutions are set before exercises are created so the pairs already carry their answers when
    ''' each exercise is built from one.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No new data is drawn here: _valueSets already holds the pairs loaded by ReadElement, and
    ''' solutions, exercises and layout are rebuilt from them.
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

    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#Region " Generate Data "
    ''' <summary>
    ''' Fills _valueSets with NumberOfExercises pairs, each drawn within the checked range and then
    ''' rounded down to a multiple of one shared prime so most pairs share a factor above 1.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim x As Integer
        Dim val1 As Integer, val2 As Integer
        Dim loops As Integer
        Dim retries As Integer
        Dim index1 As Integer
        Dim valueSet As GreatestCommonFactorValueSet
        Dim lowValue As Integer = RangeLow
        Dim rangeCol As TCollection(Of DigitRange)
        Dim highValue As Integer = RangeHigh

        'Check for invalid range specs
        lowValue = Utilities.CheckMinValue(lowValue, highValue)

        'Set the Ranges
        rangeCol = Utilities.SetRanges(lowValue, highValue)

        'Generate a collection of random exercises and check that the same valueset is not used twice.
        _valueSets.Clear()
        ' Reset here so the count only covers this run; it is raised each time a duplicate is
        ' accepted below.
        DuplicateCount = 0
        For x = 0 To NumberOfExercises - 1
            retries = 0
            loops = 0
            ' Each exercise gets at most 1001 passes: retries counts rejected zero or equal pairs
            ' and caps at 200, loops counts every pass, and only a pair not already stored ends
            ' the loop early.
            Do
                valueSet = New GreatestCommonFactorValueSet
                val1 = Utilities.GetDistributedRandomInteger(lowValue, _
                                                       highValue, _
                                                       Distribution, _
                                                       rangeCol)
                val2 = Utilities.GetDistributedRandomInteger(lowValue, _
                                                       highValue, _
                                                       Distribution, _
                                                       rangeCol)

                'To skew greatest common factor towards interesting results, 
                'divide one or both values by a random prime number then multiply back
                index1 = Utilities.GetRandomInteger(0, 5)

                ' For example, index1 = 2 with draws 47 and 83 gives 45 and 80, both multiples of
                ' 5, so their greatest common factor is 5 rather than 1. Rounding down can drop
                ' below lowValue (10 with divisor 7 becomes 7) or reach 0 when a draw is smaller
                ' than the divisor.
                Select Case index1
                    Case 0			   'Divide and multiply by 2
                        val1 = (val1 \ 2) * 2
                        val2 = (val2 \ 2) * 2
                    Case 1			   'Divide and multiply by 3
                        val1 = (val1 \ 3) * 3
                        val2 = (val2 \ 3) * 3
                    Case 2			   'Divide and multiply by 5
                        val1 = (val1 \ 5) * 5
                        val2 = (val2 \ 5) * 5
                    Case 3			   'Divide and multiply by 7
                        val1 = (val1 \ 7) * 7
                        val2 = (val2 \ 7) * 7
                    Case 4			   'Divide and multiply by 11
                        val1 = (val1 \ 11) * 11
                        val2 = (val2 \ 11) * 11
                End Select

                ' Once retries reaches 200 this test no longer rejects, so a zero or equal pair
                ' can still be stored if the range keeps producing them.
                If (val1 = 0 Or val2 = 0 Or val1 = val2) AndAlso retries < 200 Then
                    'Reject zero or equal values up to 200 times per exercise
                    retries += 1
                Else
                    valueSet.Value1 = val1
                    valueSet.Value2 = val2

                    'Has this exercise valueset already been accepted?
                    If Not IsDuplicate(valueSet) Then
                        _valueSets.Add(valueSet)
                        Exit Do
                    End If

                    ' Reached only on the pass where loops is 1000; the duplicate is stored and
                    ' counted, and the increment below makes loops 1001 so the Loop While test
                    ' ends the attempts.
                    If loops = 1000 Then
                        'Accept the duplicate after 1000 attempts.
                        _valueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If

                loops += 1
            Loop While loops <= 1000
        Next

        ' ShowDuplicates is only ever set to True here; a later run with no duplicates leaves it
        ' unchanged.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Comparison is ordered, so (12, 18) and (18, 12) are not duplicates. It scans every accepted
    ''' pair, so generation cost grows with the square of NumberOfExercises.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As GreatestCommonFactorValueSet) As Boolean
        For x As Integer = 0 To _valueSets.Count - 1
            If (_valueSets.Item(x).Value1 = valueSet.Value1) And _
                (_valueSets.Item(x).Value2 = valueSet.Value2) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Needed whenever pairs are replaced or IncludeOneAndNumber changes; ExerciseSetGenerate,
    ''' SetupAfterOpen and ExerciseSetUpdate each call it before relying on solutions.
    ''' </summary>
    Private Sub SetSolutions()
        For Each _valueSet As GreatestCommonFactorValueSet In _valueSets
            _valueSet.IncludeOneAndNumber = IncludeOneAndNumber
            _valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' ExerciseIndex records each exercise's position, which EditItem later uses as the answer bank
    ''' index.
    ''' </summary>
    Public Sub CreateExercises()
        'Generate exercises from the valuesets.
        Dim x As Integer
        Dim exercise As GreatestCommonFactorExercise

        Me.Items.Clear()
        For x = 0 To _valueSets.Count - 1
            exercise = New GreatestCommonFactorExercise(_valueSets.Item(x))
            exercise.ExerciseIndex = x
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Items is read as plain Exercise here, so every item in the collection has its own
    ''' CreateStructure called.
    ''' </summary>
    Public Sub CreateStructure()
        Dim it As Exercise

        For Each it In Items
            it.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formatting and numbering come first, answer line widths next, then each item's dimensions,
    ''' and SetMaxWidths last so it works on widths from this pass.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim currencyOffset As Integer
        Dim ex As GreatestCommonFactorExercise

        'Popuate the collection with the structure for each item. This is
        'separated from Generate New Data in order to allow the number format to
        'be easily changed by the end user.
        currencyOffset = AcquireCurrencyAlignmentFactor()

        ' Each element of Items is converted to GreatestCommonFactorExercise as the loop runs, so
        ' an item of another type would raise an InvalidCastException.
        For Each ex In Items
            ex.CurrencyAlignmentFactor = currencyOffset
            ex.RefreshStructureFormat(Me.Appearance.MyFont, _
                                      Me.Appearance.MyColor, _
                                      Me.Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                     Me.Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each ex In Items
            ex.CalculateDimensions()
        Next

        SetMaxWidths()
    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest values, factors and solution parts across all items,
    ''' the second writes those maxima back so the columns line up; for value widths 30, 45 and 38
    ''' every item gets 45. With no items nothing is changed.
    ''' </summary>
    Private Sub SetMaxWidths()
        Dim ex As GreatestCommonFactorExercise
        Dim currMaxFactorsWidth As Integer
        Dim currMaxSolutionWidth As Integer
        Dim currMaxValuesWidth As Integer

        For Each ex In Items
            If (ex.MaxValuesWidth > currMaxValuesWidth) Then
                currMaxValuesWidth = ex.MaxValuesWidth
            End If

            If (ex.MaxFactorsWidth > currMaxFactorsWidth) Then
                currMaxFactorsWidth = ex.MaxFactorsWidth
            End If

            If (ex.MaxSolutionWidth > currMaxSolutionWidth) Then
                currMaxSolutionWidth = ex.MaxSolutionWidth
            End If
        Next

        For Each ex In Items
            ex.MaxValuesWidth = currMaxValuesWidth
            ex.MaxFactorsWidth = currMaxFactorsWidth
            ex.MaxSolutionWidth = currMaxSolutionWidth
        Next
    End Sub

    ''' <summary>
    ''' Every item gets the largest answer label width, so answer lines start at the same place;
    ''' with no items the loops do nothing.
    ''' </summary>
    Public Sub SetAnswerLines()
		Dim Item As Exercise
		Dim width As Integer
		Dim currentWidth As Integer
		Dim showAnswerLine As Boolean = AnswerLine

		For Each Item In Items
			'Determine the maximum answer label width among items to make the
            'answer labels align between items. 
			width = Item.AcquireAnswerLabelWidth
			If width > currentWidth Then
				currentWidth = width
			End If
		Next

		For Each Item In Items
			Item.AnswerLineWidth = currentWidth
			Item.SetAnswerLineVisibility(showAnswerLine)
		Next
    End Sub

#End Region

    ''' <summary>
    ''' Applies one random order to both _valueSets and Items, so position k in each still refers to
    ''' the same pair; with an order of 2, 0, 1 the third pair and its exercise move to the front.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim AcceptedItems As New TCollection(Of GreatestCommonFactorValueSet)
        Dim RejectedItems As New ItemCollection
        Dim ScrambledIntegers As TCollection(Of Integer)
        Dim index As Integer
        Dim valueset As GreatestCommonFactorValueSet
        Dim item As Exercise

        ScrambledIntegers = Utilities.GetScrambledIntegers(_valueSets.Count)
        For index = 0 To _valueSets.Count - 1
            ' The same scrambled index selects from both collections, keeping each pair aligned
            ' with the exercise built from it.
            AcceptedItems.Add(DirectCast(_valueSets(ScrambledIntegers(index)).Clone, GreatestCommonFactorValueSet))
            RejectedItems.Add(DirectCast(Items(ScrambledIntegers(index)).Clone, Exercise))
        Next

        _valueSets.Clear()
        Items.Clear()

        For Each valueset In AcceptedItems
            _valueSets.Add(DirectCast(valueset.Clone, GreatestCommonFactorValueSet))
        Next

        For Each item In RejectedItems
            Items.Add(DirectCast(item.Clone, Exercise))
        Next

        ' The exercises are built again on the shuffled value sets, so each one shows and edits
        ' the pair in _valueSets.
        CreateExercises()
        CreateStructure()
        RefreshStructure()
    End Sub

#Region " XML "
    ''' <summary>
    ''' Writes General-category properties, then the base content, then a ValueSets element holding
    ''' each pair in order; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Returns the XML element, filled with the attributes.
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        Dim valueSet As GreatestCommonFactorValueSet

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet In _valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Returns the document options element, filled with the attributes.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Reads properties and base content first, then appends one value set per child of the first
    ''' ValueSets element found, in document order, for SetupAfterOpen to build exercises from.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        'Overloads to also read Data element
        Dim child As XPathNodeIterator
        Dim nodes1 As XPathNodeIterator

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        nodes1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the first ValueSets match; its element children are the saved pairs, and the
        ' children of each are handed to ReadXml.
        nodes1.MoveNext()
        nodes1 = nodes1.Current.SelectChildren(XPathNodeType.Element)

        If nodes1.Count > 0 Then
            While nodes1.MoveNext
                Dim _valueSet As New GreatestCommonFactorValueSet
                child = nodes1.Current.SelectChildren(XPathNodeType.Element)
                _valueSet.ReadXml(child)

                _valueSets.Add(_valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

    ''' <summary>
    ''' Only exercise items are edited. When the editor reports a change, the answer bank entry at
    ''' the exercise's ExerciseIndex is replaced with its new formatted solution; in every other
    ''' case the function returns its default value, False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As GreatestCommonFactorExercise = DirectCast(item, GreatestCommonFactorExercise)
            If exercise.Edit Then
                'Add the solution to the Exercise Set's AnswerBank.
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so _valueSets is cloned on the next line to give the
        ' copy its own collection before the inherited Clone(copy) overload is applied.
        Dim copy As GreatestCommonFactor = DirectCast(MemberwiseClone(), GreatestCommonFactor)
        copy._valueSets = DirectCast(_valueSets.Clone(), TCollection(Of GreatestCommonFactorValueSet))
        copy = DirectCast(Me.Clone(copy), GreatestCommonFactor)
        Return copy
    End Function
End Class
End Namespace
