' Generates and stores a set of Roman numeral conversion exercises, each built from one
' RomanNumeralsValueSet. GenerateNewData first draws distinct integers between RangeLow and
' RangeHigh into ValueSets, then fills each set's question and answer text according to
' Conversion. CreateExercises later wraps each set in a RomanNumeralsExercise at the same index.
' GetProperties exposes the four settings in a property grid, each tagged ExerciseSetGenerate. The
' XML methods write the settings and exercises and read them back into ValueSets, so the exercise
' writer and the reader here must agree on attribute order.
#Region "Imports"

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
#End Region

Public Class RomanNumerals : Inherits GeneralOperations

#Region "Class Variables"

  ''' <summary>
  ''' Holds one value set per exercise; CreateExercises and EditItem rely on position i in this list
  ''' matching exercise index i.
  ''' </summary>
  Private _valueSets As New TCollection(Of RomanNumeralsValueSet)
  Private _conversion As RomanNumeralsConversionType = RomanNumeralsConversionType.ArabicToRoman
  ''' <summary>
  ''' The default range is 1 to 99; the validator attributes on RangeHigh and RangeLow limit grid
  ''' entry to 1 through 4,999, matching the constants shown in GetProperties.
  ''' </summary>
  Private _rangeHigh As Integer = 99
  Private _rangeLow As Integer = 1
  Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
#End Region

#Region "Public Properties"

  Public ReadOnly Property ValueSets() As TCollection(Of RomanNumeralsValueSet)
    Get
      Return _valueSets
    End Get
  End Property

  <Browsable(True), PropertyValueDisplayedAs(New String() {"Arabic to Roman", "Roman to Arabic", "Mixed"})> _
  Public Property Conversion() As RomanNumeralsConversionType
    Get
      Return _conversion
    End Get
    Set(ByVal Value As RomanNumeralsConversionType)
      _conversion = Value
    End Set
  End Property

  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
  Public Property RangeHigh() As Integer
    Get
      Return _rangeHigh
    End Get
    Set(ByVal Value As Integer)
      _rangeHigh = Value
    End Set
  End Property

  <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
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

    Dim catGeneral As PropertyEnumerator = Nothing
    Dim p As PropertyEnumerator = Nothing

    ' Settings are appended under the category this returns, and GetFinalProperties is called last
    ' so its entries follow these.
    catGeneral = GetSecondaryProperties(propGrid)

    p = propGrid.AppendProperty(catGeneral, PropertyIdEnumeration.RadioButton, "Conversion", Me, "Conversion", "")
    p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    p.Property.Value.Look = New PropertyRadioButtonLook
    ' Each radio option gets one row, so Conversion's three labels make its row three lines tall,
    ' and Distribution below gets two.
    p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
    p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    p.Property.Comment = "Sets the conversion type."

    Const min As Integer = 1
    Const max As Integer = 4999
    ' Builds the range text for both comments with culture-specific grouping, for example "1 to
    ' 4,999" under an English culture.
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
    ElementName = "RomanNumerals"
    Name = "Roman Numerals"
    Instructions.Text = "Convert the values."
    HasAnswerBank = True
  End Sub

  Public Overrides Sub GenerateNewData()
    GenerateValues()
    SetQuestionsAnswers()
  End Sub

  Public Overrides Sub ExerciseSetUpdate()
    ' CalculateSolutions runs first, so the base update sees solutions that match the current
    ' value sets.
    CalculateSolutions()
    MyBase.ExerciseSetUpdate()
  End Sub

#End Region

#Region "Private Methods"

  Private Sub GenerateValues()
    Dim ok As Boolean
    Dim count, value As Integer
    Dim lowValue As Integer = RangeLow
    Dim highValue As Integer = RangeHigh
    ' The low bound is passed through CheckMinValue against the high bound before the ranges for
    ' GetDistributedRandomInteger are built from it.
    lowValue = CheckMinValue(lowValue, highValue)
    Dim ranges As TCollection(Of DigitRange) = SetRanges(lowValue, highValue)

    ' Generation starts from an empty list and a zero duplicate count, so a rerun replaces the
    ' previous exercises.
    ValueSets.Clear()
    DuplicateCount = 0

    For i As Integer = 0 To NumberOfExercises - 1
      count = 0
      ' Each exercise draws up to 1,001 values: count runs from 0 to 1000, and a value already in
      ' ValueSets(0..i-1) is retried. Only at count 1000 is the repeat accepted and counted in
      ' DuplicateCount, after which count 1001 ends the loop.
      Do
        value = GetDistributedRandomInteger(lowValue, highValue, Distribution, ranges)

        ' ok ends up True only if some earlier set has the same value. For the first exercise this
        ' loop is empty and ok keeps its initial False, so the first draw is always kept.
        For j As Integer = 0 To i - 1
          If value = ValueSets(j).NumericValue Then
            ok = True
            Exit For
          Else
            ok = False
          End If
        Next

        If ok = False Then
          Dim valueSet As New RomanNumeralsValueSet
          valueSet.NumericValue = value
          ValueSets.Add(valueSet)
          Exit Do
        Else
          If count = 1000 Then
            Dim valueSet As New RomanNumeralsValueSet
            valueSet.NumericValue = value
            ValueSets.Add(valueSet)
            DuplicateCount += 1
          End If
        End If
        count += 1
      Loop While count <= 1000
    Next i

    ' ShowDuplicates is set when any repeat was forced in; this method does not reset it to False.
    If DuplicateCount > 0 Then ShowDuplicates = True
  End Sub

  Private Sub SetQuestionsAnswers()
    ' Each branch sets Question, Answer and the ArabicToRoman flag together; Edit later uses the
    ' flag to decide which side to rebuild as Roman.
    If Conversion = RomanNumeralsConversionType.ArabicToRoman Then
      For Each valueset As RomanNumeralsValueSet In ValueSets
        valueset.Question = CStr(valueset.NumericValue)
        valueset.Answer = ConvertToRoman(valueset.NumericValue)
        valueset.ArabicToRoman = True
      Next valueset
    End If

    If Conversion = RomanNumeralsConversionType.RomanToArabic Then
      For Each valueset As RomanNumeralsValueSet In ValueSets
        valueset.Question = ConvertToRoman(valueset.NumericValue)
        valueset.Answer = CStr(valueset.NumericValue)
        valueset.ArabicToRoman = False
      Next valueset
    End If

    If Conversion = RomanNumeralsConversionType.Mixed Then
      Dim result As Integer
      For Each valueset As RomanNumeralsValueSet In ValueSets
        ' In Mixed mode each set picks its direction independently: a result of 0 gives
        ' Roman-to-Arabic, and any other result gives Arabic-to-Roman.
        result = GetRandomInteger(0, 2)
        If result = 0 Then
          valueset.Question = ConvertToRoman(valueset.NumericValue)
          valueset.Answer = CStr(valueset.NumericValue)
          valueset.ArabicToRoman = False
        Else
          valueset.Question = CStr(valueset.NumericValue)
          valueset.Answer = ConvertToRoman(valueset.NumericValue)
          valueset.ArabicToRoman = True
        End If
      Next valueset
    End If
  End Sub

#End Region

#Region "XML Serialization"

  Public Overrides Sub CreateExercises()
    ' The list is rebuilt from scratch so exercise i wraps ValueSets(i) and carries index i, which
    ' EditItem uses to update the answer bank.
    Items.Clear()
    For i As Integer = 0 To ValueSets.Count - 1
      Dim exercise As New RomanNumeralsExercise(ValueSets(i))
      exercise.ExerciseIndex = i
      Items.Add(exercise)
    Next i
  End Sub

  Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement(ElementName, "http://www.zallalor.com")
    ' Element content is written in the order settings, base-class content, then the Exercises
    ' wrapper; ReadElement reads the settings and base content before locating Exercises.
    writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteElement(writer)

    writer.WriteStartElement("Exercises", "http://www.zallalor.com")
    ' Every item in Items is expected to be a RomanNumeralsExercise, which is how CreateExercises
    ' builds them.
    For Each e As RomanNumeralsExercise In Items
      writer = e.WriteXml(writer)
    Next e
    writer.WriteEndElement()


    writer.WriteEndElement()
    Return writer
  End Function

  Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement("Options", "http://www.zallalor.com")
    writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteOptions(writer)
    writer.WriteEndElement()

    Return writer
  End Function

  Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
    ' A Nothing iterator leaves the object unchanged.
    If iterator Is Nothing Then Exit Sub

    Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadElement(iterator)

    ' Finds the first Exercises descendant and walks its element children, one per exercise,
    ' reading the attributes of each exercise's valueSet element.
    Dim exNodes As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
    exNodes.MoveNext()
    exNodes = exNodes.Current.SelectChildren(XPathNodeType.Element)
    If exNodes.Count > 0 Then
      While exNodes.MoveNext
        Dim nodes As XPathNodeIterator = exNodes.Current.SelectChildren(XPathNodeType.Element)
        nodes.MoveNext()

        Dim vset As New RomanNumeralsValueSet
        Dim valueSetNodes As XPathNodeIterator = nodes.Current.SelectChildren(XPathNodeType.Element)
        ' Attributes are read by position, not by name, so they must stay in the order WriteXml
        ' emits them: numericValue, question, answer, arabicToRoman.
        valueSetNodes.Current.MoveToFirstAttribute()

        vset.NumericValue = Integer.Parse(valueSetNodes.Current.Value, CultureInfo.InvariantCulture)
        valueSetNodes.Current.MoveToNextAttribute()
        vset.Question = valueSetNodes.Current.Value
        valueSetNodes.Current.MoveToNextAttribute()
        vset.Answer = valueSetNodes.Current.Value
        valueSetNodes.Current.MoveToNextAttribute()
        ' CBool turns the "True" or "False" text written by CStr back into the flag.
        vset.ArabicToRoman = CBool(valueSetNodes.Current.Value)

        ' Read sets are appended to ValueSets; the list is not cleared here.
        ValueSets.Add(vset)
      End While
    End If
  End Sub

  Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub
    Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadOptions(iterator)
  End Sub

#End Region

#Region "Public Methods"

  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    ' Returns True only when the exercise editor accepts a change; any other item, or a cancelled
    ' edit, falls through to the default False.
    If Not item Is Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
      Dim RomanNumeralsExercise As RomanNumeralsExercise = DirectCast(item, RomanNumeralsExercise)
      If RomanNumeralsExercise.Edit Then
        ' The new answer replaces entry ExerciseIndex in the answer bank, keeping the bank in step
        ' with the edited exercise.
        AnswerBank.ChangeAnswerBank(RomanNumeralsExercise.ExerciseIndex, RomanNumeralsExercise.AcquireFormattedSolution)
        Return True
      End If
    End If
  End Function

  Public Overrides Function Clone() As Object
    Dim p As RomanNumerals = DirectCast(MemberwiseClone, RomanNumerals)

    ' MemberwiseClone copies only the reference to _valueSets, so the copy gets its own cloned
    ' collection before the base class finishes the clone.
    p._valueSets = DirectCast(ValueSets.Clone, TCollection(Of RomanNumeralsValueSet))
    p = DirectCast(MyBase.Clone(p), RomanNumerals)

    Return p
  End Function

#End Region

End Class
