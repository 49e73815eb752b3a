' Builds worksheets of number-sequence exercises: each value set holds seven shown terms plus the
' next two terms and a text description of the rule that produced them. GenerateNewData fills
' ValueSets from the easy or difficult pattern builders according to the Difficulty and Decimals
' settings, retrying to avoid repeated patterns. CreateExercises then wraps each value set in an
' exercise at the same index, CreateStructure builds each exercise, and RefreshStructure applies
' fonts, shared answer-line widths and sizes. ValueSets and Items are kept in step by index, so
' Shuffle reorders both with one permutation, and the XML read and write methods save and restore
' the value sets together with the grid-visible options.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel

Public Class NumberPatterns
    Inherits ExerciseSet

#Region "Declarations"

    ''' <summary>
    ''' Used only by GenerateNewData to pick per attempt between decimal or whole patterns and easy
    ''' or difficult patterns when a setting is Mixed.
    ''' </summary>
    Private MyRandom As New Random
    ''' <summary>
    ''' Shared by every instance because the pattern builders are Shared and cannot reach the
    ''' instance generator; all term values come from it.
    ''' </summary>
    Private Shared ReadOnly PatternRandom As New Random

    ''' <summary>
    ''' Index i here matches Items(i) and the exercise's ExerciseIndex; CreateExercises and Shuffle
    ''' both rely on that pairing.
    ''' </summary>
    Private _valueSets As New TCollection(Of NumberPatternsValueSet)
    Private _difficulty As NumberPatternsDifficultyEnumeration = NumberPatternsDifficultyEnumeration.Easy
    Private _decimals As NumberPatternsDecimalsEnumeration = NumberPatternsDecimalsEnumeration.NoDecimals

#End Region

#Region "Properties"

    Public ReadOnly Property ValueSets() As TCollection(Of NumberPatternsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

#Region "Visible Properties"

    ''' <summary>
    ''' The three display strings map in order onto the enumeration values Easy, Difficult and
    ''' Mixed; Mixed makes GenerateNewData choose a level again on every attempt.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs("Easy Patterns", "Difficult Patterns", "Mixed")> _
    Public Property Difficulty() As NumberPatternsDifficultyEnumeration
        Get
            Return _difficulty
        End Get
        Set(ByVal value As NumberPatternsDifficultyEnumeration)
            _difficulty = value
        End Set
    End Property

    ''' <summary>
    ''' The display strings pair in order with NoDecimals, Decimals and Mixed; Decimals divides
    ''' every term and step by ten after the whole-number sequence is built.
    ''' </summary>
    <Browsable(True), _
    PropertyValueDisplayedAs("No Decimals", "Decimals", "Mixed")> _
    Public Property Decimals() As NumberPatternsDecimalsEnumeration
        Get
            Return _decimals
        End Get
        Set(ByVal value As NumberPatternsDecimalsEnumeration)
            _decimals = value
        End Set
    End Property

#End Region

#Region "Generate Properties"

    ''' <summary>
    ''' Adds this set's three editable rows under the node returned by GetInitialProperties, then
    ''' lets GetFinalProperties add the rest, so the rows appear between the common opening and
    ''' closing properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'define
        Dim exerciseSetPE As PropertyEnumerator = Nothing
        Dim current As PropertyEnumerator = Nothing

        'initialize
        exerciseSetPE = GetInitialProperties(propGrid)

        ' Answer Lines is tagged DocumentRefresh, while the two radio rows below are tagged
        ' ExerciseSetGenerate, so a handler reading Tag can tell a display-only change from one
        ' that needs new patterns.
        current = propGrid.AppendProperty(exerciseSetPE, _
            2, "Answer Lines", Me, "AnswerLine", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook
        current.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        current.Property.Comment = "Determines whether an answer line is provided for each exercise."

        current = propGrid.AppendProperty(exerciseSetPE, PropertyIdEnumeration.RadioButton, _
            "Level of Difficulty", Me, "Difficulty", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the row tall enough to show every radio option; with three displayed values the
        ' row is three lines high.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the level of difficulty of the patterns."

        current = propGrid.AppendProperty(exerciseSetPE, PropertyIdEnumeration.RadioButton, _
                "Decimals", Me, "Decimals", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        current.Property.Value.Look = New PropertyRadioButtonLook
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues.Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets whether decimals are used in the patterns."

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Constructors"
    ''' <summary>
    ''' ElementName becomes the XML element name that WriteElement opens, and HasAnswerBank lets
    ''' EditItem push edited solutions into the answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ElementName = "NumberPatterns"
        Name = "Number Patterns"
        Instructions.Text = "Find the pattern."
        HasAnswerBank = True
    End Sub
#End Region

#Region "Initialize Data"

    ''' <summary>
    ''' Order matters: new value sets must exist before exercises are built from them, and exercises
    ''' must exist before their structure is created; the base call runs last on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

#End Region

#Region "Setup After Open"

    ''' <summary>
    ''' No new data is generated here because ReadElement has already restored ValueSets from the
    ''' file; the exercises are rebuilt from them and then formatted before the base setup uses the
    ''' width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

#End Region

#Region "Refresh"

    ''' <summary>
    ''' Base refresh runs first, then the exercises are reformatted and resized from the current
    ''' appearance settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub

#End Region

#Region "Update"

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region

#Region "Generate New Data"

    ''' <summary>
    ''' For each of NumberOfExercises slots, builds a pattern and keeps it unless its pattern text
    ''' matches an earlier slot; after 2000 rejected retries the last duplicate is accepted and
    ''' counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'define
        Dim isDuplicate As Boolean
        Dim counter As Integer

        Dim pattern As String = String.Empty
        Dim solution As String = String.Empty

        'initialize
        Dim isDecimals As Boolean
        Dim allowMixedDecimals As Boolean
        ' When Decimals is Mixed, isDecimals keeps its default False here and is chosen at random
        ' inside the loop instead.
        Select Case Decimals
            Case NumberPatternsDecimalsEnumeration.NoDecimals
                isDecimals = False
            Case NumberPatternsDecimalsEnumeration.Decimals
                isDecimals = True
            Case NumberPatternsDecimalsEnumeration.Mixed
                allowMixedDecimals = True
        End Select

        Dim isDifficult As Boolean
        Dim allowMixedDifficulty As Boolean
        Select Case Difficulty
            Case NumberPatternsDifficultyEnumeration.Easy
                isDifficult = False
            Case NumberPatternsDifficultyEnumeration.Difficult
                isDifficult = True
            Case NumberPatternsDifficultyEnumeration.Mixed
                allowMixedDifficulty = True
        End Select

        ' Clearing both first means a regeneration never mixes old and new sets, and the duplicate
        ' count reflects this run only.
        ValueSets.Clear()
        DuplicateCount = 0

        'generate
        Dim Index As Integer
        Dim j As Integer
        For Index = 0 To NumberOfExercises - 1
            ' The retry counter restarts for every slot, so each slot gets its own allowance of
            ' attempts.
            counter = 0

            Do
                If allowMixedDecimals Then
                    ' Next(2) returns 0 or 1, which CBool turns into False or True, giving an even
                    ' chance of each choice on every attempt.
                    isDecimals = CBool(MyRandom.Next(2))
                End If

                If allowMixedDifficulty Then
                    isDifficult = CBool(MyRandom.Next(2))
                End If

                If isDifficult Then
                    GetDifficultPattern(pattern, solution, isDecimals)
                Else
                    GetEasyPattern(pattern, solution, isDecimals)
                End If

                'check against prior exercises for duplicates
                For j = 0 To Index - 1
                    If pattern = ValueSets.Item(j).Pattern Then
                        isDuplicate = True
                        Exit For
                    Else
                        isDuplicate = False
                    End If
                Next j

                'create and assign value set
                If Not isDuplicate Then
                    Dim vs As New NumberPatternsValueSet
                    vs.Pattern = pattern
                    vs.Solution = solution

                    ValueSets.Add(vs)
                    Exit Do
                Else
                    ' The counter is checked before it is increased, so a slot gets 2001 attempts
                    ' in all before a duplicate is taken, which guarantees the loop ends even when
                    ' few distinct patterns exist.
                    If counter = 2000 Then
                        'create and assign value set
                        Dim vs As New NumberPatternsValueSet
                        vs.Pattern = pattern
                        vs.Solution = solution

                        ValueSets.Add(vs)

                        DuplicateCount += 1

                        Exit Do
                    Else
                        counter += 1
                    End If
                End If
            Loop
        Next

        ' Set only when at least one duplicate was forced in, so it is never switched back off
        ' here.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Picks one of four arithmetic sequences: adding a small or large step, or subtracting a small
    ''' or large step, always with one constant step. Seven terms go into pattern with a trailing
    ''' separator, and solution gets the next two terms followed by the step text in parentheses.
    ''' </summary>
    Private Shared Sub GetEasyPattern(ByRef pattern As String, ByRef solution As String, ByVal isDecimals As Boolean)
        'define and initialize
        Dim operatorValue As String = String.Empty
        Dim myRandom As Random = PatternRandom

        'initialize
        Dim x As Integer = myRandom.Next(4)
        Dim initialNumber As Integer
        Dim incrementedNumber As Integer

        Dim r1Value As Single
        Dim r2Value As Single
        Dim r3Value As Single
        Dim r4Value As Single
        Dim r5Value As Single
        Dim r6Value As Single
        Dim r7Value As Single
        Dim ansRight1Value As Single
        Dim ansRight2Value As Single

        '+ 2 + 2 + 2 + 2 + 2
        If x = 0 Then
            ' Start 0 to 69 with step 2 to 5; for example start 10, step 3 gives 10, 13, 16, 19,
            ' 22, 25, 28 and the solution 31, 34 (+ 3).
            initialNumber = myRandom.Next(70)
            incrementedNumber = myRandom.Next(4) + 2

            If isDecimals Then
                operatorValue = "(+ " & CStr(incrementedNumber * 0.1) & ")"
            Else
                operatorValue = "(+ " & CStr(incrementedNumber) & ")"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + incrementedNumber
            r4Value = r3Value + incrementedNumber
            r5Value = r4Value + incrementedNumber
            r6Value = r5Value + incrementedNumber
            r7Value = r6Value + incrementedNumber
            ansRight1Value = r7Value + incrementedNumber
            ansRight2Value = ansRight1Value + incrementedNumber

        ElseIf x = 1 Then
            ' Same shape as the first branch but with a start of 0 to 29 and a larger step of 6 to
            ' 9.
            initialNumber = myRandom.Next(30)
            incrementedNumber = myRandom.Next(4) + 6

            If isDecimals Then
                operatorValue = "(+ " & CStr(incrementedNumber * 0.1) & ")"
            Else
                operatorValue = "(+ " & CStr(incrementedNumber) & ")"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + incrementedNumber
            r4Value = r3Value + incrementedNumber
            r5Value = r4Value + incrementedNumber
            r6Value = r5Value + incrementedNumber
            r7Value = r6Value + incrementedNumber
            ansRight1Value = r7Value + incrementedNumber
            ansRight2Value = ansRight1Value + incrementedNumber

            '- 2 - 2 - 2 - 2 - 2
        ElseIf x = 2 Then
            ' Start 45 to 84 with step 2 to 5; after eight subtractions the lowest possible last
            ' term is 45 - 8 x 5 = 5, so the sequence stays above zero.
            initialNumber = myRandom.Next(40) + 45
            incrementedNumber = myRandom.Next(4) + 2

            If isDecimals Then
                operatorValue = "(- " & CStr(incrementedNumber * 0.1) & ")"
            Else
                operatorValue = "(- " & CStr(incrementedNumber) & ")"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value - incrementedNumber
            r4Value = r3Value - incrementedNumber
            r5Value = r4Value - incrementedNumber
            r6Value = r5Value - incrementedNumber
            r7Value = r6Value - incrementedNumber
            ansRight1Value = r7Value - incrementedNumber
            ansRight2Value = ansRight1Value - incrementedNumber
        ElseIf x = 3 Then
            ' Start 75 to 99 with step 6 to 9; the worst case gives 75 - 8 x 9 = 3 for the last
            ' term, again staying above zero.
            initialNumber = myRandom.Next(25) + 75
            incrementedNumber = myRandom.Next(4) + 6

            If isDecimals Then
                operatorValue = "(- " & CStr(incrementedNumber * 0.1) & ")"
            Else
                operatorValue = "(- " & CStr(incrementedNumber) & ")"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value - incrementedNumber
            r4Value = r3Value - incrementedNumber
            r5Value = r4Value - incrementedNumber
            r6Value = r5Value - incrementedNumber
            r7Value = r6Value - incrementedNumber
            ansRight1Value = r7Value - incrementedNumber
            ansRight2Value = ansRight1Value - incrementedNumber
        End If

        ' Scaling happens after the whole-number terms are built, so the rule holds exactly in
        ' tenths; for example 10, 13, 16 becomes 1, 1.3, 1.6 with step text (+ 0.3).
        If isDecimals Then
            r1Value = CSng(r1Value * 0.1)
            r2Value = CSng(r2Value * 0.1)
            r3Value = CSng(r3Value * 0.1)
            r4Value = CSng(r4Value * 0.1)
            r5Value = CSng(r5Value * 0.1)
            r6Value = CSng(r6Value * 0.1)
            r7Value = CSng(r7Value * 0.1)
            ansRight1Value = CSng(ansRight1Value * 0.1)
            ansRight2Value = CSng(ansRight2Value * 0.1)
        End If

        ' The trailing comma and space leave room for the answer that follows the shown terms.
        pattern = CStr(r1Value) & ", " & CStr(r2Value) & ", " & CStr(r3Value) & ", " & CStr(r4Value) & ", " & CStr(r5Value) & ", " & CStr(r6Value) & ", " & CStr(r7Value) & ", "
        solution = CStr(ansRight1Value) & ", " & CStr(ansRight2Value) & " " & operatorValue
    End Sub

    ''' <summary>
    ''' Picks one of twelve sequences whose steps change: alternating add and subtract, doubling
    ''' then adding or subtracting, and steps that grow or shrink each time. It always computes nine
    ''' terms, shows the first seven in pattern and puts terms eight and nine plus the rule text
    ''' into solution.
    ''' </summary>
    Private Shared Sub GetDifficultPattern(ByRef pattern As String, ByRef solution As String, ByVal isDecimals As Boolean)
        'define and initialize
        Dim operatorValue As String = String.Empty
        Dim myRandom As Random = PatternRandom

        'initialize
        Dim x As Integer = myRandom.Next(12)
        Dim initialNumber As Integer
        Dim incrementedNumber As Integer
        Dim decrementedNumber As Integer

        Dim r1Value As Single
        Dim r2Value As Single
        Dim r3Value As Single
        Dim r4Value As Single
        Dim r5Value As Single
        Dim r6Value As Single
        Dim r7Value As Single
        Dim r8Value As Single
        Dim r9Value As Single

        If x = 0 Then
            'increment first, subtract second
            initialNumber = myRandom.Next(60) + 10
            incrementedNumber = myRandom.Next(7) + 2
            decrementedNumber = myRandom.Next(incrementedNumber) + 1

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr((incrementedNumber + 1) * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr((incrementedNumber + 2) * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " - " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber + 1) + " - " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber + 2) + " - " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value - decrementedNumber
            r4Value = r3Value + (incrementedNumber + 1)
            r5Value = r4Value - decrementedNumber
            r6Value = r5Value + (incrementedNumber + 2)
            r7Value = r6Value - decrementedNumber
            r8Value = r7Value + (incrementedNumber + 3)
            r9Value = r8Value - decrementedNumber

        ElseIf x = 1 Then
            'subtract first, increment second
            initialNumber = myRandom.Next(50) + 40
            incrementedNumber = myRandom.Next(7) + 2
            decrementedNumber = myRandom.Next(incrementedNumber) + 1

            If isDecimals Then
                operatorValue = "(- " + CStr(incrementedNumber * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr((incrementedNumber + 1) * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr((incrementedNumber + 2) * 0.1) + "...)"
            Else
                operatorValue = "(- " + CStr(incrementedNumber) + " + " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber + 1) + " + " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber + 2) + " + " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value + decrementedNumber
            r4Value = r3Value - (incrementedNumber + 1)
            r5Value = r4Value + decrementedNumber
            r6Value = r5Value - (incrementedNumber + 2)
            r7Value = r6Value + decrementedNumber
            r8Value = r7Value - (incrementedNumber + 3)
            r9Value = r8Value + decrementedNumber

        ElseIf x = 2 Then
            ' The add step is 2 to 6 and Next(inc - 1) + 1 keeps the subtraction between 1 and inc
            ' - 1, so each add and subtract pair rises by at least one.
            initialNumber = myRandom.Next(60) + 10
            incrementedNumber = myRandom.Next(5) + 2
            decrementedNumber = myRandom.Next(incrementedNumber - 1) + 1

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr(incrementedNumber * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr(incrementedNumber * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " - " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber) + " - " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber) + " - " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value - decrementedNumber
            r4Value = r3Value + incrementedNumber
            r5Value = r4Value - decrementedNumber
            r6Value = r5Value + incrementedNumber
            r7Value = r6Value - decrementedNumber
            r8Value = r7Value + incrementedNumber
            r9Value = r8Value - decrementedNumber

        ElseIf x = 3 Then
            ' The add-back step is always at least one more than the subtraction, because it is
            ' Next(5) + inc + 1, so each subtract and add pair rises overall.
            initialNumber = myRandom.Next(60) + 5
            incrementedNumber = myRandom.Next(5) + 1
            decrementedNumber = myRandom.Next(5) + incrementedNumber + 1

            If isDecimals Then
                operatorValue = "(- " + CStr(incrementedNumber * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr(incrementedNumber * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr(incrementedNumber * 0.1) + "...)"
            Else
                operatorValue = "(- " + CStr(incrementedNumber) + " + " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber) + " + " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber) + " + " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value + decrementedNumber
            r4Value = r3Value - incrementedNumber
            r5Value = r4Value + decrementedNumber
            r6Value = r5Value - incrementedNumber
            r7Value = r6Value + decrementedNumber
            r8Value = r7Value - incrementedNumber
            r9Value = r8Value + decrementedNumber

        ElseIf x = 4 Then
            'doubling
            initialNumber = myRandom.Next(4) + 1
            incrementedNumber = myRandom.Next(3) + 1

            If isDecimals Then
                operatorValue = "(x 2 + " + CStr(incrementedNumber * 0.1) + " x 2 + " + CStr(incrementedNumber * 0.1) + " x 2 + " + CStr(incrementedNumber * 0.1) + "...)"
            Else
                operatorValue = "(x 2 + " + CStr(incrementedNumber) + " x 2 + " + CStr(incrementedNumber) + " x 2 + " + CStr(incrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value * 2
            r3Value = r2Value + incrementedNumber
            r4Value = r3Value * 2
            r5Value = r4Value + incrementedNumber
            r6Value = r5Value * 2
            r7Value = r6Value + incrementedNumber
            r8Value = r7Value * 2
            r9Value = r8Value + incrementedNumber

        ElseIf x = 5 Then
            ' Start 2 to 7, and the subtracted amount is 1 up to start - 1; the start of at least
            ' 2 keeps Next(start - 1) valid and the amount below the start, so each
            ' double-then-subtract step grows the value.
            initialNumber = myRandom.Next(6) + 2
            incrementedNumber = myRandom.Next(initialNumber - 1) + 1

            If isDecimals Then
                operatorValue = "(x 2 - " + CStr(incrementedNumber * 0.1) + " x 2 - " + CStr(incrementedNumber * 0.1) + " x 2 - " + CStr(incrementedNumber * 0.1) + "...)"
            Else
                operatorValue = "(x 2 - " + CStr(incrementedNumber) + " x 2 - " + CStr(incrementedNumber) + " x 2 - " + CStr(incrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value * 2
            r3Value = r2Value - incrementedNumber
            r4Value = r3Value * 2
            r5Value = r4Value - incrementedNumber
            r6Value = r5Value * 2
            r7Value = r6Value - incrementedNumber
            r8Value = r7Value * 2
            r9Value = r8Value - incrementedNumber

        ElseIf x = 6 Then
            'counting backwards +9 +8 +7
            initialNumber = myRandom.Next(50)
            incrementedNumber = myRandom.Next(4) + 7

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " + " + CStr((incrementedNumber - 1) * 0.1) + " + " + CStr((incrementedNumber - 2) * 0.1) + " + " + CStr((incrementedNumber - 3) * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " + " + CStr(incrementedNumber - 1) + " + " + CStr(incrementedNumber - 2) + " + " + CStr(incrementedNumber - 3) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + (incrementedNumber - 1)
            r4Value = r3Value + (incrementedNumber - 2)
            r5Value = r4Value + (incrementedNumber - 3)
            r6Value = r5Value + (incrementedNumber - 4)
            r7Value = r6Value + (incrementedNumber - 5)
            r8Value = r7Value + (incrementedNumber - 6)
            r9Value = r8Value + (incrementedNumber - 7)

        ElseIf x = 7 Then
            'counting +1 +3 +5 +7
            initialNumber = myRandom.Next(30)
            incrementedNumber = myRandom.Next(6) + 1

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " + " + CStr((incrementedNumber + 2) * 0.1) + " + " + CStr((incrementedNumber + 4) * 0.1) + " + " + CStr((incrementedNumber + 6) * 0.1) + " + " + CStr((incrementedNumber + 8) * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " + " + CStr(incrementedNumber + 2) + " + " + CStr(incrementedNumber + 4) + " + " + CStr(incrementedNumber + 6) + " + " + CStr(incrementedNumber + 8) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + incrementedNumber + 2
            r4Value = r3Value + incrementedNumber + 4
            r5Value = r4Value + incrementedNumber + 6
            r6Value = r5Value + incrementedNumber + 8
            r7Value = r6Value + incrementedNumber + 10
            r8Value = r7Value + incrementedNumber + 12
            r9Value = r8Value + incrementedNumber + 14

        ElseIf x = 8 Then
            ' Start 90 to 99 and subtractions of inc, inc + 2 up to inc + 14 with inc 1 to 3; the
            ' largest total taken away is 8 x 3 + 56 = 80, so the ninth term is at least 10.
            initialNumber = myRandom.Next(10) + 90
            incrementedNumber = myRandom.Next(3) + 1

            If isDecimals Then
                operatorValue = "(- " + CStr(incrementedNumber * 0.1) + " - " + CStr((incrementedNumber + 2) * 0.1) + " - " + CStr((incrementedNumber + 4) * 0.1) + " - " + CStr((incrementedNumber + 6) * 0.1) + " - " + CStr((incrementedNumber + 8) * 0.1) + "...)"
            Else
                operatorValue = "(- " + CStr(incrementedNumber) + " - " + CStr(incrementedNumber + 2) + " - " + CStr(incrementedNumber + 4) + " - " + CStr(incrementedNumber + 6) + " - " + CStr(incrementedNumber + 8) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value - (incrementedNumber + 2)
            r4Value = r3Value - (incrementedNumber + 4)
            r5Value = r4Value - (incrementedNumber + 6)
            r6Value = r5Value - (incrementedNumber + 8)
            r7Value = r6Value - (incrementedNumber + 10)
            r8Value = r7Value - (incrementedNumber + 12)
            r9Value = r8Value - (incrementedNumber + 14)

        ElseIf x = 9 Then
            'counting +1 +2 +3 +4
            initialNumber = myRandom.Next(50)
            incrementedNumber = myRandom.Next(5) + 2

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " + " + CStr((incrementedNumber + 1) * 0.1) + " + " + CStr((incrementedNumber + 2) * 0.1) + " + " + CStr((incrementedNumber + 3) * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " + " + CStr(incrementedNumber + 1) + " + " + CStr(incrementedNumber + 2) + " + " + CStr(incrementedNumber + 3) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + incrementedNumber + 1
            r4Value = r3Value + incrementedNumber + 2
            r5Value = r4Value + incrementedNumber + 3
            r6Value = r5Value + incrementedNumber + 4
            r7Value = r6Value + incrementedNumber + 5
            r8Value = r7Value + incrementedNumber + 6
            r9Value = r8Value + incrementedNumber + 7

        ElseIf x = 10 Then
            ' Like the first branch but both alternating steps add, so the sequence rises on every
            ' step.
            initialNumber = myRandom.Next(60) + 10
            incrementedNumber = myRandom.Next(7) + 2
            decrementedNumber = myRandom.Next(incrementedNumber) + 1

            If isDecimals Then
                operatorValue = "(+ " + CStr(incrementedNumber * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr((incrementedNumber + 1) * 0.1) + " + " + CStr(decrementedNumber * 0.1) _
                    + " + " + CStr((incrementedNumber + 2) * 0.1) + "...)"
            Else
                operatorValue = "(+ " + CStr(incrementedNumber) + " + " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber + 1) + " + " + CStr(decrementedNumber) _
                    + " + " + CStr(incrementedNumber + 2) + " + " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value + incrementedNumber
            r3Value = r2Value + decrementedNumber
            r4Value = r3Value + (incrementedNumber + 1)
            r5Value = r4Value + decrementedNumber
            r6Value = r5Value + (incrementedNumber + 2)
            r7Value = r6Value + decrementedNumber
            r8Value = r7Value + (incrementedNumber + 3)
            r9Value = r8Value + decrementedNumber

        ElseIf x = 11 Then
            ' Everything subtracts; with the worst case of start 50, inc 5 and a second step of 5,
            ' the total taken away is 26 + 20 = 46, leaving 4 as the lowest ninth term.
            initialNumber = myRandom.Next(50) + 50
            incrementedNumber = myRandom.Next(4) + 2
            decrementedNumber = myRandom.Next(incrementedNumber) + 1

            If isDecimals Then
                operatorValue = "(- " + CStr(incrementedNumber * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr((incrementedNumber + 1) * 0.1) + " - " + CStr(decrementedNumber * 0.1) _
                    + " - " + CStr((incrementedNumber + 2) * 0.1) + "...)"
            Else
                operatorValue = "(- " + CStr(incrementedNumber) + " - " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber + 1) + " - " + CStr(decrementedNumber) _
                    + " - " + CStr(incrementedNumber + 2) + " - " + CStr(decrementedNumber) + "...)"
            End If

            r1Value = initialNumber
            r2Value = r1Value - incrementedNumber
            r3Value = r2Value - decrementedNumber
            r4Value = r3Value - (incrementedNumber + 1)
            r5Value = r4Value - decrementedNumber
            r6Value = r5Value - (incrementedNumber + 2)
            r7Value = r6Value - decrementedNumber
            r8Value = r7Value - (incrementedNumber + 3)
            r9Value = r8Value - decrementedNumber
        End If

        ' Applied to all nine terms so the shown terms and both answers share one scale; the rule
        ' text was already scaled above.
        If isDecimals Then
            r1Value = CSng(r1Value * 0.1)
            r2Value = CSng(r2Value * 0.1)
            r3Value = CSng(r3Value * 0.1)
            r4Value = CSng(r4Value * 0.1)
            r5Value = CSng(r5Value * 0.1)
            r6Value = CSng(r6Value * 0.1)
            r7Value = CSng(r7Value * 0.1)
            r8Value = CSng(r8Value * 0.1)
            r9Value = CSng(r9Value * 0.1)
        End If

        pattern = CStr(r1Value) & ", " & CStr(r2Value) & ", " & CStr(r3Value) & ", " & _
            CStr(r4Value) & ", " & CStr(r5Value) & ", " & CStr(r6Value) & ", " & _
            CStr(r7Value) & ", "
        ' Terms eight and nine form the answer, matching the two answer terms in the easy builder.
        solution = CStr(r8Value) & ", " & CStr(r9Value) & " " & operatorValue

    End Sub


#End Region

#Region "Exercise Methods"

    ''' <summary>
    ''' Rebuilds Items from scratch, one exercise per value set, stamping each with its position so
    ''' later edits can find its answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim exercise As NumberPatternsExercise

        For index As Integer = 0 To ValueSets.Count - 1
            exercise = New NumberPatternsExercise(ValueSets.Item(index))
            exercise.ExerciseIndex = index

            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Every item is built in place; it must run after CreateExercises, or it works on stale or
    ''' empty items.
    ''' </summary>
    Public Sub CreateStructure()
        Dim exercise As Exercise
        For Each exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Fonts and numbering are set before the answer lines, and dimensions are calculated last so
    ''' that they see the final fonts and the answer-line width.
    ''' </summary>
    Public Sub RefreshStructure()

        'fonts: appearance and numbering
        Dim exercise As NumberPatternsExercise
        ' The loop variable is typed as the derived exercise, so every item in Items is expected
        ' to be one; CreateExercises only adds that type.
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        'caldimensions
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Measures every exercise's answer label and gives all of them the widest value so the answer
    ''' lines line up; with no items the width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        'define
        Dim width As Integer
        ' Read once so every exercise gets the same on or off state from the Answer Lines option.
        Dim value As Boolean = AnswerLine
        Dim maxWidth As Integer

        'set width of the total width of all answer labels
        Dim exercise As NumberPatternsExercise
        For Each exercise In Items
            width = exercise.AcquireAnswerLabelWidth()
            If width > maxWidth Then maxWidth = width
        Next

        'apply to all exercises
        Dim ex As NumberPatternsExercise
        For Each ex In Items
            ex.AnswerLineWidth = maxWidth
            ex.SetAnswerLineVisibility(value)
        Next

    End Sub


#End Region

#Region "Shuffle"

    ''' <summary>
    ''' Reorders value sets and exercises with one scrambled index list so position i in each still
    ''' refers to the same pattern; Items must have at least as many entries as ValueSets.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim nums As TCollection(Of Integer)
        Dim vSets As New TCollection(Of NumberPatternsValueSet)
        Dim exs As New ItemCollection

        'create random sort order
        nums = GetScrambledIntegers(ValueSets.Count)

        'value sets collection
        For i As Integer = 0 To ValueSets.Count - 1
            ' Clones are taken before the live collections are cleared, so the items being copied
            ' are still reachable.
            vSets.Add(CType(ValueSets(nums(i)).Clone, NumberPatternsValueSet))
            exs.Add(CType(Items(nums(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        ' The items are cloned again on the way back in, so the stored objects are new instances,
        ' not the ones in the temporary lists.
        For Each vs As NumberPatternsValueSet In vSets
            ValueSets.Add(CType(vs.Clone, NumberPatternsValueSet))
        Next

        For Each ex As Exercise In exs
            Me.Items.Add(CType(ex.Clone, Exercise))
        Next

    End Sub

#End Region

#Region "Read/Write XML"

    ''' <summary>
    ''' Writes, in this order, the grid options from the General category, the base set data, then a
    ''' ValueSets element holding one entry per value set; ReadElement reads back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'element start
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'properties
        writer = WriteProperties(writer, Me, "General")

        'base data
        writer = MyBase.WriteElement(writer)

        'value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        ' Each value set writes itself through the shared writer and hands it back, so the
        ' returned writer is the one used next.
        For Each item As NumberPatternsValueSet In ValueSets
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'element end
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Stores only the option settings, not the generated value sets, wrapped in an Options
    ''' element.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        'element start
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        'properties
        writer = WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        'element end
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Reads the General options first, then base data, then adds one value set for each child
    ''' element under the first ValueSets element found below the current node.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'properties
        ReadProperties(iterator, Me, "General")

        'exercise set data
        MyBase.ReadElement(iterator)

        'read all value sets
        Dim iterator1 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ' Moves onto the first ValueSets match so its child elements can be selected; the code
        ' assumes that element is present.
        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator1.Count > 0 Then
            ' Items are added to whatever ValueSets already holds, so the collection is expected
            ' to be empty when a file is read.
            Do While iterator1.MoveNext
                Dim vs As New NumberPatternsValueSet
                ' Each value set reads from the child elements of its own entry, not from the
                ' entry element itself.
                Dim iterator2 As XPathNodeIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
                vs.ReadXml(iterator2)
                ValueSets.Add(vs)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: the General options, then the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'general
        ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "Exercise Methods"
    ''' <summary>
    ''' Opens the editor for an exercise and, if the edit is accepted, rewrites that exercise's
    ''' answer-bank entry at its ExerciseIndex with the newly formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim ex As NumberPatternsExercise = CType(item, NumberPatternsExercise)
            If ex.Edit() Then
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution())
                Return True
            Else
                ' Nothing converts to False for a Boolean, so a cancelled edit, a null item or a
                ' non-exercise item all return False.
                Return Nothing
            End If
        End If
    End Function
#End Region

#Region "Clone"

    ''' <summary>
    ''' MemberwiseClone copies field references, so the value set collection is replaced with its
    ''' own clone to keep the copy from sharing the original's list; the base class then finishes
    ''' the copy through MyBase.Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As NumberPatterns = CType(MemberwiseClone(), NumberPatterns)
        ' MyRandom is not replaced, so the clone and the original use the same generator object.
        myClone._valueSets = CType(ValueSets.Clone(), TCollection(Of NumberPatternsValueSet))
        myClone = CType(MyBase.Clone(myClone), NumberPatterns)
        Return myClone
    End Function

#End Region

End Class
