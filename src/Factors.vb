' Builds a worksheet of "list the factors" exercises from random whole numbers drawn within a
' configurable range. GenerateNewData fills ValueSets, and SetSolutions pushes the
' IncludeOneAndNumber option into each value set before it calculates its solution.
' CreateExercises then wraps each value set in a FactorsExercise, CreateStructure builds each
' exercise's layout, and RefreshStructure applies fonts, answer lines and dimensions. After a file
' is opened, ReadElement restores the saved numbers and SetupAfterOpen rebuilds everything except
' the numbers. Options and values are written to XML in the same order they are read back.
Option Strict On
Option Explicit On
Option Infer Off

Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class Factors
    Inherits ExerciseSet

    Public ReadOnly Property ValueSets() As TCollection(Of FactorsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' Not ReadOnly, because Clone assigns the copy its own collection built from
    ''' ValueSets.Clone().
    ''' </summary>
    Private _valueSets As New TCollection(Of FactorsValueSet)

    '---Options---
    ' rangeHigh
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    ''' <summary>
    ''' The setters do not check RangeLow against RangeHigh. GenerateNewData passes both to
    ''' Utilities.CheckMinValue before drawing numbers.
    ''' </summary>
    Private _rangeHigh As Integer = 99

    ' rangeLow
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    Private _rangeLow As Integer = 1

    ' distribution
    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

    ' includeOneAndNumber
    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property IncludeOneAndNumber() As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property
    ''' <summary>
    ''' SetSolutions copies this flag onto every value set. Its grid entry is tagged
    ''' ExerciseSetUpdate rather than ExerciseSetGenerate, unlike the range and distribution
    ''' options.
    ''' </summary>
    Private _includeOneAndNumber As Boolean = True


    '---Public Methods---
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        ' Local Variables
        Dim rangeString As String
        Dim pe As PropertyEnumerator = Nothing
        Dim np As PropertyEnumerator = Nothing

        ' The options appended below sit under the enumerator returned by GetInitialProperties.
        ' GetFinalProperties runs last, so these entries appear between the base class's leading
        ' and trailing properties.
        pe = GetInitialProperties(propGrid)
        np = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        np.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        np.Property.Value.Look = New PropertyCheckboxLook()
        np.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        np.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Uses the same 0 and 9999 bounds as the PropertyValidatorMinMax attributes on RangeHigh
        ' and RangeLow, so the help text and the validation must be changed together.
        rangeString = (0).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", CultureInfo.CurrentCulture)

        np = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        np.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        np.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        np = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        np.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        np.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        np = propGrid.AppendProperty(pe, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        np.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        np.Property.Value.Look = New PropertyRadioButtonLook()
        ' One row per displayed value: the two strings from the PropertyValueDisplayedAs attribute
        ' give a height multiplier of 2, one line per radio button.
        np.Property.HeightMultiplier = np.Property.Value.GetDisplayedValues().Length
        np.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        np.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        np = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Include 1 and Number", Me, "IncludeOneAndNumber", "")
        np.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        np.Property.Value.Look = New PropertyCheckboxLook()
        np.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        np.Property.Comment = "Sets whether 1 and the original number are included in the factors."

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
        ElementName = "Factors"
        Name = "Factors"

        Instructions.Text = "List the factors for each number."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: values must exist before solutions are calculated, exercises wrap the value
    ''' sets, and structures are built on those exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No GenerateNewData here, so the numbers restored by ReadElement are kept, while solutions,
    ''' exercises and structures are rebuilt from them.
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
    ''' Only the solutions are recalculated from the current IncludeOneAndNumber. No new numbers are
    ''' drawn and no exercises are rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()

        ' Local Variables
        Dim rangeMin, rangeMax, countExists, newValue As Integer
        Dim digitRanges As TCollection(Of DigitRange)
        Dim uniqueness As Boolean

        ' Find smaller of the RangeLow/RangeHigh
        rangeMin = RangeLow
        rangeMax = RangeHigh
        rangeMin = Utilities.CheckMinValue(rangeMin, rangeMax)

        ' Set the digit ranges
        digitRanges = Utilities.SetRanges(rangeMin, rangeMax)

        ' Clear the values
        ValueSets.Clear()

        ' Reset duplicate count for user alert
        DuplicateCount = 0

        ' Get the first values
        For i As Integer = 0 To NumberOfExercises - 1
            ' Initialize CountExists
            countExists = 0

            ' Get random numeric value
            Do
                ' Drawn afresh on every pass, so a duplicate simply triggers another draw.
                newValue = Utilities.GetDistributedRandomInteger(rangeMin, rangeMax, Distribution, digitRanges)

                ' Check for uniqueness
                For j As Integer = 0 To i - 1
                    If newValue = ValueSets.Item(j).NumericValue Then
                        uniqueness = True
                        Exit For
                    Else
                        uniqueness = False
                    End If
                Next

                ' If unique, break out of do loop
                If Not uniqueness Then
                    Dim valueSet As New FactorsValueSet()
                    valueSet.NumericValue = newValue
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' After 1000 rejected draws the duplicate is accepted and counted. Raising
                    ' countExists to 1001 then ends the Do loop. For example, with a range of 1 to
                    ' 5 and 10 exercises, the last five each take 1001 draws, and DuplicateCount
                    ' ends at 5.
                    If countExists = 1000 Then
                        Dim valueSet As New FactorsValueSet()
                        valueSet.NumericValue = newValue
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                    countExists += 1
                End If
            Loop Until countExists > 1000
        Next

        ' Show duplicates?
        If DuplicateCount > 0 Then
            ' Only ever set to True here, never cleared, so clearing it is left to other code.
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Must run after any change to IncludeOneAndNumber and after ValueSets is refilled, or
    ''' solutions go stale.
    ''' </summary>
    Private Sub SetSolutions()
        ' Calculate the solutions
        For Each value As FactorsValueSet In ValueSets
            value.IncludeOneAndNumber = IncludeOneAndNumber
            value.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        ' Rebuilt from scratch. ExerciseIndex records the position in ValueSets, which EditItem
        ' uses to update the answer bank.
        Items.Clear()

        For index As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New FactorsExercise(ValueSets.Item(index))
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        ' Create the exercise structure for each exercise
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim currencyAlignmentFactor As Integer

        ' Set currency alignment
        currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()
        ' The For Each casts every item to FactorsExercise, so Items must contain only that type.
        For Each element As FactorsExercise In Items
            element.CurrencyAlignmentFactor = currencyAlignmentFactor
            element.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            element.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Add the answer line
        SetAnswerLines()

        ' Set the dimensions for each exercise
        For Each element As FactorsExercise In Items
            element.CalculateDimensions()
        Next
    End Sub

    Public Sub SetAnswerLines()
        ' max starts at 0, and every exercise gets the widest label width. For example, labels of
        ' 40, 65 and 50 give all three exercises a line width of 65.
        Dim answerLabelWidth, max As Integer
        Dim currentExercise As Exercise
        Dim answerLineVisibility As Boolean

        ' Get values for page
        answerLineVisibility = AnswerLine

        ' Find the longest answerlabel
        For Each currentExercise In Items
            answerLabelWidth = currentExercise.AcquireAnswerLabelWidth()
            If answerLabelWidth > max Then max = answerLabelWidth
        Next

        ' Set values for all of the exercises
        For Each currentExercise In Items
            currentExercise.AnswerLineWidth = max
            currentExercise.SetAnswerLineVisibility(answerLineVisibility)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim tempSortIndex As TCollection(Of Integer)
        Dim tempSelectionSets As New TCollection(Of FactorsValueSet)
        Dim tempSelectionExercises As New ItemCollection

        ' Get new order and set collections to old order
        tempSortIndex = Utilities.GetScrambledIntegers(ValueSets.Count)
        For index As Integer = 0 To ValueSets.Count - 1
            tempSelectionSets.Add(DirectCast(ValueSets(tempSortIndex(index)).Clone(), FactorsValueSet))
            tempSelectionExercises.Add(DirectCast(Items(tempSortIndex(index)).Clone(), Exercise))
        Next

        ' Now clear and reset collections in new order
        ValueSets.Clear()
        Items.Clear()
        For Each temp As FactorsValueSet In tempSelectionSets
            ValueSets.Add(DirectCast(temp.Clone(), FactorsValueSet))
        Next
        For Each temp As Exercise In tempSelectionExercises
            Items.Add(DirectCast(temp.Clone(), Exercise))
        Next
    End Sub

    Public Overloads Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        ' Write Properties
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' Options are written first, then the base properties, then a ValueSets element with one
        ' child per value set. ReadElement reads them back in this same sequence.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the base properties
        writer = MyBase.WriteElement(writer)

        ' Create and write the list values
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueset As FactorsValueSet In ValueSets
            writer = valueset.WriteXml(writer)
        Next
        writer.WriteEndElement() ' End valuesets

        writer.WriteEndElement() ' End factors
        Return writer
    End Function

    Public Overloads Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        ' Write Properties
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        ' Writes only the options, without the ValueSets list, so an options block holds no
        ' generated numbers.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the base properties
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement() ' End options
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A null iterator is ignored silently, unlike the Write methods, which throw.
        If iterator Is Nothing Then
            Return
        End If

        ' Read the properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Set the base properties
        MyBase.ReadElement(iterator)

        ' Local Variables
        Dim iterator2 As XPathNodeIterator
        ' Moves to the first ValueSets descendant. Each element child becomes a FactorsValueSet,
        ' read from that child's own element children.
        iterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        ' With no children nothing is added. Read items are appended to whatever ValueSets already
        ' holds.
        If iterator.Count > 0 Then
            While iterator.MoveNext()
                Dim item As New FactorsValueSet()
                iterator2 = iterator.Current.SelectChildren(XPathNodeType.Element)
                item.ReadXml(iterator2)
                ValueSets.Add(item)
            End While
        End If
    End Sub

    Public Overloads Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If

        ' Read the properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Set the base properties
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Non-exercise items and cancelled edits return False. The cast assumes every exercise
        ' here is a FactorsExercise.
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            ' Check for edit
            Dim editedExercise As FactorsExercise = CType(item, FactorsExercise)
            If editedExercise.Edit() Then
                ' Replaces the answer bank entry at the exercise's position with the edited
                ' solution, so the answer bank matches the changed exercise.
                AnswerBank.ChangeAnswerBank(editedExercise.ExerciseIndex, editedExercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave both objects sharing one _valueSets. The next line gives the
        ' copy the collection returned by Clone, and then the base class finishes copying its own
        ' state into c.
        Dim c As Factors = DirectCast(MemberwiseClone(), Factors)
        c._valueSets = CType(ValueSets.Clone(), TCollection(Of FactorsValueSet))

        c = DirectCast(MyBase.Clone(c), Factors)
        Return c
    End Function

End Class
