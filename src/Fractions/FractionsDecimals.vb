' Builds and manages a set of exercises that convert between fractions and decimals.
' GenerateNewData draws random proper fractions into myFractions. CreateValueSets wraps each
' fraction in a value set with its solution, and UpdateValueSets picks each set's conversion
' direction. CreateExercises and CreateStructure then turn the value sets into exercise items.
' ValueSets and the inherited Items are kept index-aligned, including in Shuffle. Persistence
' writes the options and every value set to XML, reading rebuilds ValueSets, and SetupAfterOpen
' builds the exercises from whatever ValueSets then holds.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports VisualHint
Imports System.Xml.XPath
Imports System.Xml
Imports System.ComponentModel

#Region " Class: FractionsDecimals"

Namespace Fractions

  Public Class FractionsDecimals : Inherits ExerciseSet

#Region " --- Member Variables --- "

    ''' <summary>
    ''' Fractions from the last GenerateNewData, in row order. CreateValueSets reads them, but they
    ''' are not written to XML, so after a document is read only ValueSets carries the numbers.
    ''' </summary>
    Private myFractions As TCollection(Of Fraction) = New TCollection(Of Fraction)
    Private _valueSets As New TCollection(Of FractionsDecimalsValueSet)
    ''' <summary>
    ''' Default direction; it reaches the value sets only when UpdateValueSets runs.
    ''' </summary>
    Private _conversion As ConversionType = ConversionType.FractionToDecimal
    ''' <summary>
    ''' Pipe-separated list of allowed denominators passed to GetRandomIntegerArray; each numerator
    ''' is then drawn below the chosen denominator.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"

#End Region

    Public Sub New()

      ' Used as the XML start tag in WriteElement.
      ElementName = "Fractions.FractionsDecimals"
      Name = "Fractions and Decimals"

      Instructions.Text = "Convert."
      HasAnswerBank = True

    End Sub

#Region " --- Properties --- "

    Public ReadOnly Property ValueSets() As TCollection(Of FractionsDecimalsValueSet)
      Get
        Return _valueSets
      End Get
    End Property

    ''' <summary>
    ''' The three strings label the ConversionType radio buttons shown in the property grid.
    ''' </summary>
    <Browsable(True), _
     SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Fraction to Decimal", "Decimal to Fraction", "Mixed"})> _
    Public Property Conversion() As ConversionType
      Get
        Return _conversion
      End Get
      Set(ByVal value As ConversionType)
        _conversion = value
      End Set
    End Property

    <Browsable(True), _
     TypeConverter(GetType(ConverterGeneric)), _
     Editor(GetType(EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
      Get
        Return _denominators
      End Get
      Set(ByVal value As String)
        _denominators = value
      End Set
    End Property

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim group As SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim item As SmartPropertyGrid.PropertyEnumerator = Nothing

      group = MyBase.GetInitialProperties(propGrid)

      item = propGrid.AppendProperty(group, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
      item.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      item.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook()
      ' Each Tag names the work a change needs: answer lines only need a document refresh,
      ' Conversion only a direction update, and Denominators a full regeneration.
      item.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
      item.Property.Comment = "Determines whether an answer line is provided for each exercise."

      item = propGrid.AppendProperty(group, Enums.PropertyIdEnumeration.RadioButton, "Conversion", Me, "Conversion", "")
      item.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      item.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook()
      ' Makes the row tall enough for one line per displayed choice, which is three here.
      item.Property.HeightMultiplier = item.Property.Value.GetDisplayedValues.Length
      item.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
      item.Property.Comment = "Sets the conversion type."

      item = propGrid.AppendProperty(group, Enums.PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
      item.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
      item.Property.Comment = "Sets the possible denominator values."

      MyBase.GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The order matters. Value sets need myFractions, directions are set on the value sets,
    ''' exercises are built from the value sets, and structure is built from the exercises, all
    ''' before the base class finishes.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

      GenerateNewData()
      CreateValueSets()
      UpdateValueSets()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Only re-chooses each value set's direction. The fractions are not redrawn and the exercises
    ''' are not recreated, so a Conversion change keeps the same numbers.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

      UpdateValueSets()
      MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Reading loads only ValueSets, so the exercises and their layout are rebuilt from it here
    ''' before the base setup uses the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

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
    ''' Fills myFractions with one fraction per exercise and retries draws that repeat an earlier
    ''' row. A repeat is accepted only after all retries, and each accepted repeat is counted in
    ''' DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

      Dim intArray200() As Integer = GetRandomIntegerArray(Me.Denominators, 200)
      Dim intDen As Integer
      Dim intNum As Integer
      Dim bDuplicate As Boolean
      Dim fraction As Fraction
      ' Ticks is reduced modulo Integer.MaxValue so the seed fits in an Integer.
      Dim randomNumber As New Random(CInt(System.DateTime.Now.Ticks Mod Integer.MaxValue))

      myFractions.Clear()
      Me.DuplicateCount = 0

      For intRow As Integer = 0 To NumberOfExercises - 1

        Dim intCount As Integer = 0
        Do
          intDen = intArray200(GetRandomCounter200())
          ' The upper bound of Random.Next is exclusive, so the numerator runs from 1 to den-1.
          ' For example, den 8 gives 1 to 7, always a proper fraction with whole part 0.
          intNum = randomNumber.Next(1, intDen)
          fraction = New Fraction(intNum, intDen, 0)

          'Check for duplicates. If duplicate, break out and generate new random numbers
          'If a certain number of duplicates occur, then allow the duplicate.
          For counter2 As Integer = 0 To intRow - 1
            ' Compares only with fractions accepted for earlier rows. For row 0 the loop is
            ' skipped and bDuplicate keeps its initial False.
            If fraction = myFractions.Item(counter2) Then
              bDuplicate = True
              Exit For
            Else
              bDuplicate = False
            End If
          Next
          If Not bDuplicate Then
            myFractions.Add(fraction)
            Exit Do
          Else 'duplicate case
            ' Draws with intCount 0 to 999 that are duplicates are simply retried. The draw at
            ' intCount 1000 (the 1001st) is kept even if it is a duplicate, after which intCount
            ' becomes 1001 and the loop ends.
            If intCount = 1000 Then  'Allow duplicate
              myFractions.Add(fraction)
              DuplicateCount += 1
            End If
          End If
          intCount += 1

        Loop While intCount <= 1000
      Next

      ' Any accepted repeat turns on ShowDuplicates.
      If DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Replaces all value sets with one per fraction, in myFractions order, and computes each
    ''' solution once here.
    ''' </summary>
    Private Sub CreateValueSets()

      Dim valueSet As FractionsDecimalsValueSet
      Dim fraction As Fraction

      ValueSets.Clear()
      For Each fraction In myFractions
        valueSet = New FractionsDecimalsValueSet()
        valueSet.Fraction = fraction
        valueSet.CalculateSolution()
        ValueSets.Add(valueSet)
      Next

    End Sub

    ''' <summary>
    ''' In Mixed mode, each value set gets its own draw from Next(2), which returns 0 or 1, so about
    ''' half become fraction-to-decimal. A new unseeded Random is made on each call.
    ''' </summary>
    Private Sub UpdateValueSets()

      Dim randomNumber As New Random
      Dim fractionValueSet As FractionsDecimalsValueSet

      For Each fractionValueSet In ValueSets
        Select Case Me.Conversion
          Case ZallaLor.MathResourceStudio.Fractions.ConversionType.FractionToDecimal
            fractionValueSet.FractionToDecimal = True
          Case ZallaLor.MathResourceStudio.Fractions.ConversionType.DecimalToFraction
            fractionValueSet.FractionToDecimal = False
          Case ZallaLor.MathResourceStudio.Fractions.ConversionType.Mixed
            fractionValueSet.FractionToDecimal = (randomNumber.Next(2) <> 0)
        End Select
      Next

    End Sub

    ''' <summary>
    ''' ExerciseIndex records the position, which EditItem uses to replace the matching answer bank
    ''' entry.
    ''' </summary>
    Public Sub CreateExercises()

      Items.Clear()
      Dim exercise As FractionsDecimalsExercise

      For i As Integer = 0 To ValueSets.Count - 1
        exercise = New FractionsDecimalsExercise(ValueSets(i))
        exercise.ExerciseIndex = i
        Items.Add(exercise)
      Next

    End Sub

    Private Sub CreateStructure()

      Dim exercise As Exercise

      For Each exercise In Items
        exercise.CreateStructure()
      Next

    End Sub

    Private Sub RefreshStructure()

      Dim fractionExercise As FractionsDecimalsExercise
      Dim appearanceFont As System.Drawing.Font = Me.Appearance.MyFont
      ' The number font is 70% of the appearance font size; for example, 12pt gives 8.4pt.
      Dim numberFont As System.Drawing.Font = New System.Drawing.Font(appearanceFont.FontFamily, _
          CType(appearanceFont.Size * 0.7, Single), appearanceFont.Style)

      For Each fractionExercise In Items
        fractionExercise.RefreshStructureFormat(appearanceFont, numberFont, Appearance.MyColor, Appearance.MyKeyColor)
        fractionExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next

      ' Answer-line widths are set after the fonts are applied and before dimensions are
      ' calculated.
      SetAnswerLines()

      For Each fractionExercise In Items
        fractionExercise.CalculateDimensions()
      Next

      ' Only the font made here is disposed; the appearance font belongs to Appearance.
      numberFont.Dispose()

    End Sub

    ''' <summary>
    ''' Gives every answer line the widest label width so they line up. For example, widths 30, 45
    ''' and 38 all become 45; with no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()

      'Determine maximum width of answer lines.
      Dim labelWidth As Integer
      Dim maxLabelWidth As Integer
      Dim exercise As Exercise
      Dim answerLine As Boolean = Me.AnswerLine

      For Each exercise In Items
        labelWidth = exercise.AcquireAnswerLabelWidth()
        If labelWidth > maxLabelWidth Then maxLabelWidth = labelWidth
      Next

      For Each exercise In Items
        exercise.AnswerLineWidth = maxLabelWidth
        exercise.SetAnswerLineVisibility(answerLine)
      Next

    End Sub

    ''' <summary>
    ''' Applies one permutation to both ValueSets and Items so each exercise stays paired with its
    ''' value set. For example, order {2,0,1} moves set 2 and exercise 2 to the front. Both
    ''' collections must have the same count.
    ''' </summary>
    Public Overrides Sub Shuffle()

      Dim scrambledInteger As TCollection(Of Integer) = GetScrambledIntegers(Me.ValueSets.Count)
      Dim scrambledValueSets As TCollection(Of FractionsDecimalsValueSet) = New TCollection(Of FractionsDecimalsValueSet)
      Dim scrambledExercises As New ItemCollection
      Dim valueset As FractionsDecimalsValueSet
      Dim exercise As Exercise

      For i As Integer = 0 To ValueSets.Count - 1
        scrambledValueSets.Add(ValueSets.Item(scrambledInteger.Item(i)))
        scrambledExercises.Add(CType(Items.Item(scrambledInteger(i)), Exercise))
      Next

      ValueSets.Clear()
      Me.Items.Clear()

      For Each valueset In scrambledValueSets
        ValueSets.Add(valueset)
      Next

      For Each exercise In scrambledExercises
        Me.Items.Add(exercise)
      Next

    End Sub

    ''' <summary>
    ''' Writes the start element, the General properties, the base content, then a ValueSets element
    ''' with one child per value set, and closes the outer element last.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      Dim valueSet As FractionsDecimalsValueSet

      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")

      writer = MyBase.WriteElement(writer)

      'Write value sets
      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For Each valueSet In ValueSets
        writer = valueSet.WriteXml(writer)
      Next
      writer.WriteEndElement()

      writer.WriteEndElement() '"Fractions.FractionsDecimals"
      Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      writer.WriteStartElement("Options", "http://www.zallalor.com")

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)

      writer.WriteEndElement()
      Return writer

    End Function

    ''' <summary>
    ''' Reads only the first ValueSets element. Each of its element children is one value set, whose
    ''' own children are passed to ReadXml. New sets are appended to the existing ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

      Dim subIterator As XPathNodeIterator
      Dim parentIterator As XPathNodeIterator

      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        parentIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        parentIterator.MoveNext()
        parentIterator = parentIterator.Current.SelectChildren(XPathNodeType.Element)

        If parentIterator.Count > 0 Then
          While parentIterator.MoveNext
            Dim valueSet As New FractionsDecimalsValueSet()
            subIterator = parentIterator.Current.SelectChildren(XPathNodeType.Element)
            valueSet.ReadXml(subIterator)
            ValueSets.Add(valueSet)
          End While
        Else
          'No value sets are available
        End If
      End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
      End If

    End Sub

    ''' <summary>
    ''' Handles only exercise items. It returns True only when the edit dialog reports a change,
    ''' after replacing the answer bank entry at the exercise's index with its new formatted
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

      If item IsNot Nothing Then
        If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
          Dim exercise As FractionsDecimalsExercise = CType(item, FractionsDecimalsExercise)
          If exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
          Else
            Return False
          End If
        End If
      End If

      Return False

    End Function

    Public Overrides Function Clone() As Object

      ' MemberwiseClone copies field references. _valueSets is then replaced with ValueSets.Clone
      ' so the copy has its own collection before the base class finishes the clone.
      Dim fractionsDecimals As FractionsDecimals = CType(MemberwiseClone(), FractionsDecimals)
      fractionsDecimals._valueSets = CType(ValueSets.Clone(), TCollection(Of FractionsDecimalsValueSet))
      fractionsDecimals = CType(MyBase.Clone(fractionsDecimals), FractionsDecimals)
      Return fractionsDecimals

    End Function

  End Class

End Namespace

#End Region
