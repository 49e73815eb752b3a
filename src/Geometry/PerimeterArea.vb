' Builds a perimeter-and-area worksheet from randomly drawn shapes and dimensions, shows its
' settings in a property grid, and saves and loads them as XML. GenerateNewData fills ValueSets
' with distinct records. SetTask and SetMeasurementUnits then stamp the task and a unit onto each
' record. CreateExercises wraps each record in a PerimeterAreaExercise, and CreateStructure and
' RefreshStructure build and format those exercises. ValueSets(i) and Items(i) are kept paired by
' index, and ExerciseIndex ties each exercise to its answer-bank entry. ReadElement restores only
' ValueSets, so SetupAfterOpen must rebuild the exercises afterwards.
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Enums
Imports System.ComponentModel

Namespace Geometry
Public Class PerimeterArea
  Inherits ExerciseSet

#Region " Member variables   ============================================== "

  ''' <summary>
  ''' Backing list for ValueSets. Clone replaces this field in the copy with ValueSets.Clone(), so
  ''' the copy does not keep the reference that MemberwiseClone duplicated.
  ''' </summary>
  Private _valueSets As New TCollection(Of PerimeterAreaValueSet)

#End Region  'Member variables

#Region " Properties         ============================================== "

  ''' <summary>
  ''' Read-only reference, so callers change the contents and never the collection itself. After
  ''' CreateExercises, entry i is the source of Items(i).
  ''' </summary>
  Public ReadOnly Property ValueSets() As TCollection(Of PerimeterAreaValueSet)
    Get
        Return _valueSets
    End Get
  End Property

  ''' <summary>
  ''' Copied onto every value set by SetTask. Its grid tag is ExerciseSetUpdate, so changing it
  ''' reapplies the task without drawing new numbers.
  ''' </summary>
  <Browsable(True), _
  PropertyValueDisplayedAs("Perimeter", "Area", "Perimeter and Area")> _
  Public Property Task() As PerimeterAreaTaskEnumeration = PerimeterAreaTaskEnumeration.Perimeter

  ''' <summary>
  ''' Treated as combinable flags. GetSelectedPolygons matches Or-combinations of the members, and
  ''' the grid shows it with a checkbox look.
  ''' </summary>
  <Browsable(True), _
  PropertyValueDisplayedAs("Rectangles", "Triangles", "L Shapes")> _
  Public Property Polygons() As PerimeterAreaPolygonEnumerations = PerimeterAreaPolygonEnumerations.Rectangles

  ''' <summary>
  ''' Chooses the integer range that GetUnitValueLow and GetUnitValueHigh return for
  ''' ValuesAdjustment.
  ''' </summary>
  <Browsable(True), _
  PropertyValueDisplayedAs("Small", "Medium", "Large")> _
  Public Property UnitSize() As PerimeterAreaUnitSizeEnumeration = PerimeterAreaUnitSizeEnumeration.Small

  <Browsable(True), _
  PropertyValueDisplayedAs("None", "Decimal", "Common")> _
  Public Property FractionalValues() As PerimeterAreaFractionalEnumeration = PerimeterAreaFractionalEnumeration.None

  <Browsable(True), _
  PropertyValueDisplayedAs("", "")> _
  Public Property Perimeter() As Boolean

  <Browsable(True), _
  PropertyValueDisplayedAs("", "")> _
  Public Property Area() As Boolean

  ''' <summary>
  ''' Measured in hundredths of an inch, according to the grid text. GenerateNewData draws widths
  ''' from MinWidth to MaxWidth inclusive.
  ''' </summary>
  <Browsable(True), _
  PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
  Public Property MaxWidth() As Integer = 200

  <Browsable(True), _
  PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
  Public Property MinWidth() As Integer = 100

  <Browsable(True), _
  PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
  Public Property MaxHeight() As Integer = 200

  <Browsable(True), _
  PropertyValidator(GetType(PropertyValidatorMinMax), 50, 1300)> _
  Public Property MinHeight() As Integer = 100

  ''' <summary>
  ''' May hold several units separated by "|". For example, "cm|mm" makes SetMeasurementUnits give
  ''' each value set either cm or mm at random.
  ''' </summary>
  <Browsable(True), _
  TypeConverter(GetType(TypeConverters.ConverterGeneric)), _
  Editor(GetType(Editors.EditorMeasurementUnits), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property MeasurementUnits() As String = "cm"

#End Region  'Properties

#Region " Methods            ============================================== "

  ''' <summary>
  ''' Fills the grid between GetInitialProperties and GetFinalProperties. Each property's Tag names
  ''' the kind of refresh its change belongs to: DocumentRefresh, ExerciseSetUpdate (reapply task or
  ''' units) or ExerciseSetGenerate (draw new random data).
  ''' </summary>
  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

    If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

    Dim objProperty As PropertyEnumerator = Nothing
    Dim objClassGroup As PropertyEnumerator = Nothing
    Dim objSubGroup As PropertyEnumerator = Nothing

    objClassGroup = GetInitialProperties(propGrid)

    'Exercise specific property group
    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    objProperty.Property.Value.Look = New PropertyCheckboxLook
    objProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
    objProperty.Property.Comment = "Determines whether an answer line is provided for each exercise."

    'Exercise specific property group
    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.RadioButton, "Task", Me, "Task")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    objProperty.Property.Value.Look = New PropertyRadioButtonLook
    ' Sets the row height to the number of displayed choices so every radio option gets its own
    ' line. Task has three choices, so its row is three lines tall.
    objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    objProperty.Property.Comment = "Sets the specific task for this activity."

    ' A checkbox look on an enum lets several polygon types be ticked together. If none is ticked,
    ' GetSelectedPolygons falls back to the rectangle.
    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.CheckBox, "Polygons", Me, "Polygons")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    objProperty.Property.Value.Look = New PropertyCheckboxLook
    objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets the polygons for the activity. NOTE: If no polygons are selected, the activity will default to the rectangle."

    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.RadioButton, "Unit Size", Me, "UnitSize")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    objProperty.Property.Value.Look = New PropertyRadioButtonLook
    objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Adjusts the relative size of the values representing the polygon dimensions."

    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.RadioButton, "Fractional Values", Me, "FractionalValues")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    objProperty.Property.Value.Look = New PropertyRadioButtonLook
    objProperty.Property.HeightMultiplier = objProperty.Property.Value.GetDisplayedValues.Length
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets whether the values representing the polygon dimensions include decimal or common fractions."

    ' Uses no registered feel here. Editing is done by the converter and editor declared in the
    ' attributes of MeasurementUnits.
    objProperty = propGrid.AppendProperty(objClassGroup, PropertyIdEnumeration.General, "Measurement Units", Me, "MeasurementUnits")
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    objProperty.Property.Comment = "Sets the unit of measurement."

    objSubGroup = propGrid.AppendSubCategory(objClassGroup, PropertyIdEnumeration.General, "Width")
    objProperty = propGrid.AppendProperty(objSubGroup, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinWidth")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets the minimum width of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"
    objProperty = propGrid.AppendProperty(objSubGroup, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxWidth")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets the maximum width of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

    objSubGroup = propGrid.AppendSubCategory(objClassGroup, PropertyIdEnumeration.General, "Height")
    objProperty = propGrid.AppendProperty(objSubGroup, PropertyIdEnumeration.UpDownButton5, "Minimum", Me, "MinHeight")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets the minimum height of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"
    objProperty = propGrid.AppendProperty(objSubGroup, PropertyIdEnumeration.UpDownButton5, "Maximum", Me, "MaxHeight")
    objProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
    objProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    objProperty.Property.Comment = "Sets the maximum height of the rectangles as drawn on the page in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 50 to 1300"

    GetFinalProperties(propGrid)

  End Sub

  ''' <summary>
  ''' ElementName is the XML element name that WriteElement emits. HasAnswerBank makes the set keep
  ''' the answer bank that EditItem updates.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    ElementName = "Geometry.PerimeterArea"
    Name = "Perimeter and Area"
    instructions.Text = "Find the perimeter and area."
    HasAnswerBank = True
  End Sub

  ''' <summary>
  ''' The data must exist before SetTask and SetMeasurementUnits can stamp it. The exercises must
  ''' exist before their structure is built, and the base class runs last on the finished items.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()
    GenerateNewData()
    SetTask()
    SetMeasurementUnits()
    CreateExercises()
    CreateStructure()
    MyBase.ExerciseSetGenerate()
  End Sub

  ''' <summary>
  ''' After a load, ValueSets already holds the saved numbers, so GenerateNewData is skipped.
  ''' SetMeasurementUnits is also not called, so no new unit is drawn. Only the exercises are
  ''' rebuilt and formatted.
  ''' </summary>
  Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
    SetTask()
    CreateExercises()
    CreateStructure()
    RefreshStructure()
    MyBase.SetupAfterOpen(width)
  End Sub

  ''' <summary>
  ''' Runs the base refresh first, then reapplies fonts, colours, dimensions and answer lines to
  ''' every exercise.
  ''' </summary>
  Public Overrides Sub Refresh()
    MyBase.Refresh()
    RefreshStructure()
  End Sub

  ''' <summary>
  ''' Keeps the existing numbers but reassigns the task. It also draws the units again, so a
  ''' multi-unit setting can change each exercise's unit on every update.
  ''' </summary>
  Public Overrides Sub ExerciseSetUpdate()
    SetTask()
    SetMeasurementUnits()
    MyBase.ExerciseSetUpdate()
  End Sub

#Region " Private methods      ============================================ "

  ''' <summary>
  ''' Builds NumberOfExercises records. Each record gets up to 1001 tries (attempt 0 to 1000) to
  ''' differ from those already accepted. If every try collides, the last draw is kept anyway and
  ''' counted in DuplicateCount, and ShowDuplicates is then raised.
  ''' </summary>
  Public Overrides Sub GenerateNewData()
    'Purpose: Create the ValueSets without duplication.
    'If there is ever a demand for more than 2,000 exercises, then increase the unique duplication parameter (1,000).

    Dim counter As Integer
    Dim attempt As Integer
    ' l is the minimum width, j the maximum width, k the minimum height and i the maximum height.
    Dim i, j, k, l As Integer
    Dim objRandom As New Random

    l = MinWidth
    j = MaxWidth
    k = MinHeight
    i = MaxHeight

    Dim shape As String
    Dim randomIndex As Integer
    Dim shapeList As ArrayList
    Dim unitCutLowValue As Integer
    Dim unitCutHighValue As Integer

    'Set the low and high values for the Unit Cut Values.
    unitCutLowValue = GetUnitValueLow()
    unitCutHighValue = GetUnitValueHigh()

    shapeList = New ArrayList

    'Gets a list of selected polygons.
    shapeList = GetSelectedPolygons()

    If shapeList.Count = 0 Then Exit Sub

    shape = String.Empty

    ' Passes each minimum through CheckMinValue with its matching maximum before the ranges reach
    ' Random.Next. Random.Next throws if its lower bound exceeds its upper bound.
    l = CheckMinValue(l, j)
    k = CheckMinValue(k, i)

    ' The old records are cleared only here, after the shape list has been obtained.
    ValueSets.Clear()
    DuplicateCount = 0

    For counter = 0 To NumberOfExercises - 1

      For attempt = 0 To 1000
        Dim objValueSet As New PerimeterAreaValueSet()

        ' Every entry in shapeList is its own candidate. The three triangle variants and the two L
        ' variants therefore each compete individually with the single rectangle entry.
        randomIndex = GetRandomInteger(0, shapeList.Count)
        shape = shapeList(randomIndex).ToString()

        objValueSet.ShapeType = shape
        ' Random.Next excludes its upper bound, so the +1 makes the maximum reachable. For
        ' example, 100 and 200 give widths from 100 to 200.
        objValueSet.ShapeWidth = objRandom.Next(l, j + 1)
        objValueSet.ShapeHeight = objRandom.Next(k, i + 1)
        ' Next(3, 7) yields 3 to 6, so each cut fraction is 0.3, 0.4, 0.5 or 0.6.
        objValueSet.CutVertical = objRandom.Next(3, 7) * 0.1
        objValueSet.CutHorizontal = objRandom.Next(3, 7) * 0.1
        ' The upper bound is exclusive here, with no +1. Small gives 4 to 9, or 0.04 to 0.09.
        ' Medium gives 0.06 to 0.15, and Large gives 0.12 to 0.47.
        objValueSet.ValuesAdjustment = objRandom.Next(unitCutLowValue, unitCutHighValue) * 0.01
        objValueSet.FractionalValues = FractionalValues
        If FractionalValues = PerimeterAreaFractionalEnumeration.Common Then
          'Generate the fractions.
          objValueSet.Denominator1 = GetDenominator()
          ' Next(1, d) yields 1 to d-1, so every fraction is proper. A denominator of 4 gives a
          ' numerator of 1, 2 or 3.
          objValueSet.Numerator1 = objRandom.Next(1, objValueSet.Denominator1)
          objValueSet.Denominator2 = GetDenominator()
          objValueSet.Numerator2 = objRandom.Next(1, objValueSet.Denominator2)
          objValueSet.Denominator3 = GetDenominator()
          objValueSet.Numerator3 = objRandom.Next(1, objValueSet.Denominator3)
          objValueSet.Denominator4 = GetDenominator()
          objValueSet.Numerator4 = objRandom.Next(1, objValueSet.Denominator4)
        End If

        ' The comparison is made only against records accepted so far in this run.
        If Not IsDuplicate(objValueSet) Then
          ValueSets.Add(objValueSet)
          Exit For
        Else
          If attempt = 1000 Then
            ValueSets.Add(objValueSet)
            DuplicateCount += 1
          End If
        End If

      Next

    Next

    ' Only ever set to True here. A run with no duplicates leaves any earlier True value in place.
    If DuplicateCount > 0 Then ShowDuplicates = True

  End Sub

  ''' <summary>
  ''' Two records count as equal when shape, width, height and value adjustment all match. Cut
  ''' fractions, common fractions and units are ignored. Each check is a linear scan of the accepted
  ''' records.
  ''' </summary>
  Private Function IsDuplicate(ByVal valueSet As PerimeterAreaValueSet) As Boolean

    For i As Integer = 0 To ValueSets.Count - 1
      If ValueSets(i).ShapeType = valueSet.ShapeType And _
          ValueSets(i).ShapeWidth = valueSet.ShapeWidth And _
          ValueSets(i).ShapeHeight = valueSet.ShapeHeight And _
          ValueSets(i).ValuesAdjustment = valueSet.ValuesAdjustment Then
        Return True
      End If
    Next

    Return False

  End Function

  ''' <summary>
  ''' Lower bound for ValuesAdjustment, used together with GetUnitValueHigh. A UnitSize outside
  ''' these three cases falls through and returns the Integer default of 0.
  ''' </summary>
  Private Function GetUnitValueLow() As Integer

    Select Case UnitSize

      Case PerimeterAreaUnitSizeEnumeration.Small
        Return 4 'values 4 to 10

      Case PerimeterAreaUnitSizeEnumeration.Medium
        Return 6 'values 6 to 16

      Case PerimeterAreaUnitSizeEnumeration.Large
        Return 12 'values 12 to 48

    End Select

  End Function

  ''' <summary>
  ''' Exclusive upper bound for the ValuesAdjustment draw, chosen by the same UnitSize cases. Any
  ''' other value returns 0.
  ''' </summary>
  Private Function GetUnitValueHigh() As Integer

    Select Case UnitSize

      Case PerimeterAreaUnitSizeEnumeration.Small
        Return 10 'values 4 to 10

      Case PerimeterAreaUnitSizeEnumeration.Medium
        Return 16 'values 6 to 16

      Case PerimeterAreaUnitSizeEnumeration.Large
        Return 48 'values 12 to 48

    End Select

  End Function

  ''' <summary>
  ''' Maps the random results 0 to 4 onto the denominators 2, 3, 4, 6 and 8. Any other result also
  ''' gives 2.
  ''' </summary>
  Private Shared Function GetDenominator() As Integer
    Dim denominators As Integer

    Select Case GetRandomInteger(0, 5)
      Case 0
        denominators = 2
      Case 1
        denominators = 3
      Case 2
        denominators = 4
      Case 3
        denominators = 6
      Case 4
        denominators = 8
      Case Else
        denominators = 2
    End Select
    Return denominators
  End Function

  ''' <summary>
  ''' Converts Polygons to an Integer and tests it against every combination that contains each
  ''' flag. Rectangles, triangle variants and L variants are added in that order. The returned list
  ''' is never empty.
  ''' </summary>
  Private Function GetSelectedPolygons() As ArrayList

    Dim shapeList As New ArrayList
    Dim selectedPolygons As Integer = Me.Polygons

    'Rectangles.
    Select Case selectedPolygons
      Case PerimeterAreaPolygonEnumerations.Rectangles, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.Triangles, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.LShapes, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.Triangles Or PerimeterAreaPolygonEnumerations.LShapes
        shapeList.Add("rectangle")
    End Select

    'Triangles.
    Select Case selectedPolygons
      Case PerimeterAreaPolygonEnumerations.Triangles, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.Triangles, PerimeterAreaPolygonEnumerations.Triangles Or PerimeterAreaPolygonEnumerations.LShapes, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.Triangles Or PerimeterAreaPolygonEnumerations.LShapes
        shapeList.Add("triangleRight")
        shapeList.Add("triangleRightFlip")
        shapeList.Add("triangleIsosceles")
    End Select

    'L-Shapes.
    Select Case selectedPolygons
      Case PerimeterAreaPolygonEnumerations.LShapes, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.LShapes, PerimeterAreaPolygonEnumerations.Triangles Or PerimeterAreaPolygonEnumerations.LShapes, PerimeterAreaPolygonEnumerations.Rectangles Or PerimeterAreaPolygonEnumerations.Triangles Or PerimeterAreaPolygonEnumerations.LShapes
        shapeList.Add("shapeLA")
        shapeList.Add("shapeLB")
    End Select

    'Default to a rectangle.
    If shapeList.Count = 0 Then shapeList.Add("rectangle")

    Return shapeList
  End Function

  Private Sub SetTask()
    For Each objValueSet As PerimeterAreaValueSet In ValueSets
      objValueSet.Task = Task
    Next
  End Sub

  ''' <summary>
  ''' Splits MeasurementUnits on "|" and picks an index from 0 to count-1 for each value set. A
  ''' value with no separator gives a one-element array, so every set receives that unit.
  ''' </summary>
  Private Sub SetMeasurementUnits()

    Dim separator As Char = "|"
    Dim arrayUnits As String()
    Dim countUnits As Integer
    Dim objRandom As Random = New Random
    Dim randomIndex As Integer

    arrayUnits = MeasurementUnits.Split(separator)
    countUnits = arrayUnits.Length

    For Each objValueSet As PerimeterAreaValueSet In ValueSets

      randomIndex = objRandom.Next(countUnits)
      objValueSet.MeasurementUnit = arrayUnits(randomIndex)

    Next

  End Sub

  ''' <summary>
  ''' ExerciseIndex records each exercise's position, and EditItem later uses it to address the
  ''' matching answer-bank entry.
  ''' </summary>
  Public Sub CreateExercises()
    'Purpose: Create the exercise objects based on the objValueSet objects.

    Items.Clear()

    For i As Integer = 0 To ValueSets.Count - 1

      Dim objExercise As New PerimeterAreaExercise(ValueSets(i))
      objExercise.ExerciseIndex = i
      Items.Add(objExercise)

    Next

  End Sub

  Public Sub CreateStructure()
    'Purpose: Call the create structure for each exercise.

    For Each objExercise As Exercise In Items
      objExercise.CreateStructure()
    Next

  End Sub

  ''' <summary>
  ''' Builds a numerator font at 70% of the main font size; a 12-point font gives 8.4 points. That
  ''' font is created on each call and disposed after the loop. Answer-line visibility is applied
  ''' last.
  ''' </summary>
  Public Sub RefreshStructure()
    'Purpose: Call the structural refresh method for each exercise.

    Dim objFont As Font = Appearance.MyFont
    Dim objFontNumerator As Font
    Dim size As Single = objFont.Size * 0.7
    objFontNumerator = New Font(objFont.FontFamily, size, objFont.Style)

    ' The loop casts every item to PerimeterAreaExercise, so Items must contain only that type.
    For Each objExercise As PerimeterAreaExercise In Items
      objExercise.RefreshStructureFormat(objFont, objFontNumerator, Appearance.MyColor, Appearance.MyKeyColor)
      objExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      objExercise.CalculateDimensions()
    Next

    objFontNumerator.Dispose()
    SetAnswerLines()

  End Sub

  ''' <summary>
  ''' Shows or hides the answer line on every exercise according to the AnswerLine setting.
  ''' </summary>
  Public Sub SetAnswerLines()
    For Each objExercise As Exercise In Items
      objExercise.SetAnswerLineVisibility(AnswerLine)
    Next
  End Sub

#End Region  'Private methods

#Region " Public methods       ============================================ "

  ''' <summary>
  ''' Applies one scrambled sequence to both lists so ValueSets(i) and Items(i) stay paired.
  ''' ExerciseIndex on each exercise is left unchanged.
  ''' </summary>
  Public Overrides Sub Shuffle()
    'Purpose: Shuffle the exercises and reassociate to the answer bank.

    Dim shuffledValueSets As New TCollection(Of PerimeterAreaValueSet)
    Dim shuffledExercises As New ItemCollection
    Dim arraySequence As TCollection(Of Integer)

    arraySequence = GetScrambledIntegers(ValueSets.Count)

    'Reposition according to the array.
    For i As Integer = 0 To ValueSets.Count - 1
      shuffledValueSets.Add(ValueSets(arraySequence(i)))
      shuffledExercises.Add(DirectCast(Items(arraySequence(i)), Exercise))
    Next

    'Clear current data and initialize to re-associate with answer bank.
    ValueSets.Clear()
    Items.Clear()

    For Each valueSet As PerimeterAreaValueSet In shuffledValueSets
      ValueSets.Add(valueSet)
    Next

    For Each objExercise As Exercise In shuffledExercises
      Items.Add(objExercise)
    Next

  End Sub

  ''' <summary>
  ''' Writes the General properties, then the base content, then a ValueSets child with one entry
  ''' per record. ReadElement finds that child by name.
  ''' </summary>
  Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
    If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement(ElementName, "http://www.zallalor.com")

    writer = WriteProperties(writer, Me, "General")

    writer = MyBase.WriteElement(writer)

#Region " Write Element Items "

    writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

    For Each objItem As PerimeterAreaValueSet In ValueSets
      writer = objItem.WriteXml(writer)
    Next

    writer.WriteEndElement() 'ValueSets

#End Region  'Write Element Items

    writer.WriteEndElement() 'The current element

    Return writer
  End Function

  ''' <summary>
  ''' Writes only the settings, the General properties and the base options, without any generated
  ''' records.
  ''' </summary>
  Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

    If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement("Options", "http://www.zallalor.com")

    writer = WriteProperties(writer, Me, "General")

    writer = MyBase.WriteOptions(writer)

    writer.WriteEndElement() 'Options

    Return writer

  End Function

  ''' <summary>
  ''' Returns silently on Nothing. Otherwise it reads settings, then base data, then each child of
  ''' the first ValueSets descendant as one record. Records are appended without clearing ValueSets,
  ''' and no exercises are built here.
  ''' </summary>
  Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then
      Exit Sub
    End If

    ReadProperties(iterator, Me, "General")

    MyBase.ReadElement(iterator)

    Dim dataIterator As XPathNodeIterator
    Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

    ' Moves onto the first matching ValueSets element before its children are selected.
    valueSetsIterator.MoveNext()

    'The iterator is now the items node.
    valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)

    If valueSetsIterator.Count > 0 Then
      'Start reading to each element.
      While valueSetsIterator.MoveNext

        Dim objValueSet As PerimeterAreaValueSet = New PerimeterAreaValueSet
        dataIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        objValueSet.ReadXml(dataIterator)
        ValueSets.Add(objValueSet)

      End While
    End If

  End Sub

  ''' <summary>
  ''' Restores only the settings, mirroring WriteOptions.
  ''' </summary>
  Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then
      Exit Sub
    End If

    ReadProperties(iterator, Me, "General")

    MyBase.ReadOptions(iterator)

  End Sub

  ''' <summary>
  ''' Returns False by default when the item is Nothing, is not an exercise, or its Edit returns
  ''' False. DirectCast throws if an exercise item is not a PerimeterAreaExercise. A successful edit
  ''' replaces the answer-bank entry at ExerciseIndex.
  ''' </summary>
  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function
    Dim objExercise As PerimeterAreaExercise = DirectCast(item, PerimeterAreaExercise)

    If objExercise.Edit Then
      AnswerBank.ChangeAnswerBank(objExercise.ExerciseIndex, objExercise.AcquireFormattedSolution())
      Return True
    End If

  End Function

  ''' <summary>
  ''' MemberwiseClone copies fields as references, so the value-set list is replaced before the base
  ''' Clone finishes the rest of the copy.
  ''' </summary>
  Public Overrides Function Clone() As Object

    Dim objExerciseSet As PerimeterArea = DirectCast(MemberwiseClone(), PerimeterArea) 'Shallow copy the object...  
    objExerciseSet._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of PerimeterAreaValueSet))

    objExerciseSet = DirectCast(MyBase.Clone(objExerciseSet), PerimeterArea)
    Return objExerciseSet

  End Function

#End Region  'Public methods

#End Region  'Methods

End Class
End Namespace
