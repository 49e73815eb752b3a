' Provides the shared sequence for building and laying out a set of exercises, while subclasses
' supply the rounding, decimal-place, formatting and exercise-creation steps. Generating, updating
' and reopening a set each call these hooks in a fixed order, then build each exercise's structure
' for the current Orientation and finish in the base class. RefreshStructure applies fonts,
' colours and the currency alignment factor, sizes every answer line to the widest answer label,
' and then measures each exercise. GetSecondaryProperties adds Orientation and answer-line entries
' to the property grid.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items

Public MustInherit Class AdvancedOperations
  Inherits DocData.ExerciseSet

#Region "Private Variables"
  ''' <summary>
  ''' Starts as a fresh NumberSet; the property setter replaces the whole reference.
  ''' </summary>
  Private _numberSet As New Math.NumberSet
#End Region

#Region "Public Properties"
  Public Property NumberSet() As Math.NumberSet
    Get
      Return _numberSet
    End Get
    Set(ByVal value As Math.NumberSet)
      _numberSet = value
    End Set
  End Property

#End Region

#Region "Public Methods"
  ''' <summary>
  ''' These hooks run in the order rounding, decimal places, formatting, exercise creation, as
  ''' called by ExerciseSetGenerate and ExerciseSetUpdate.
  ''' </summary>
  Public MustOverride Sub SetRounding()
  Public MustOverride Sub SetFormatting()
  Public MustOverride Sub CreateExercises()
  Public MustOverride Sub SetDecimalPlaces()

  ''' <summary>
  ''' Appends two entries under the enumerator returned by GetInitialProperties and returns that
  ''' parent enumerator, not the last appended entry.
  ''' </summary>
  Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
    'initialize an empty local property enumerator
    Dim prop, propEnum As PropertyEnumerator
    prop = Nothing : propEnum = Nothing

    'append secondary properties to the initial ones
    prop = GetInitialProperties(propGrid) 'get primary properties first
    propEnum = propGrid.AppendProperty(prop, PropertyIdEnumeration.RadioButton, "Orientation", Me, "Orientation", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propEnum.Property.Value.Look = New PropertyRadioButtonLook
    ' The row height scales with the number of radio options, so each option gets its own line;
    ' two options give double height.
    propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
    ' Orientation is tagged ExerciseSetUpdate, and Answer Lines below is tagged DocumentRefresh;
    ' Orientation is what CreateStructure builds from.
    propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    propEnum.Property.Comment = "Sets the exercise orientation."

    propEnum = propGrid.AppendProperty(prop, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propEnum.Property.Value.Look = New PropertyCheckboxLook
    propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
    propEnum.Property.Comment = "Determines whether an answer line is provided for each exercise."

    'return the property enumerator
    Return prop
  End Function

  ''' <summary>
  ''' New data comes first so the later steps work on freshly generated values; the base method runs
  ''' last.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()
    GenerateNewData()
    SetRounding()
    SetDecimalPlaces()
    SetFormatting()
    CreateExercises()
    CreateStructure()
    'call base method
    MyBase.ExerciseSetGenerate()
  End Sub

  ''' <summary>
  ''' Same order as generation but without GenerateNewData, so the existing numbers are kept;
  ''' solutions are recalculated after the structure is rebuilt.
  ''' </summary>
  Public Overrides Sub ExerciseSetUpdate()
    SetRounding()
    SetDecimalPlaces()
    SetFormatting()
    CreateExercises()
    CreateStructure()
    CalculateSolutions()
    'call base method
    MyBase.ExerciseSetUpdate()
  End Sub

  ''' <summary>
  ''' Skips new data and SetDecimalPlaces, and ends with RefreshStructure so the reopened exercises
  ''' are measured before the base method uses the width.
  ''' </summary>
  Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
    SetRounding()
    SetFormatting()
    CreateExercises()
    CreateStructure()
    RefreshStructure()
    'call base method
    MyBase.SetupAfterOpen(width)
  End Sub

  Public Sub CreateStructure()
    For Each item As Exercise In Me.Items
      item.CreateStructure(Orientation)
    Next item
  End Sub

  Public Overrides Sub Refresh()
    MyBase.Refresh()
    RefreshStructure()
  End Sub

  ''' <summary>
  ''' Formats and texts must be applied before SetAnswerLines, because answer label widths are
  ''' measured during RefreshStructureFormat; dimensions are calculated last, once answer lines are
  ''' set.
  ''' </summary>
  Public Sub RefreshStructure()
    Dim currencyAlignmentFactor As Integer
    currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()
    For Each item As LabelLineExercise In Me.Items
      item.CurrencyAlignmentFactor = currencyAlignmentFactor
      'refresh formatting
      item.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, _
                                  Appearance.MyKeyColor)
      item.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
    Next item
    'SetAnswerLines
    SetAnswerLines()
    'calculate dimensions
    For Each item As LabelLineExercise In Me.Items
      item.CalculateDimensions()
    Next item
  End Sub

  Public Sub CalculateSolutions()
    For Each item As Exercise In Me.Items
      item.CalculateSolution()
    Next item
  End Sub
  ''' <summary>
  ''' Uses two passes: the first finds the widest answer label and the second gives every exercise
  ''' that width, so widths of 40, 55 and 30 all become 55. The maximum starts at 0, so an empty set
  ''' gives no width.
  ''' </summary>
  Public Sub SetAnswerLines()
    Dim tmpWidth As Integer
    Dim answer As Boolean = Me.AnswerLine
    Dim maxWidth As Integer
    For Each item As Exercise In Me.Items
      tmpWidth = item.AcquireAnswerLabelWidth()
      If tmpWidth > maxWidth Then maxWidth = tmpWidth
    Next item
    For Each item As Exercise In Me.Items
      item.AnswerLineWidth = maxWidth
      item.SetAnswerLineVisibility(answer)
    Next item
  End Sub

#End Region

End Class
