' Builds an exercise set of random number columns for students to put in order, lets the user edit
' its options in a property grid, and saves and reloads it as XML. GenerateNewData fills ValueSets
' with one list of distinct decimals per exercise. SetSolutions then copies Grouping and Order
' into each set and calculates its solution. CreateExercises wraps each set in an exercise whose
' ExerciseIndex is its position, and CreateStructure and RefreshStructure build and lay out those
' exercises. Generation, SetupAfterOpen (after ReadElement has restored ValueSets), Shuffle and
' Clone all run these steps in this order, and ValueSets is the state they share.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports VisualHint.SmartPropertyGrid

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml.XPath
Imports System.Xml

Public Class OrderingNumbers
    Inherits DocData.ExerciseSet

#Region " Constructors "

    ''' <summary>
    ''' Sets the XML element name, the display name and the default instructions, and turns
    ''' HasAnswerBank off by default.
    ''' </summary>
    Public Sub New()

        MyBase.ElementName = "OrderingNumbers"
        MyBase.Name = "Ordering Numbers"
        Me.Instructions.Text = "Order the numbers."
        Me.HasAnswerBank = False

    End Sub

#End Region ' Constructors

    ' Public Properties
    Public ReadOnly Property ValueSets() As TCollection(Of OrderingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ' Private Data Members
    Private _valueSets As New TCollection(Of OrderingNumbersValueSet)

    ' Public Local Properties
    <Editor(GetType(Properties.Editors.EditorAddends), GetType(UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Browsable(True)> Public Property Numbers() As String
        Get
            Return _numbers
        End Get
        Set(ByVal value As String)
            _numbers = value
        End Set
    End Property
    ''' <summary>
    ''' A '|'-separated list of column lengths from which AcquireNumbers picks one entry per
    ''' exercise: the default "4" gives every column four values, and "4|6" gives each exercise four
    ''' or six at random.
    ''' </summary>
    Private _numbers As String = CType(4, String)

    <PropertyValueDisplayedAs("Mixed", _
                              "Matched"), Browsable(True)> _
    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal value As OrderingNumbersGroupingEnumeration)
            _grouping = value
        End Set
    End Property
    ''' <summary>
    ''' Mixed draws each value on its own across the whole range; Matched draws a whole column from
    ''' one digit range.
    ''' </summary>
    Private _grouping As OrderingNumbersGroupingEnumeration = OrderingNumbersGroupingEnumeration.Mixed

    <PropertyValueDisplayedAs("Least to Greatest", _
                              "Greatest to Least"), Browsable(True)> _
    Public Property [Order]() As OrderingNumbersOrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderingNumbersOrderEnumeration)
            _order = value
        End Set
    End Property
    ''' <summary>
    ''' Order is not used while drawing numbers; SetSolutions copies it into each value set before
    ''' the solution is calculated.
    ''' </summary>
    Private _order As OrderingNumbersOrderEnumeration = OrderingNumbersOrderEnumeration.LeastToGreatest

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999), Browsable(True)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    ''' <summary>
    ''' Bounds the whole-number part of each value before any decimal multiplier is applied;
    ''' GenerateNewData passes RangeLow through Utilities.CheckMinValue against this value before
    ''' use.
    ''' </summary>
    Private _rangeHigh As Integer = 999

    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999, 9999999), Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    Private _rangeLow As Integer = 100

    <PropertyValueDisplayedAs("Normal", _
                              "Balanced"), Browsable(True)> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>
    ''' Only the Mixed grouping uses this, through Utilities.GetDistributedRandomInteger; Matched
    ''' draws uniformly with Random.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

    <Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor)), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Browsable(True)> Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property
    ''' <summary>
    ''' Passed with 100 to Utilities.AcquireDecimalMultipliers. One multiplier from that array
    ''' scales each value in Mixed, or the whole column in Matched.
    ''' </summary>
    Private _decimals As String = CType(0, String)

#Region " IFileItem Interface "

    ''' <summary>
    ''' Adds this set's rows between the base GetInitialProperties and GetFinalProperties calls, so
    ''' local options sit among the inherited ones. Each row binds to a property of this object by
    ''' its name string, so renaming a property means changing the string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim e As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        e = Me.GetInitialProperties(propGrid)

        ' Local Properties
        p = propGrid.AppendProperty(e, PropertyIdEnumeration.General, _
        "Numbers", Me, "Numbers", "")
        ' Most rows carry the ExerciseSetGenerate tag; Order alone carries ExerciseSetUpdate,
        ' which matches ExerciseSetUpdate re-running SetSolutions on the existing value sets
        ' without drawing new numbers.
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of values in each column of numbers."

        p = propGrid.AppendProperty(e, PropertyIdEnumeration.RadioButton, _
       "Grouping", Me, "Grouping", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' One row height per displayed value, so a two-choice radio list such as Mixed/Matched
        ' gets a height of 2.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Sets the grouping format for the columns of numbers. The " & _
                                   "numbers in a matched column will be in the same place-value grouping. " & _
                                   "Numbers in a mixed column will be from any place-value grouping within the " & _
                                   "selected range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, PropertyIdEnumeration.RadioButton, _
       "Order", Me, "Order", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Sets the direction the numbers will be ordered in."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' Mirrors the PropertyValidator bounds on RangeHigh and RangeLow, formatted with group
        ' separators for the current culture, e.g. "-9,999,999 to 9,999,999" in English cultures.
        Dim strMinRange As String = (-9999999).ToString("N0", CultureInfo.CurrentCulture)
        Dim strRangeDivider As String = " to "
        Dim intMaxRange As Integer = 9999999
        Dim strRange As String = strMinRange & strRangeDivider & intMaxRange.ToString("N0", CultureInfo.CurrentCulture)

        p = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, PropertyIdEnumeration.RadioButton, _
        "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Determines whether numbers have a normal or balanced " & _
                                   "distribution of values across the selected range."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e, 8001, "Decimals", Me, "Decimals", "")
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the number of decimal places in the numbers."

        ' Inherited Properties
        Me.GetFinalProperties(propGrid)

    End Sub

#End Region ' IFileItem Interface

#Region " IExerciseSet Interface "

    ''' <summary>
    ''' Draws fresh numbers and rebuilds everything from them. SetSolutions runs before
    ''' CreateExercises so the exercises wrap value sets whose solutions are already calculated, and
    ''' the base call comes last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Unlike ExerciseSetGenerate, this skips GenerateNewData, so the value sets read by
    ''' ReadElement are kept. RefreshStructure then applies the current appearance and numbering
    ''' settings.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Set the solutions and configure the structure 
        ' after this object has been deserialized from
        ' an xml stream.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Runs after the base refresh so the exercises pick up any font or colour the base class
        ' has just changed.
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Keeps the existing numbers and exercises; it only recalculates solutions from the
        ' current Grouping and Order, then reformats.
        Me.SetSolutions()
        Me.RefreshStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Builds one OrderingNumbersValueSet per exercise. Each attempt fills tcolValues with a column
    ''' of distinct values, then rejects the column if an earlier set is equal to it. After 1001
    ''' attempts the last column is kept anyway and counted in DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim intRangeLow As Integer = RangeLow
        Dim intRangeHigh As Integer = RangeHigh
        Dim decMultipliers() As Decimal = Utilities.AcquireDecimalMultipliers(Decimals, 100)
        ' Holds one column length per exercise, indexed by intX below.
        Dim intColumn() As Integer = Me.AcquireNumbers(Numbers)
        Dim decMultiplier As Decimal
        Dim intDecimals As Integer
        intRangeLow = Utilities.CheckMinValue(intRangeLow, intRangeHigh)
        Dim tcolDigitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(intRangeLow, intRangeHigh)

        Dim intX, intY, intZ As Integer
        Dim dblValue, dblMin As Decimal
        Dim tcolValues As New TCollection(Of Decimal)
        Dim bolDuplicate As Boolean
        Dim bolDuplicateSet As Boolean
        Dim intCounter, intCounter2 As Integer
        Dim intLow, intHigh As Integer
        Dim intMinRange, intMaxRange, intRndSubSet As Integer

        ' Generation replaces every earlier set, and DuplicateCount is reset so ShowDuplicates
        ' below reflects only this run.
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        Dim rand As New Random
        For intX = 0 To NumberOfExercises - 1
            intCounter = 0
            Do

                ' First reset the collection
                tcolValues.Clear()

                If Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    ' Each slot gets its own distributed draw and its own multiplier, so one
                    ' column can mix place-value groupings and decimal places.
                    For intY = 0 To intColumn(intX) - 1
                        bolDuplicate = False
                        ' Up to 21 draws per slot. If every draw equals a value already in the
                        ' column, nothing is added for this slot and the column ends up shorter
                        ' than intColumn(intX).
                        For intCounter2 = 0 To 20
                            dblMin = Utilities.GetDistributedRandomInteger(intRangeLow, intRangeHigh, Distribution, tcolDigitRanges)
                            decMultiplier = decMultipliers(Utilities.GetRandomCounter100())
                            intDecimals = Utilities.GetNumberOfDecimalPlaces(decMultiplier)
                            ' Duplicates are compared after scaling, so two draws that scale to
                            ' the same decimal count as a clash.
                            dblValue = dblMin * decMultiplier

                            If tcolValues.Count > 0 Then
                                ' Exit For stops at the first match, so bolDuplicate ends True
                                ' only when some earlier value equals dblValue.
                                For intZ = 0 To tcolValues.Count - 1
                                    If dblValue = tcolValues(intZ) Then
                                        bolDuplicate = True
                                        Exit For
                                    Else
                                        bolDuplicate = False
                                    End If
                                Next
                            End If
                            If Not bolDuplicate Then
                                tcolValues.Add(dblValue)
                                Exit For
                            End If
                        Next 'intCounter2
                    Next 'intY

                Else
                    intLow = intRangeLow
                    intHigh = intRangeHigh

                    ' Get the general min and max for the column of numbers
                    intRndSubSet = rand.Next(tcolDigitRanges.Count)
                    intMinRange = CInt(tcolDigitRanges.Item(intRndSubSet).Min)
                    If intMinRange > intLow And intMinRange < intHigh Then
                        intLow = intMinRange
                    End If
                    intMaxRange = CInt(tcolDigitRanges.Item(intRndSubSet).Max)
                    If intMaxRange < intHigh And intMaxRange > intLow Then
                        intHigh = intMaxRange
                    End If

                    ' One multiplier for the whole column, so every value in it has the same
                    ' number of decimal places.
                    decMultiplier = decMultipliers(Utilities.GetRandomCounter100())
                    intDecimals = Utilities.GetNumberOfDecimalPlaces(decMultiplier)

                    For intY = 0 To intColumn(intX) - 1
                        bolDuplicate = False
                        For intCounter2 = 0 To 20
                            ' Random.Next excludes its upper bound, so adding 1 makes intHigh
                            ' itself reachable.
                            dblValue = CDec(rand.Next(intLow, intHigh + 1))
                            dblValue = dblValue * decMultiplier

                            If tcolValues.Count > 0 Then
                                For intZ = 0 To tcolValues.Count - 1
                                    If dblValue = tcolValues(intZ) Then
                                        bolDuplicate = True
                                        Exit For
                                    Else
                                        bolDuplicate = False
                                    End If
                                Next
                            End If
                            If Not bolDuplicate Then
                                tcolValues.Add(dblValue)
                                Exit For
                            End If
                        Next 'intCounter2
                    Next 'intY
                End If

                ' Enforce uniqueness across the exercise set.
                For intY = 0 To intX - 1
                    ' Only sets already accepted for earlier exercises are compared. For the first
                    ' exercise this loop does not run, and bolDuplicateSet keeps its initial
                    ' False.
                    If ValueSets.Item(intY).IsEqual(tcolValues) Then
                        bolDuplicateSet = True
                        Exit For
                    Else
                        bolDuplicateSet = False
                    End If
                Next

                If Not bolDuplicateSet Then
                    Dim localVS As New OrderingNumbersValueSet
                    localVS.Copy(tcolValues)
                    ' DecimalPlaces takes intDecimals from the last multiplier drawn for this
                    ' column.
                    localVS.DecimalPlaces = intDecimals
                    Me.ValueSets.Add(localVS)
                    Exit Do
                Else
                    ' On the final allowed attempt, a repeated set is kept so the exercise still
                    ' gets data, and it is counted. intCounter then passes 1000 and ends the loop.
                    If intCounter = 1000 Then
                        Dim localVS As New OrderingNumbersValueSet
                        localVS.Copy(tcolValues)
                        localVS.DecimalPlaces = intDecimals
                        Me.ValueSets.Add(localVS)
                        Me.DuplicateCount += 1
                    End If
                End If

                intCounter += 1
            Loop Until intCounter > 1000
        Next

        ' ShowDuplicates is only ever set True here, never cleared.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Splits the list on '|' and picks one entry uniformly for each of NumberOfExercises slots;
    ''' CInt throws if the chosen entry is not numeric.
    ''' </summary>
    Private Function AcquireNumbers(ByVal range As String) As Integer()

        Dim objRand As New Random
        Dim chrSeparator As Char = "|"c
        Dim numbers() As String = range.Split(chrSeparator)
        Dim intMax As Integer = numbers.Length
        Dim intRndSubSet As Integer
        Dim intX As Integer
        Dim intNumbers() As Integer = New Integer(0 To Me.NumberOfExercises - 1) {}

        For intX = 0 To intNumbers.Length - 1
            intRndSubSet = objRand.Next(0, intMax)
            intNumbers(intX) = CInt(numbers(intRndSubSet))
        Next

        Return intNumbers
    End Function

    ''' <summary>
    ''' Solutions depend on Grouping and Order at the time of the call, so this must run again after
    ''' either one changes.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As OrderingNumbersValueSet In Me.ValueSets
            vs.Grouping = Me.Grouping
            vs.Order = Me.Order
            vs.CalculateSolution()
        Next vs
    End Sub

    Public Sub CreateExercises()

        Me.Items.Clear()
        For intX As Integer = 0 To Me.ValueSets.Count - 1
            Dim localEX As New OrderingNumbersExercise(Me.ValueSets.Item(intX))
            ' ExerciseIndex is the position in ValueSets, which EditItem later uses to address the
            ' answer bank.
            localEX.ExerciseIndex = intX
            Me.Items.Add(localEX)
        Next intX
    End Sub

    Public Sub CreateStructure()
        For Each ex As Exercise In Me.Items
            ex.CreateStructure()
        Next ex
    End Sub

    ''' <summary>
    ''' The For Each casts every item to OrderingNumbersExercise, so Items must hold only that type.
    ''' </summary>
    Public Sub RefreshStructure()

        ' Refresh the ID at the top of the exercise
        For Each ex As OrderingNumbersExercise In Me.Items
            ex.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next ex

        ' After changing the structure we must adjust
        ' the physical dimensions and margins of the
        ' controls.
        For Each ex As OrderingNumbersExercise In Me.Items
            ex.CalculateDimensions()
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim vsNew As New TCollection(Of OrderingNumbersValueSet)
        Dim item As New ItemCollection
        ' Used as a permutation: new position X takes the set at intIndices(X), so indices 2, 0, 1
        ' move the third set to the front.
        Dim intIndices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For X As Integer = 0 To Me.ValueSets.Count - 1
            vsNew.Add(CType(Me.ValueSets.Item(intIndices(X)).Clone(), OrderingNumbersValueSet))
            item.Add(CType(Me.Items.Item(intIndices(X)).Clone(), Exercise))
        Next X

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each line As OrderingNumbersValueSet In vsNew
            Me.ValueSets.Add(CType(line.Clone(), OrderingNumbersValueSet))
        Next line

        For Each ex As Exercise In item
            Me.Items.Add(CType(ex.Clone, Exercise))
        Next ex

        ' Rebuild the exercises so each one wraps its entry in ValueSets.
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
    End Sub

#End Region ' IExerciseSet Interface

#Region " IFileItem Members "

    ''' <summary>
    ''' Writes the General properties, then the base class content, then a ValueSets element with
    ''' one child per set, all in the same namespace; ReadElement looks for that ValueSets element
    ''' and its children.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' Signal the exit if necessary
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Add additional local properties here that need
        ' to be saved to this document.
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Iterate through the inherited classes
        writer = MyBase.WriteElement(writer)

        ' Add additional local properties here
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        ' Store the values
        For Each vs As OrderingNumbersValueSet In Me.ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement() 'valueSets

        ' Close the main element
        writer.WriteEndElement()
        Return writer

    End Function

    ''' <summary>
    ''' Saves only the General properties and inherited options, without any value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' Signal the exit if necessary
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Add additional local properties here that need
        ' to be saved to this document.
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Iterate through the inherited classes
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() 'options element

        Return writer

    End Function

    ''' <summary>
    ''' Restores the properties, then appends one new OrderingNumbersValueSet for each child element
    ''' of ValueSets, passing that element's children to ReadXml. Solutions and exercises are built
    ''' later by SetupAfterOpen. A Nothing iterator leaves the object unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Iterate through the inherited classes
            MyBase.ReadElement(iterator)

            ' Get the structure
            Dim xpn, xpn2 As XPathNodeIterator
            ' With matchSelf True, the search also matches the current node itself; MoveNext
            ' positions on the first ValueSets element found.
            xpn = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            xpn.MoveNext()
            xpn = xpn.Current.SelectChildren(XPathNodeType.Element)
            If xpn.Count > 0 Then

                Dim vs As OrderingNumbersValueSet
                Do While xpn.MoveNext
                    vs = New OrderingNumbersValueSet
                    xpn2 = xpn.Current.SelectChildren(XPathNodeType.Element)
                    vs.ReadXml(xpn2)
                    Me.ValueSets.Add(vs)
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: the General properties first, then the inherited options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)


        If iterator IsNot Nothing Then

            ' Add additional local properties here that need
            ' to be saved to this document.
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

            ' Iterate through the inherited classes
            MyBase.ReadOptions(iterator)

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when an OrderingNumbersExercise reports an edit, after replacing the
    ''' answer-bank entry at its ExerciseIndex with its new formatted solution. Otherwise the
    ''' function falls through and returns False. CType throws for an exercise item of any other
    ''' class.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim localEx As OrderingNumbersExercise
                localEx = CType(item, OrderingNumbersExercise)
                If localEx.Edit Then
                    ' Change the answer in the answer bank
                    Me.AnswerBank.ChangeAnswerBank(localEx.ExerciseIndex, localEx.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone leaves the copy sharing this object's collection, so _valueSets is
        ' replaced with a clone before the copy goes to the Clone(os) overload.
        Dim os As OrderingNumbers = CType(MyBase.MemberwiseClone(), OrderingNumbers)
        os._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of OrderingNumbersValueSet))

        os = CType(Me.Clone(os), OrderingNumbers)
        ' The copy's exercises are rebuilt on its own value sets, as Shuffle does, so an edit of a
        ' copied exercise is the one that the copy saves.
        os.CreateExercises()
        os.CreateStructure()
        os.RefreshStructure()

        Return os

    End Function

#End Region ' IFileItem Members

End Class ' OrderingNumbers
