Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

''' <summary>
''' Converts numbers to scientific notation and back, e.g. 45,000 = 4.5 × 10^4. ValueSets(i) backs
''' the exercise at Items(i).
''' </summary>
Public Class ScientificNotation : Inherits DocData.ExerciseSet

#Region " Class Variables "
    Private _valueSets As New TCollection(Of ScientificNotationValueSet)
#End Region

#Region " Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of ScientificNotationValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' With Mixed, each exercise takes one of the two directions at random.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Notation to Number", "Number to Notation", "Mixed")> _
    Public Property Task() As ScientificNotationTaskEnumeration = ScientificNotationTaskEnumeration.NumberToNotation

    ''' <summary>
    ''' These bounds must stay in step with the help text built in GetProperties.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1L, 9999999999999L})> _
    Public Property RangeHigh() As Long = 999999

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1L, 9999999999999L})> _
    Public Property RangeLow() As Long = 100

    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
#End Region

#Region " Public Methods "
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim p As PropertyEnumerator

        p = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook
        p.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Determines whether an answer line is provided for each exercise."

        p = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the conversion direction."

        Dim rangeText As String = (1L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999L).ToString("N0", CultureInfo.CurrentCulture)
        p = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()
        ElementName = "ScientificNotation"
        Name = "Scientific Notation"
        Instructions.Text = "Convert the values."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' CreateExercises rebuilds Items from ValueSets, so it runs after the data and solutions.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Only the numbers and tasks come from the file; the rest is derived again.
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
    ''' Draws a number and a direction for each exercise, redrawing up to 1001 times to avoid
    ''' repeating an earlier pair; a pair still repeated after that is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Long = CheckMinValue(RangeLow, RangeHigh)
        Dim ranges As TCollection(Of DigitRange) = SetRanges(low, RangeHigh)

        ValueSets.Clear()
        DuplicateCount = 0

        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New ScientificNotationValueSet
            For tryCount As Integer = 0 To 1000
                valueSet.Number = GetRandomLong(low, RangeHigh, Distribution, ranges)
                If Task = ScientificNotationTaskEnumeration.Mixed Then
                    ' 0 or 1: NotationToNumber or NumberToNotation.
                    valueSet.Task = CType(GetRandomInteger(0, 2), ScientificNotationTaskEnumeration)
                Else
                    valueSet.Task = Task
                End If
                If Not ValueSets.Any(Function(earlier) earlier.Number = valueSet.Number AndAlso earlier.Task = valueSet.Task) Then Exit For
                If tryCount = 1000 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Reorders the exercises as the base does and puts ValueSets in the same order, so the new
    ''' order is saved.
    ''' </summary>
    Public Overrides Sub Shuffle()
        MyBase.Shuffle()
        ValueSets.Clear()
        For Each exercise As ScientificNotationExercise In Items
            ValueSets.Add(exercise.ValueSet)
        Next
    End Sub
#End Region

#Region " Private Methods "
    Private Sub SetSolutions()
        For Each valueSet As ScientificNotationValueSet In ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Each exercise holds the same value set object that ValueSets holds, so an edit changes the
    ''' saved entry.
    ''' </summary>
    Private Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New ScientificNotationExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Private Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Private Sub RefreshStructure()
        For Each exercise As ScientificNotationExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineVisibility(AnswerLine)
        Next
    End Sub
#End Region

#Region " XML "
    ''' <summary>
    ''' Layout: General, the base element output, ValueSets, then Tasks with the direction of each
    ''' value set in the same order, since a value set saves only its number.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ScientificNotationValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("Tasks", "http://www.zallalor.com")
        For Each valueSet As ScientificNotationValueSet In ValueSets
            writer.WriteElementString("value", CInt(valueSet.Task).ToString(CultureInfo.InvariantCulture))
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Value sets are appended to ValueSets without clearing it first; a value set without a saved
    ''' task keeps NotationToNumber.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim firstNew As Integer = ValueSets.Count
        Dim nodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        If nodes.MoveNext() Then
            nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
            While nodes.MoveNext()
                Dim valueSet As New ScientificNotationValueSet
                ' Before MoveNext, Current of the child iterator is the valueSet element itself.
                valueSet.ReadXml(nodes.Current.SelectChildren(XPathNodeType.Element))
                ValueSets.Add(valueSet)
            End While
        End If

        nodes = iterator.Current.SelectDescendants("Tasks", "http://www.zallalor.com", True)
        If nodes.MoveNext() Then
            nodes = nodes.Current.SelectChildren(XPathNodeType.Element)
            Dim index As Integer = firstNew
            While nodes.MoveNext() AndAlso index < ValueSets.Count
                ValueSets(index).Task = CType(IntegerStringToInvariantInteger(nodes.Current.Value), ScientificNotationTaskEnumeration)
                index += 1
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

#Region " Editing and Cloning "
    ''' <summary>
    ''' Returns False when the item is not an exercise or the edit is cancelled. After an edit, the
    ''' answer bank entry at the same index gets the new answer.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim exercise As ScientificNotationExercise = CType(item, ScientificNotationExercise)
            If exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' The copy gets its own ValueSets; the base Clone then copies the rest.
        Dim copy As ScientificNotation = CType(MemberwiseClone(), ScientificNotation)
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of ScientificNotationValueSet))
        Return CType(MyBase.Clone(copy), ScientificNotation)
    End Function
#End Region

End Class
