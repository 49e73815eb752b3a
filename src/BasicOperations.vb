' Builds arithmetic exercise sets in which one part of each question is hidden, and adds
' orientation and hidden-value settings to the property grid. Each entry point runs a fixed chain:
' number reset and formatting, then the derived CreateExercises to fill Items, then the
' hidden-value choice, then per-exercise structure and layout. HiddenValues is matched to Items by
' position, so it is filled after Items exists and before SetHiddenValues reads it. Reopening a
' document reuses whatever HiddenValues already holds instead of drawing new values.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Public MustInherit Class BasicOperations
    Inherits ExerciseSet

    #Region " Variables "


   ' Used to determine which value is hidden
   Private _hiddenValues As New TCollection(Of Integer)

   ' Used to retrieve the hidden value
   Private _hiddenValue As HiddenValueEnumeration = HiddenValueEnumeration.Answer

   ' Used to retrieve the hidden value style
   Private _hiddenValueStyle As HiddenStyleEnumeration = HiddenStyleEnumeration.Line

   ' Defines the various number groups for this document
   Private _numberSet As New NumberSet()

   #End Region

    #Region " Methods "
    ''' <summary>
    ''' Appends three rows under the node returned by GetInitialProperties and returns that parent
    ''' node, not the last row added. A null grid throws ArgumentNullException before anything is
    ''' appended.
    ''' </summary>
    Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim previousEnumerator As PropertyEnumerator = Nothing
        Dim currentEnumerator As PropertyEnumerator = Nothing

        ' Create the default number and money ranges
        previousEnumerator = GetInitialProperties(propGrid)

        ' Orientation
        currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.RadioButton, "Orientation", Me, "Orientation", "")
        currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        currentEnumerator.Property.Value.Look = New PropertyRadioButtonLook()
        ' The row height is set to the number of displayed choices, so each radio button gets its
        ' own line.
        currentEnumerator.Property.HeightMultiplier = _
            currentEnumerator.Property.Value.GetDisplayedValues().Length
        currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        currentEnumerator.Property.Comment = "Sets the exercise orientation."

        ' Hidden Value
        currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.General, "Hidden Value", Me, "HiddenValue", "")
        currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        currentEnumerator.Property.Comment = "Sets the hidden values in the questions."
        currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' Hidden Value Style
        currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.General, "Hidden Value Style", Me, "HiddenValueStyle", "")
        currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        currentEnumerator.Property.Comment = "Sets the display style of the hidden values."
        currentEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        Return previousEnumerator
    End Function

    ''' <summary>
    ''' Exercises are created before the hidden-value steps because both of those steps walk Items.
    ''' The base call runs only after every exercise has its structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      SetRounding()
      SetFormatting()
      CreateExercises()
      GenerateHiddenValues()
      SetHiddenValues()
      CreateStructure()

      MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Rebuilds from the existing data without calling GenerateNewData, draws new hidden values,
    ''' and recalculates solutions only after the structures exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
      SetRounding()
      SetFormatting()
      CreateExercises()
      GenerateHiddenValues()
      SetHiddenValues()
      CreateStructure()
      CalculateSolutions()
      MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' GenerateHiddenValues is skipped here, so the entries already in HiddenValues are applied to
    ''' the recreated exercises.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      SetRounding()
      SetFormatting()
      CreateExercises()
      SetHiddenValues()
      CreateStructure()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateStructure()
      Dim exercise As Exercise

      ' Set the item structures
      For Each exercise In Items
         exercise.CreateStructure(Orientation)
      Next

    End Sub

    Public Overrides Sub Refresh()
      MyBase.Refresh()
      RefreshStructure()
    End Sub


    ''' <summary>
    ''' Clears HiddenValues and adds one entry per item. In Random mode each entry is rnd.Next(3),
    ''' an integer from 0 to 2 inclusive, drawn separately for each exercise. Otherwise every entry
    ''' is the current HiddenValue converted to an integer.
    ''' </summary>
    Private Sub GenerateHiddenValues()
        Dim currentHiddenValue As Integer
        Dim rnd As New Random

        HiddenValues.Clear()

      ' Generate a hidden value for each excercise
        For i As Integer = 0 To Items.Count - 1
            ' Set the hidden values
            If HiddenValue = HiddenValueEnumeration.Random Then
                currentHiddenValue = rnd.Next(3)
                HiddenValues.Add(currentHiddenValue)
            Else
                currentHiddenValue = CInt(HiddenValue)
                HiddenValues.Add(currentHiddenValue)
            End If
        Next

    End Sub


   ''' <summary>
   ''' Each item must be a BasicOperationsExercise, or the loop throws InvalidCastException. If
   ''' HiddenValues is shorter than Items, the remaining exercises get Answer. For example, with
   ''' five exercises and three stored values, the fourth and fifth exercises fall back to Answer.
   ''' Every exercise receives the style.
   ''' </summary>
   Private Sub SetHiddenValues()
      Dim index As Integer
      Dim exercise As BasicOperationsExercise

      ' Generate a hidden value for each excercise
      For Each exercise In Items
         exercise.HiddenValueStyle = HiddenValueStyle
         If HiddenValues.Count > index Then
            exercise.HiddenValue = HiddenValues(index)
         Else
            exercise.HiddenValue = HiddenValueEnumeration.Answer
         End If
         index += 1
      Next

   End Sub

   ''' <summary>
   ''' Each group must hold at least two numbers, or the indexing throws.
   ''' </summary>
   Public Sub SetRounding()
      Dim group As NumberGroup
      For Each group In NumberSet.Groups
         group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
         group.Numbers(0).Rounded = False

         group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
         group.Numbers(1).Rounded = False
      Next
   End Sub

   ''' <summary>
   ''' Padding and currency flags are assigned before SetDecimalFormatting is called on each of the
   ''' two numbers.
   ''' </summary>
   Public Sub SetFormatting()
      Dim group As NumberGroup
      For Each group In NumberSet.Groups
         group.Numbers(0).DecimalPadding = True
         group.Numbers(0).Currency = False
         group.Numbers(0).SetDecimalFormatting()

         group.Numbers(1).DecimalPadding = True
         group.Numbers(1).Currency = False
         group.Numbers(1).SetDecimalFormatting()
      Next
   End Sub

   Public Sub CalculateSolutions()
      Dim exercise As Exercise

      ' Calculate the exercise solutions
      For Each exercise In Items
         exercise.CalculateSolution()
      Next
   End Sub

   ''' <summary>
   ''' Fonts are applied first and label widths are equalised next. Dimensions are calculated last,
   ''' so they see the final label widths.
   ''' </summary>
   Public Sub RefreshStructure()
      Dim exercise As BasicOperationsExercise

      ' Set the exercise structure font
      For Each exercise In Items
         exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
         exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
      Next

      ' Set the hidden value label widths
      SetHiddenValueLabelWidths()

      ' Set the exercise structure positions
      For Each exercise In Items
         exercise.CalculateDimensions()
      Next


   End Sub

   ''' <summary>
   ''' The first pass finds the widest label, starting from zero. The second pass widens only the
   ''' label of the value each exercise hides. For widths 30, 45 and 38, each hidden Value 1 or
   ''' Value 2 label becomes 45. Exercises hiding any other value keep their widths.
   ''' </summary>
   Public Sub SetHiddenValueLabelWidths()
      Dim widestWidth As Integer                      ' Holds the width of the wifest label in the set
      Dim exercise As BasicOperationsExercise    ' Holds the current exercise

      ' Get the width of the widest label in the set
      For Each exercise In Items
         If exercise.WidestLabel() > widestWidth Then
            widestWidth = exercise.WidestLabel()
         End If
      Next

      ' Set the hidden value labels to the widest width
      For Each exercise In Items
         Select Case exercise.AcquireHiddenValue()
            Case HiddenValueEnumeration.Value1
               exercise.SetValue1LabelWidth(widestWidth)
            Case HiddenValueEnumeration.Value2
               exercise.SetValue2LabelWidth(widestWidth)
         End Select
      Next

   End Sub


    #End Region

    #Region " Properties "

    Public ReadOnly Property HiddenValues() As TCollection(Of Integer)
        Get
            Return _hiddenValues
        End Get
    End Property

    ''' <summary>
    ''' Setting this only stores the choice; exercises pick it up on the next GenerateHiddenValues
    ''' and SetHiddenValues pass.
    ''' </summary>
    <PropertyValueDisplayedAs("Value 1", "Value 2", "Answer", "Random")> _
    <Browsable(True)> _
    Public Property HiddenValue() As HiddenValueEnumeration
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As HiddenValueEnumeration)
            _hiddenValue = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs("Line", "Box", "Blank")> _
    Public Property HiddenValueStyle() As HiddenStyleEnumeration
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As HiddenStyleEnumeration)
            _hiddenValueStyle = value
        End Set
    End Property

   Public Property NumberSet() As NumberSet
      Get
         Return _numberSet
      End Get
      Set(ByVal value As NumberSet)
         _numberSet = value
      End Set
   End Property

   #End Region

   ''' <summary>
   ''' Derived classes fill Items here; every entry point calls it before the steps that iterate
   ''' Items.
   ''' </summary>
   Public MustOverride Sub CreateExercises()

End Class
