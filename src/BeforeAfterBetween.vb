Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

''' <summary>
''' Worksheet of three consecutive numbers with one or two of them missing: the number before,
''' after, before and after, or between. ValueSets(i) backs the exercise at Items(i).
''' </summary>
Public Class BeforeAfterBetween : Inherits GeneralOperations

#Region "Class Variables"

  Private _valueSets As New TCollection(Of BeforeAfterBetweenValueSet)
  Private _activityTypes As BeforeAfterBetweenActivityTypeEnumerations = BeforeAfterBetweenActivityTypeEnumerations.Before Or _
      BeforeAfterBetweenActivityTypeEnumerations.After Or BeforeAfterBetweenActivityTypeEnumerations.BeforeAfter Or _
      BeforeAfterBetweenActivityTypeEnumerations.Between
  Private _rangeHigh As Integer = 99
  Private _rangeLow As Integer = 1
  Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

#End Region

#Region "Public Properties"

  Public ReadOnly Property ValueSets() As TCollection(Of BeforeAfterBetweenValueSet)
    Get
      Return _valueSets
    End Get
  End Property

  ''' <summary>
  ''' Any combination of the four activity types; each exercise takes one of them at random.
  ''' </summary>
  <Browsable(True), PropertyValueDisplayedAs(New String() {"Before", "After", "Before and After", "Between"})> _
  Public Property ActivityTypes() As BeforeAfterBetweenActivityTypeEnumerations
    Get
      Return _activityTypes
    End Get
    Set(ByVal Value As BeforeAfterBetweenActivityTypeEnumerations)
      _activityTypes = Value
    End Set
  End Property

  ''' <summary>
  ''' The range of the first of the three numbers. Keep these limits in step with the help text
  ''' in GetProperties.
  ''' </summary>
  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999)> _
  Public Property RangeHigh() As Integer
    Get
      Return _rangeHigh
    End Get
    Set(ByVal Value As Integer)
      _rangeHigh = Value
    End Set
  End Property

  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999)> _
  Public Property RangeLow() As Integer
    Get
      Return _rangeLow
    End Get
    Set(ByVal Value As Integer)
      _rangeLow = Value
    End Set
  End Property

  <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
  Public Property Distribution() As DistributionEnumeration
    Get
      Return _distribution
    End Get
    Set(ByVal Value As DistributionEnumeration)
      _distribution = Value
    End Set
  End Property

#End Region

#Region "Public Methods"

  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

    Dim catGeneral As PropertyEnumerator = GetSecondaryProperties(propGrid)
    Dim p As PropertyEnumerator

    p = propGrid.AppendProperty(catGeneral, PropertyIdEnumeration.CheckBox, "Activity Types", Me, "ActivityTypes", "")
    p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    p.Property.Value.Look = New PropertyCheckboxLook
    p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
    p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    p.Property.Comment = "Sets the activity types. With none selected, Before is used."

    Const min As Integer = 0
    Const max As Integer = 999999
    Dim s As String = min.ToString("N0", CultureInfo.CurrentCulture) & " to " & max.ToString("N0", CultureInfo.CurrentCulture)
    p = propGrid.AppendProperty(catGeneral, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
    p.Property.Comment = "Sets the high end of the value range. Valid values: " & s
    p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    p = propGrid.AppendProperty(catGeneral, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
    p.Property.Comment = "Sets the low end of the value range. Valid values: " & s
    p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    p = propGrid.AppendProperty(catGeneral, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
    p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    p.Property.Value.Look = New PropertyRadioButtonLook
    p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
    p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    GetFinalProperties(propGrid)
  End Sub

  Public Sub New()
    MyBase.New()
    ElementName = "BeforeAfterBetween"
    Name = "Before After Between"
    Instructions.Text = "Write the missing numbers."
    HasAnswerBank = True
  End Sub

  ''' <summary>
  ''' Draws the first number and the activity type of each exercise, redrawing up to 1001 times
  ''' to avoid repeating an earlier pair; a pair still repeated after that is kept and counted.
  ''' The other two numbers follow the first, as the exercise's Edit also sets them.
  ''' </summary>
  Public Overrides Sub GenerateNewData()
    Dim lowValue As Integer = CheckMinValue(RangeLow, RangeHigh)
    Dim ranges As TCollection(Of DigitRange) = SetRanges(lowValue, RangeHigh)
    Dim activityTypeNames As ArrayList = GetSelectedActivityTypes()

    ValueSets.Clear()
    DuplicateCount = 0

    For i As Integer = 0 To NumberOfExercises - 1
      Dim valueSet As New BeforeAfterBetweenValueSet
      For tryCount As Integer = 0 To 1000
        valueSet.Value1 = GetDistributedRandomInteger(lowValue, RangeHigh, Distribution, ranges)
        valueSet.SetActivityType(activityTypeNames)
        If Not ValueSets.Any(Function(earlier) earlier.Value1 = valueSet.Value1 AndAlso earlier.ActivityType = valueSet.ActivityType) Then Exit For
        If tryCount = 1000 Then DuplicateCount += 1
      Next
      valueSet.Value2 = valueSet.Value1 + 1
      valueSet.Value3 = valueSet.Value1 + 2
      ValueSets.Add(valueSet)
    Next i

    If DuplicateCount > 0 Then ShowDuplicates = True
  End Sub

  ''' <summary>
  ''' Each exercise holds the same value set object that ValueSets holds, so an edit changes the
  ''' saved entry.
  ''' </summary>
  Public Overrides Sub CreateExercises()
    Items.Clear()
    For i As Integer = 0 To ValueSets.Count - 1
      Dim exercise As New BeforeAfterBetweenExercise(ValueSets(i))
      exercise.ExerciseIndex = i
      Items.Add(exercise)
    Next i
  End Sub

  ''' <summary>
  ''' Reorders the exercises as the base does and puts ValueSets in the same order, so the new
  ''' order is saved.
  ''' </summary>
  Public Overrides Sub Shuffle()
    MyBase.Shuffle()
    ValueSets.Clear()
    For Each exercise As BeforeAfterBetweenExercise In Items
      ValueSets.Add(exercise.ValueSet)
    Next
  End Sub

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Turns the ActivityTypes flags into the names the exercise understands. With none selected,
  ''' "before" is used.
  ''' </summary>
  Private Function GetSelectedActivityTypes() As ArrayList
    Dim names As New ArrayList
    If (ActivityTypes And BeforeAfterBetweenActivityTypeEnumerations.Before) <> 0 Then names.Add("before")
    If (ActivityTypes And BeforeAfterBetweenActivityTypeEnumerations.After) <> 0 Then names.Add("after")
    If (ActivityTypes And BeforeAfterBetweenActivityTypeEnumerations.BeforeAfter) <> 0 Then names.Add("beforeAfter")
    If (ActivityTypes And BeforeAfterBetweenActivityTypeEnumerations.Between) <> 0 Then names.Add("between")
    If names.Count = 0 Then names.Add("before")
    Return names
  End Function

#End Region

#Region "XML Serialization"

  ''' <summary>
  ''' Layout: General, the base element output, then ValueSets with one valueSet per exercise.
  ''' </summary>
  Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement(ElementName, "http://www.zallalor.com")
    writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteElement(writer)

    writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
    For Each valueSet As BeforeAfterBetweenValueSet In ValueSets
      writer = valueSet.WriteXml(writer)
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
  ''' Value sets are appended to ValueSets without clearing it first.
  ''' </summary>
  Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub

    Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadElement(iterator)

    Dim valueSetNodes As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
    If valueSetNodes.MoveNext() Then
      valueSetNodes = valueSetNodes.Current.SelectChildren(XPathNodeType.Element)
      While valueSetNodes.MoveNext()
        Dim valueSet As New BeforeAfterBetweenValueSet
        ' Before MoveNext, Current of the child iterator is the valueSet element itself.
        valueSet.ReadXml(valueSetNodes.Current.SelectChildren(XPathNodeType.Element))
        ValueSets.Add(valueSet)
      End While
    End If
  End Sub

  Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub
    Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadOptions(iterator)
  End Sub

#End Region

#Region "Editing and Cloning"

  ''' <summary>
  ''' Returns False when the item is not an exercise or the edit is cancelled. After an edit, the
  ''' answer bank entry at the same index gets the new answer.
  ''' </summary>
  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
      Dim exercise As BeforeAfterBetweenExercise = DirectCast(item, BeforeAfterBetweenExercise)
      If exercise.Edit() Then
        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
        Return True
      End If
    End If
    Return False
  End Function

  Public Overrides Function Clone() As Object
    ' The copy gets its own ValueSets; the base Clone then copies the rest.
    Dim copy As BeforeAfterBetween = DirectCast(MemberwiseClone(), BeforeAfterBetween)
    copy._valueSets = DirectCast(ValueSets.Clone, TCollection(Of BeforeAfterBetweenValueSet))
    Return DirectCast(MyBase.Clone(copy), BeforeAfterBetween)
  End Function

#End Region

End Class
