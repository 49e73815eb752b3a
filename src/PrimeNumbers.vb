' Defines a prime-factor exercise document. It draws random integers within a configurable range
' into value sets, computes each set's solution, wraps each in an exercise item and lays those
' items out. Generation runs GenerateNewData, SetSolutions, CreateExercises and CreateStructure in
' that order. Opening a saved document skips generation and rebuilds from the value sets that
' ReadElement loaded. ValueSets and the inherited Items collection are kept index-aligned:
' exercise i wraps value set i, and Shuffle applies one permutation to both.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties.XmlUtilities
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

Public Class PrimeNumbers
    Inherits DocData.ExerciseSet

#Region "Declarations"
    ''' <summary>
    ''' One entry per exercise, holding the drawn number and, after SetSolutions, its solution;
    ''' entry i is wrapped by the exercise at Items position i.
    ''' </summary>
    Private _valueSets As New TCollection(Of PrimeNumbersValueSet)
    ''' <summary>
    ''' Together with _rangeLow, gives a default drawing range of 1 to 99 for a new document.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

#End Region

#Region "Properties"

    Public Overloads ReadOnly Property ValueSets() As TCollection(Of PrimeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 99999999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 99999999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <Browsable(True)> _
   <PropertyValueDisplayedAsAttribute(New String() _
    {"Normal", "Balanced"})> _
   Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim p As PropertyEnumerator = Nothing
        Dim pi As PropertyEnumerator = Nothing

        p = GetInitialProperties(propGrid)

        pi = propGrid.AppendProperty(p, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pi.Property.Value.Look = New PropertyCheckboxLook()
        pi.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        pi.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Builds the "Valid values" text from the same 0 and 99999999 bounds as the validator
        ' attributes, formatted with the current culture's group separators, e.g. "0 to
        ' 99,999,999" under a comma-grouping culture.
        Dim rangeSetStart As String = (0).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeSetMiddle As String = " to "
        Dim rangeSetEnd As String = (99999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeSet As String = rangeSetStart & rangeSetMiddle & rangeSetEnd

        pi = propGrid.AppendProperty(p, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        pi.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeSet
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pi = propGrid.AppendProperty(p, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        pi.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeSet
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pi = propGrid.AppendProperty(p, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pi.Property.Value.Look = New PropertyRadioButtonLook()
        ' Makes the row as tall as the number of displayed choices (two here, Normal and
        ' Balanced), so each radio button gets its own line.
        pi.Property.HeightMultiplier = pi.Property.Value.GetDisplayedValues.Length
        pi.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        MyBase.New()
        ' ElementName is the XML element name that WriteElement opens for this document.
        ElementName = "PrimeNumbers"
        Name = "Prime Numbers"
        Instructions.Text = "List the prime factors for each number. Is the number prime?"
        HasAnswerBank = True
    End Sub

    '' Notes:
    ''
    ''      Procedure creates a new problem set
    ''      First create data list
    ''      Then, update solutions in valuesets
    ''      Then, create the item objects from data in the data list
    ''      Lastly, create the structures of the item objects

    Public Overrides Sub ExerciseSetGenerate()
        ' The order matters: solutions need the fresh numbers, exercises wrap the solved value
        ' sets, and structure needs the exercises to exist.
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''Notes:
    ''
    ''      Refreshes the collection of valuesets and creates initial
    ''      default options state data

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' No new numbers are drawn here; the value sets loaded by ReadElement are solved and
        ' turned into exercises, then RefreshStructure applies fonts, numbering and answer lines.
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
        MyBase.ExerciseSetUpdate()
    End Sub

    ''Notes:       
    ''            
    ''      Regenerates the data in the valuesets.

    Public Overrides Sub GenerateNewData()
        Dim low As Integer = Me.RangeLow
        Dim high As Integer = Me.RangeHigh
        ' low is replaced by the result of CheckMinValue against high before the digit ranges are
        ' built, so both the ranges and every draw use the adjusted low.
        low = Utilities.CheckMinValue(low, high)
        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
        Dim newNumber As Integer
        Dim isDuplicate As Boolean
        ' Starts from an empty list and a zero duplicate count so that the results of earlier runs
        ' do not carry over.
        ValueSets.Clear()
        DuplicateCount = 0
        Dim iTrysLoop As Integer
        For i As Integer = 0 To NumberOfExercises - 1
            iTrysLoop = 0
            ' Each exercise gets up to 1001 draws (iTrysLoop 0 through 1000). The first draw not
            ' yet in the list is accepted and leaves the Do loop early.
            Do
                newNumber = Utilities.GetDistributedRandomInteger(low, high, Distribution, digitRanges)
                ' Compares only against the i entries already accepted in this run. For i = 0 the
                ' body never runs and isDuplicate keeps its initial False, so the first draw is
                ' always accepted.
                For ivs As Integer = 0 To i - 1
                    If newNumber = ValueSets(ivs).NumericValue Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next
                If isDuplicate = False Then
                    Dim newValueSet As New PrimeNumbersValueSet
                    newValueSet.NumericValue = newNumber
                    ValueSets.Add(newValueSet)
                    Exit Do
                End If
                ' This is the fallback when no distinct value turned up. On the 1001st draw
                ' (iTrysLoop = 1000) the number is kept even though it repeats and DuplicateCount
                ' grows; the increment to 1001 then ends the loop, so each exercise always gets
                ' exactly one entry.
                If iTrysLoop = 1000 Then
                    Dim newValueSet As New PrimeNumbersValueSet
                    newValueSet.NumericValue = newNumber
                    ValueSets.Add(newValueSet)
                    DuplicateCount = DuplicateCount + 1
                End If
                iTrysLoop = iTrysLoop + 1
            Loop Until iTrysLoop > 1000
        Next i
        ' ShowDuplicates is only switched on here, never off, so a clean run leaves any earlier
        ' True in place.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    Private Sub SetSolutions()
        For Each valueSet As PrimeNumbersValueSet In ValueSets 'Set solutions
            valueSet.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        ' Items is rebuilt from scratch. ExerciseIndex records each exercise's position, which
        ' EditItem later uses to address the answer bank.
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim newExercise As New PrimeNumbersExercise(ValueSets.Item(i))
            newExercise.ExerciseIndex = i
            Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each se As Exercise In Items
            se.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' The factor is acquired once and applied to every exercise, so all of them share one
        ' alignment.
        Dim factor As Integer = AcquireCurrencyAlignmentFactor()
        For Each se As PrimeNumbersExercise In Items
            se.CurrencyAlignmentFactor = factor
            se.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            se.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer lines are set after the fonts are applied, because SetAnswerLines measures each
        ' exercise's answer label width.
        SetAnswerLines()
        ' Dimensions are calculated last, after the format, numbering and answer line width have
        ' all been applied.
        For Each example As PrimeNumbersExercise In Items
            example.CalculateDimensions()
        Next
    End Sub

    '(1.2) SetAnswerLines: Sets whether the answer lines are visible (exercises)
    Public Sub SetAnswerLines()
        Dim finalLen As Integer
        Dim provTotalLen As Integer
        Dim testLen As Integer
        Dim b As Boolean = AnswerLine
        ' The first pass finds the widest answer label; the second gives every exercise that width
        ' so the lines line up. With no items nothing is set, and if no width exceeds 0 the width
        ' stays 0.
        For Each e As Exercise In Items
            testLen = e.AcquireAnswerLabelWidth
            If testLen > provTotalLen Then
                provTotalLen = testLen
            End If
        Next
        finalLen = provTotalLen
        For Each e As Exercise In Items
            e.AnswerLineWidth = finalLen
            e.SetAnswerLineVisibility(b)
        Next
    End Sub

    ''Notes:
    ''
    ''      Changes to document must be synchronized with the shuffle options
    ''      in the options panel.

    Public Overrides Sub Shuffle()
        ' One scrambled index list is applied to both collections, so each value set stays paired
        ' with its exercise at the same position.
        Dim randomList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
        Dim newValueSets As New TCollection(Of PrimeNumbersValueSet)
        Dim newItems As New ItemCollection
        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken into separate lists before the originals are cleared, so clearing
            ' does not lose the items being reordered.
            newValueSets.Add(ValueSets(randomList(i)).Clone)
            newItems.Add(Items(randomList(i)).Clone)
        Next
        ValueSets.Clear()
        Items.Clear()
        For Each valueSet As PrimeNumbersValueSet In newValueSets
            ValueSets.Add(valueSet.Clone)
        Next
        For Each item As Exercise In newItems
            Items.Add(item.Clone)
        Next
    End Sub

    ''Notes:
    ''
    ''      XML output for Prime Numbers document is written here.
    ''      Conversely, XML input is written here. Style for Prime
    ''      Numbers is the nested elements.

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'New output
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' Writes this document's General properties, then the base content, then the ValueSets
        ' wrapper; ReadElement expects the ValueSets element as a descendant of the same node.
        writer = WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        'Item scope
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PrimeNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'Item scope
        writer.WriteEndElement()
        Return writer
    End Function

    ''Notes:
    ''
    ''      XML output for options portion of document
    ''      XML input is done by the base class

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        'New output
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        ' Options hold the same General properties (range and distribution) followed by the base
        ' options, all inside one Options element.
        writer = WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            Dim iter As XPathNodeIterator
            ' Takes the first ValueSets descendant. Each of its element children is one value set,
            ' and that child's own element children are handed to ReadXml.
            Dim itemIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            itemIterator.MoveNext()
            itemIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
            ' With an empty ValueSets element no value sets are added.
            If itemIterator.Count > 0 Then
                Do While itemIterator.MoveNext
                    Dim pNVS As New PrimeNumbersValueSet()
                    iter = itemIterator.Current.SelectChildren(XPathNodeType.Element)
                    pNVS.ReadXml(iter)
                    ValueSets.Add(pNVS)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Implements edit item
    ''' </summary>
    ''' <param name="item">The item in the document grid.</param>
    ''' <returns>True or false; False to cancel editor from showing.</returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' Returns True only when an exercise item's Edit reports a change. Every other path
        ' reaches the end without a Return and yields the Boolean default False, which cancels the
        ' editor.
        If Not item Is Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As PrimeNumbersExercise = DirectCast(item, PrimeNumbersExercise)
                If exercise.Edit() = True Then
                    ' ExerciseIndex selects the answer bank entry, so the bank shows the edited
                    ' exercise's new formatted solution.
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so _valueSets is replaced with a clone of the
        ' collection before the base class finishes copying its own state into the new document.
        Dim newPrimeNumbersDoc As PrimeNumbers = DirectCast(MemberwiseClone(), PrimeNumbers)
        newPrimeNumbersDoc._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of PrimeNumbersValueSet))
        newPrimeNumbersDoc = DirectCast(MyBase.Clone(newPrimeNumbersDoc), PrimeNumbers)
        Return newPrimeNumbersDoc
    End Function

#End Region

End Class
