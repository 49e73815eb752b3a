Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items

''' <summary>
''' Base for sets whose answer lines start at one shared offset across every exercise.
''' </summary>
Public MustInherit Class GeneralOperations
    Inherits ExerciseSet

#Region " Methods "

    Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim previousEnumerator As PropertyEnumerator = Nothing
        Dim currentEnumerator As PropertyEnumerator = Nothing

        ' Create the default number and money ranges
        previousEnumerator = GetInitialProperties(propGrid)

        ' Answer lines
        currentEnumerator = propGrid.AppendProperty(previousEnumerator, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        currentEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        currentEnumerator.Property.Value.Look = New PropertyCheckboxLook()
        ' Visibility is applied by SetAnswerLines during RefreshStructure, so no exercises
        ' need to be rebuilt.
        currentEnumerator.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        currentEnumerator.Property.Comment = "Determines whether an answer line is provided for each exercise."

        Return previousEnumerator
    End Function

    ''' <summary>
    ''' Existing exercises are not reused: new data first, then exercises, then their layouts.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Sub CreateStructure()
        Dim exercise As Exercise

        ' Set the item structures
        For Each exercise In Items
            exercise.CreateStructure()
        Next

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' The currency alignment factor is computed once for the whole set, so every exercise
    ''' aligns its amounts the same way.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As GeneralExercise
        Dim currencyAlignmentFactor As Integer

        ' Calculate the currency alignment factor
        currencyAlignmentFactor = AcquireCurrencyAlignmentFactor()

        ' Set the exercise structure font
        For Each exercise In Items
            exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        ' Set the answer lines
        SetAnswerLines()

        ' Set the exercise structure positions
        For Each exercise In Items
            exercise.CalculateDimensions()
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
    ''' Every exercise gets the widest answer label width in the set. With labels of 60 and 85,
    ''' both lines start at 85. Visibility is set on every pass, so lines are hidden as well as
    ''' shown.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim currentAnswerWidth As Integer                     ' Holds the answer line with
        Dim widestAnswerLabel As Integer                      ' Holds the width of the widest label (the answer line starts after the widest label)
        Dim exercise As Exercise                              ' Holds each exercise as it is processed
        Dim showAnswerLines As Boolean                        ' Determines whether the answer lines are displayed or hidden

        ' Determine whether the answer lines are shown
        showAnswerLines = AnswerLine

        ' Discover the widest answer label
        For Each exercise In Items()
            currentAnswerWidth = exercise.AcquireAnswerLabelWidth()
            If currentAnswerWidth > widestAnswerLabel Then widestAnswerLabel = currentAnswerWidth
        Next


        ' Set the answer line position value
        For Each exercise In Items()
            exercise.AnswerLineWidth = widestAnswerLabel
            exercise.SetAnswerLineVisibility(showAnswerLines)
        Next
    End Sub

    Public Overrides Function Clone() As Object
        Return Nothing
    End Function

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        Return False
    End Function

    Public Overrides Sub GenerateNewData()

    End Sub

#End Region
    ''' <summary>
    ''' Items must be GeneralExercise objects, because RefreshStructure casts each item to that
    ''' type.
    ''' </summary>
    Public MustOverride Sub CreateExercises()
End Class
