' Builds a worksheet of match-up arithmetic problems: it exposes its settings to a Smart Property
' Grid, draws random operand pairs, turns them into exercises, formats them, and saves or loads
' them as XML. Settings flow from the grid-bound properties into GenerateNewData, which fills
' ValueSets with one MatchUpValueSet per exercise. SetMatchingIndexes and SetSolutions then work
' on those sets, CreateExercises wraps each one in a MatchUpExercise, and CreateStructure and
' RefreshStructure lay them out. ValueSets and Items are paired by position, and Shuffle reorders
' both with one permutation to keep that pairing. After loading, SetupAfterOpen rebuilds the
' exercises from the value sets read by ReadElement instead of generating new ones.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid 'for Smart Property Grid
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

Namespace BasicNumberOperations
    ''' <summary>Match-up activities.</summary>
    Public Class MatchUp
        Inherits DocData.ExerciseSet
#Region "Member Variables"
        ''' <summary>
        ''' One Random per instance, used for every operand and operation draw. Clone copies the
        ''' reference with MemberwiseClone, so a clone shares this generator with its source.
        ''' </summary>
        Private _myRandom As New Random

        ''' <summary>
        ''' Holds one value set per exercise, in the same order as Items. CreateExercises builds the
        ''' exercise at position i from the set at position i.
        ''' </summary>
        Private _valueSets As New TCollection(Of MatchUpValueSet)

        ''' <summary>
        ''' Number of problems drawn into each value set. GetOperationValuesCollection loops this
        ''' many times.
        ''' </summary>
        Private _numberOfMatchUps As Integer = 10
        ''' <summary>
        ''' Read as a combination of check-box flags by GetSelectedOperationArray, not as a single
        ''' operation.
        ''' </summary>
        Private _operation As OperationEnumerations = OperationEnumerations.Addition
        ''' <summary>
        ''' The operand ranges are inclusive at both ends, so the defaults let each operand run from
        ''' 1 through 20.
        ''' </summary>
        Private _firstValueRangeHigh As Integer = 20
        Private _firstValueRangeLow As Integer = 1
        Private _secondValueRangeHigh As Integer = 20
        Private _secondValueRangeLow As Integer = 1
        ''' <summary>
        ''' Passed to each exercise in RefreshStructure to choose how matches are shown.
        ''' </summary>
        Private _matchingOptions As MatchingEnumeration = MatchingEnumeration.LettersAndLines
        ''' <summary>
        ''' Measured in hundredths of an inch according to the grid comment, so 700 is 7 inches.
        ''' </summary>
        Private _matchUpWidth As Integer = 700
#End Region

#Region "Smart Property Grid"
        ''' <summary>Gets all the value sets in the collection.</summary>
        Public ReadOnly Property ValueSets() As TCollection(Of MatchUpValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The grid validator limits this count to 1 through 30. GetOperationValuesCollection runs
        ''' one draw loop per match-up.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 30)> _
        Public Property NumberOfMatchUps() As Integer
            Get
                Return _numberOfMatchUps
            End Get
            Set(ByVal Value As Integer)
                _numberOfMatchUps = Value
            End Set
        End Property

        ''' <summary>
        ''' The four display names label the check boxes. Each selected box contributes one flag to
        ''' the stored value, which GetSelectedOperationArray breaks apart again.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")> _
        Public Property Operation() As OperationEnumerations
            Get
                Return _operation
            End Get
            Set(ByVal Value As OperationEnumerations)
                _operation = Value
            End Set
        End Property

        ''' <summary>
        ''' The inclusive top of the value1 draw. For division it bounds the quotient rather than
        ''' the dividend, because the dividend is later multiplied up.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property FirstValueRangeHigh() As Integer
            Get
                Return _firstValueRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _firstValueRangeHigh = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property FirstValueRangeLow() As Integer
            Get
                Return _firstValueRangeLow
            End Get
            Set(ByVal Value As Integer)
                _firstValueRangeLow = Value
            End Set
        End Property

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property SecondValueRangeHigh() As Integer
            Get
                Return _secondValueRangeHigh
            End Get
            Set(ByVal Value As Integer)
                _secondValueRangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' For division, the second range supplies the divisor. With the grid minimum of 1, a
        ''' divisor set through the grid cannot be zero.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)> _
        Public Property SecondValueRangeLow() As Integer
            Get
                Return _secondValueRangeLow
            End Get
            Set(ByVal Value As Integer)
                _secondValueRangeLow = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("Letters", "Lines", "Letters and Lines")> _
        Public Property MatchingOptions() As MatchingEnumeration
            Get
                Return _matchingOptions
            End Get
            Set(ByVal Value As MatchingEnumeration)
                _matchingOptions = Value
            End Set
        End Property

        ''' <summary>
        ''' The width is passed to every exercise in RefreshStructure. Its DocumentRefresh tag sets
        ''' it apart from the settings that regenerate data.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 1400)> _
        Public Property MatchUpWidth() As Integer
            Get
                Return _matchUpWidth
            End Get
            Set(ByVal Value As Integer)
                _matchUpWidth = Value
            End Set
        End Property

        ''' <summary>Gets the properties for adding to the smart property grid control.</summary>
        ''' <param name="propGrid">Smart property grid control used to add the property.</param>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            ' A null grid is rejected before GetInitialProperties runs, so no partial property
            ' list is built.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim enumerator, enumerator1 As PropertyEnumerator

            ' Every entry below is appended under the root returned here. GetFinalProperties
            ' closes the list at the end.
            enumerator = GetInitialProperties(propGrid)

            ' Number of MatchUps
            enumerator1 = propGrid.AppendProperty(enumerator, _
            PropertyIdEnumeration.UpDownButton5, "Number of Match-Ups", _
            Me, "NumberOfMatchUps", "")
            enumerator1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' The ExerciseSetGenerate tag marks this entry, the operation flags and all four range
            ' entries. MatchingOptions uses ExerciseSetUpdate instead, and Width uses
            ' DocumentRefresh.
            enumerator1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            enumerator1.Property.Comment = "Sets the number of match-up operations in each exercise." & _
            " Range 1 to 30."

            ' Operation(s)
            enumerator1 = propGrid.AppendProperty(enumerator, _
            PropertyIdEnumeration.CheckBox, "Operation", Me, "Operation", "")
            enumerator1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            enumerator1.Property.Value.Look = New PropertyCheckboxLook
            ' The row height is set to the number of displayed values (four here), so every check
            ' box is visible at once.
            enumerator1.Property.HeightMultiplier = enumerator1.Property.Value.GetDisplayedValues.Length
            enumerator1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            enumerator1.Property.Comment = "Sets the operations. NOTE: If no operations are selected," & _
            " the activity will default to the addition operation."

            'First Value Range
            Dim enumerator2 As PropertyEnumerator = Nothing

            ' The first and second ranges each get a sub-category, so their matching "Range High"
            ' and "Range Low" labels stay distinct.
            enumerator1 = propGrid.AppendSubCategory(enumerator, PropertyIdEnumeration.General, "First Value")
            enumerator2 = propGrid.AppendProperty(enumerator1, _
            PropertyIdEnumeration.General, "Range High", Me, "FirstValueRangeHigh", "")
            enumerator2.Property.Comment = "Sets the high end of the value range." & _
            " Valid values: 1 to 999."
            enumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            enumerator2 = propGrid.AppendProperty(enumerator1, _
            PropertyIdEnumeration.General, "Range Low", Me, "FirstValueRangeLow", "")
            enumerator2.Property.Comment = "Sets the low end of the value range." & _
            " Valid values: 1 to 999."
            enumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Second Value Range
            enumerator1 = propGrid.AppendSubCategory(enumerator, PropertyIdEnumeration.General, "Second Value")
            enumerator2 = propGrid.AppendProperty(enumerator1, _
            PropertyIdEnumeration.General, "Range High", Me, "SecondValueRangeHigh", "")
            enumerator2.Property.Comment = "Sets the high end of the value range." & _
            " Valid values: 1 to 999."
            enumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            enumerator2 = propGrid.AppendProperty(enumerator1, _
            PropertyIdEnumeration.General, "Range Low", Me, "SecondValueRangeLow", "")
            enumerator2.Property.Comment = "Sets the low end of the value range." & _
            " Valid values: 1 to 999."
            enumerator2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' Matching Options
            enumerator1 = propGrid.AppendProperty(enumerator, _
            PropertyIdEnumeration.RadioButton, "Matching Options", _
            Me, "MatchingOptions", "")
            enumerator1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            enumerator1.Property.Value.Look = New PropertyRadioButtonLook
            ' As with Operation, the height multiplier equals the count of display names (three),
            ' so all radio buttons show.
            enumerator1.Property.HeightMultiplier = enumerator1.Property.Value.GetDisplayedValues.Length
            enumerator1.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            enumerator1.Property.Comment = "Sets how the matches are indicated."

            ' Match Up Width
            enumerator1 = propGrid.AppendProperty(enumerator, _
            PropertyIdEnumeration.UpDownButton5, "Width", Me, "MatchUpWidth", "")
            enumerator1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumerator1.Property.Comment = "Sets the width of each match-up exercise in 100's of an inch" & _
                " (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 1400"
            enumerator1.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' Must come after every AppendProperty call so the base class's closing properties
            ' follow this class's entries.
            GetFinalProperties(propGrid)
        End Sub
#End Region

#Region "Constructor and Initialize"
        ''' <summary>Constructor.</summary>
        Public Sub New()
            ' ElementName becomes the outer XML element name written by WriteElement.
            ElementName = "BasicNumberOperations.MatchUp"
            Name = "Match-Ups"
            Instructions.Text = "Match the answer with the question."
            ' NumberOfExercises is 1, so GenerateNewData produces a single value set and
            ' CreateExercises a single exercise unless the base settings change it.
            HasAnswerBank = False
            NumberOfExercises = 1
            OkToPrintForEvaluation = True
        End Sub
#End Region

#Region "Exercise Set Data"
        ''' <summary>Generates the data for the match-ups.</summary>
        Public Overrides Sub ExerciseSetGenerate()
            ' The order matters. Data must exist before matching indexes and solutions are set,
            ' and CreateExercises reads ValueSets, so it must follow them. CreateStructure needs
            ' the exercises in Items.
            GenerateNewData()
            SetMatchingIndexes()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>Perform any setup actions after opening the document.</summary>
        ''' <param name="width">Width of the document's page area.</param>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' No new data is generated and SetMatchingIndexes is not called here. The exercises
            ' are rebuilt from the value sets that ReadElement loaded.
            SetSolutions()
            CreateExercises()
            CreateStructure()
            ' Formatting is applied before the base setup receives the page width.
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>Refresh any settings after changing rendering parameters.</summary>
        Public Overrides Sub Refresh()
            ' The base refresh runs first, then every exercise's fonts, colors, width and answer
            ' lines are reapplied.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>Update after changing labeling or other settings.</summary>
        Public Overrides Sub ExerciseSetUpdate()
            ' The value sets and Items are kept as they are. Only the matching indexes and
            ' solutions are recomputed before the base update.
            SetMatchingIndexes()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub
#End Region

#Region "Match-Ups Data"
        ''' <summary>
        ''' Replaces every value set with freshly drawn problems. Existing data is cleared only
        ''' after a non-empty operation list is obtained.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim operationArrayList As New ArrayList

            'Counts which operations are selected and adds them to the arraylist
            operationArrayList = GetSelectedOperationArray()

            ' GetSelectedOperationArray always adds at least Addition, so this early exit, which
            ' leaves the old ValueSets untouched, only guards an empty list.
            If operationArrayList.Count = 0 Then
                Exit Sub
            End If

            ValueSets.Clear()

            ' GetOperationValuesCollection raises DuplicateCount each time it has to accept a
            ' repeated problem.
            DuplicateCount = 0

            Dim valueSet As MatchUpValueSet

            ' One MatchUpValueSet is built per exercise, each holding NumberOfMatchUps problems.
            For i As Integer = 0 To NumberOfExercises - 1
                valueSet = New MatchUpValueSet
                valueSet.AddOperationValuesCollection( _
                GetOperationValuesCollection(operationArrayList))
                ValueSets.Add(valueSet)
            Next i

            ' ShowDuplicates is only ever set to True here. A run with no duplicates leaves any
            ' earlier True value in place.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        'Generates a collection of operation values
        'from the arraylist of selected operations.
        Private Function GetOperationValuesCollection( _
            ByVal selectedOperations As ArrayList) As TCollection(Of OperationValues)

            ' Problems within this collection must be unique where possible. Uniqueness is checked
            ' only inside one value set, not across exercises.
            Dim opValuesColl As New TCollection(Of OperationValues)
            Dim index As Integer
            Dim currentOperation As OperationEnumeration
            Dim opValues As OperationValues
            Dim value1 As Integer
            Dim value2 As Integer
            Dim firstValueLowRange As Integer = FirstValueRangeLow
            Dim firstValueHighRange As Integer = FirstValueRangeHigh
            Dim secondValueLowRange As Integer = SecondValueRangeLow
            Dim secondValueHighRange As Integer = SecondValueRangeHigh

            ' Both low bounds pass through CheckMinValue against their high bounds before reaching
            ' Random.Next, which throws when the lower bound exceeds the upper bound.
            firstValueLowRange = Math.Utilities.CheckMinValue(firstValueLowRange, _
            firstValueHighRange)

            secondValueLowRange = Math.Utilities.CheckMinValue(secondValueLowRange, _
            secondValueHighRange)

            'Loops through all match-ups
            For i As Integer = 0 To NumberOfMatchUps - 1
                ' loop controller to reduce infinite looping
                Dim controller As Integer = 0

                ' Each pass draws one candidate problem. The loop ends as soon as the candidate is
                ' unique, or when the attempt counter reaches 1000.
                Do
                    'gets index of a random operation
                    index = _myRandom.Next(0, selectedOperations.Count)
                    'gets an operation value
                    currentOperation = _
                    CType(selectedOperations(index), OperationEnumeration)
                    'creates new object
                    opValues = New OperationValues

                    Select Case currentOperation
                        Case OperationEnumeration.Addition
                            ' Adding 1 to the high bound makes it inclusive. With a range of 1 to
                            ' 20, value1 can be any of 1 through 20.
                            value1 = _myRandom.Next(firstValueLowRange, _
                            firstValueHighRange + 1)
                            value2 = _myRandom.Next(secondValueLowRange, _
                            secondValueHighRange + 1)
                        Case OperationEnumeration.Subtraction
                            Dim subtractionControl As Integer = 0

                            ' Subtraction redraws until value1 >= value2 so no answer is negative.
                            ' The inner loop retries value2 about 100 times, and the outer loop
                            ' retries the whole pair about 100 times.
                            Do
                                'loop used to avoid negative numbers
                                value1 = _myRandom.Next(firstValueLowRange, _
                                firstValueHighRange + 1)
                                Dim subController As Integer = 0

                                Do
                                    value2 = _
                                    _myRandom.Next(secondValueLowRange, _
                                    secondValueHighRange + 1)

                                    If value1 >= value2 Then
                                        Exit Do
                                    End If

                                    subController += 1

                                    ' Giving up here still leaves value1 < value2. The outer loop
                                    ' then tries a new value1.
                                    If subController > 100 Then Exit Do
                                Loop

                                If value1 >= value2 Then Exit Do

                                subtractionControl += 1

                                ' When every retry fails, for example when the first range is 1 to
                                ' 5 and the second is 10 to 20, the last pair is kept and a
                                ' negative answer results.
                                If subtractionControl > 100 Then Exit Do
                            Loop
                        Case OperationEnumeration.Multiplication
                            value1 = _myRandom.Next(firstValueLowRange, _
                            firstValueHighRange + 1)
                            value2 = _myRandom.Next(secondValueLowRange, _
                            secondValueHighRange + 1)
                        Case OperationEnumeration.Division
                            value1 = _myRandom.Next(firstValueLowRange, _
                            firstValueHighRange + 1)
                            value2 = _myRandom.Next(secondValueLowRange, _
                            secondValueHighRange + 1)
                            'creates whole number answer needed for simple division, avoid remainders
                            value1 = value1 * value2
                    End Select

                    opValues.Value1 = value1
                    opValues.Value2 = value2
                    opValues.Operation = currentOperation

                    ' A unique candidate is added and ends this match-up's loop. A duplicate falls
                    ' through to count another attempt.
                    If Not IsDuplicate(opValues, opValuesColl) Then
                        opValuesColl.Add(opValues)
                        Exit Do
                    Else
                        ' On the 1000th attempt the duplicate is accepted anyway, so the
                        ' collection always gets NumberOfMatchUps entries. DuplicateCount records
                        ' each such acceptance.
                        If controller = 1000 Then
                            opValuesColl.Add(opValues)
                            DuplicateCount += 1
                            Exit Do
                        End If
                    End If

                    controller += 1

                    If controller > 1000 Then
                        Exit Do
                    End If
                Loop
            Next i

            Return opValuesColl
        End Function

        'checks whether the operation values are already in the collection
        Private Shared Function IsDuplicate(ByVal opValues As OperationValues, _
            ByVal opValuesCollection As TCollection(Of OperationValues)) As Boolean

            For i As Integer = 0 To opValuesCollection.Count - 1
                ' A problem counts as a duplicate only when both operands and the operation all
                ' match, so 3 + 4 and 4 + 3 count as different. The linear scan makes each check
                ' cost up to the current count.
                If opValuesCollection(i).Value1 = opValues.Value1 And _
                opValuesCollection(i).Value2 = opValues.Value2 And _
                opValuesCollection(i).Operation = opValues.Operation Then
                    Return True
                End If
            Next i

            Return False
        End Function

        'gets an array of the selected operations from check boxes
        Private Function GetSelectedOperationArray() As ArrayList
            Dim operationArrayList As New ArrayList

            'adds all the selected operations to the arraylist
            Select Case CInt(Operation)
                ' Each Select tests one flag by listing every value from 1 to 15 that contains it.
                ' These values all contain the flag for 1, so a stored 5 yields Addition here and
                ' Multiplication below.
                Case 1, 3, 5, 7, 9, 11, 13, 15
                    operationArrayList.Add(OperationEnumeration.Addition)
            End Select

            Select Case CInt(Operation)
                ' These values all contain the flag for 2.
                Case 2, 3, 6, 7, 10, 11, 14, 15
                    operationArrayList.Add(OperationEnumeration.Subtraction)
            End Select

            Select Case CInt(Operation)
                ' These values all contain the flag for 4.
                Case 4, 5, 6, 7, 12, 13, 14, 15
                    operationArrayList.Add(OperationEnumeration.Multiplication)
            End Select

            Select Case CInt(Operation)
                ' These values all contain the flag for 8. A value of 0, or one outside 1 to 15,
                ' matches none of the four lists.
                Case 8, 9, 10, 11, 12, 13, 14, 15
                    operationArrayList.Add(OperationEnumeration.Division)
            End Select

            'default operation if chk boxes not checked
            If operationArrayList.Count = 0 Then
                ' When no flag is set, Addition is used, as the grid comment for Operation
                ' promises.
                operationArrayList.Add(OperationEnumeration.Addition)
            End If

            Return operationArrayList
        End Function

        ''' <summary>
        ''' Delegates to each value set. ExerciseSetGenerate and ExerciseSetUpdate both call this
        ''' before SetSolutions.
        ''' </summary>
        Private Sub SetMatchingIndexes()
            For Each valueSet As MatchUpValueSet In ValueSets
                valueSet.SetMatchingIndexes()
            Next
        End Sub

        ''' <summary>Sets the solutions for the exercises.</summary>
        Private Sub SetSolutions()
            ' Solutions are computed per set, so they must be redone whenever matching indexes
            ' change, which is why both callers run this after SetMatchingIndexes.
            For Each valueSet As MatchUpValueSet In ValueSets
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>Creates the exercises using the valuesets generated.</summary>
        Public Sub CreateExercises()
            ' Items are rebuilt from scratch, so any exercise-level state not held in the value
            ' sets is lost.
            Me.Items.Clear()

            For i As Integer = 0 To ValueSets.Count - 1
                Dim newExercise As New MatchUpExercise(ValueSets(i))

                ' The exercise index records the position shared with ValueSets. EditItem passes
                ' it to the answer bank.
                newExercise.ExerciseIndex = i
                Me.Items.Add(newExercise)
            Next i
        End Sub

        ''' <summary>Create the structure for each exercise.</summary>
        Public Sub CreateStructure()
            For Each currentExercise As Exercise In Me.Items
                currentExercise.CreateStructure()
            Next
        End Sub

        ''' <summary>Refreshes the formats of the exercises.</summary>
        Public Sub RefreshStructure()
            Dim matchUpExerciseItem As MatchUpExercise

            ' Applies appearance fonts, colors, width and matching options first, so answer label
            ' widths are measured on the final formatting.
            For Each matchUpExerciseItem In Me.Items
                matchUpExerciseItem.RefreshStructureFormat( _
                Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                MatchUpWidth, MatchingOptions)
                matchUpExerciseItem.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            ' Must run between the formatting pass and CalculateDimensions, because dimensions
            ' depend on the shared answer line width set there.
            SetAnswerLines()

            For Each matchUpExerciseItem In Me.Items
                matchUpExerciseItem.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Sets the answer lines.
        ''' </summary>
        Public Sub SetAnswerLines()
            'resets the widest label in the group of exercises
            Dim answerLineVisibility As Boolean = AnswerLine
            Dim currentExercise As Exercise
            Dim currentWidth As Integer
            Dim maxWidth As Integer
            For Each currentExercise In Me.Items
                ' maxWidth starts at 0. If the exercise widths are 40, 65 and 52, every exercise
                ' gets 65. With no items, nothing changes.
                currentWidth = currentExercise.AcquireAnswerLabelWidth()
                If currentWidth > maxWidth Then
                    maxWidth = currentWidth
                End If
            Next
            'set the answer label width and set its visibility
            For Each currentExercise In Me.Items
                currentExercise.AnswerLineWidth = maxWidth
                ' Visibility follows the AnswerLine setting for all exercises alike.
                currentExercise.SetAnswerLineVisibility(answerLineVisibility)
            Next
        End Sub

        ''' <summary>Scrambles the order of the exercises.</summary>
        Public Overrides Sub Shuffle()
            Dim valueSetList As New TCollection(Of MatchUpValueSet)
            Dim exerciseList As New Items.ItemCollection
            ' One scrambled index list drives both copies, so the value set and the exercise at
            ' each new position still belong together.
            Dim valueSetRandomIndexes As TCollection(Of Integer) = _
            Math.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i As Integer = 0 To ValueSets.Count - 1
                valueSetList.Add(CType(ValueSets.Item(valueSetRandomIndexes.Item(i)).Clone, MatchUpValueSet))
                ' Copies are taken before either collection is cleared, because the permutation
                ' reads the old positions.
                exerciseList.Add(CType(Me.Items.Item(valueSetRandomIndexes.Item(i)).Clone, Exercise))
            Next

            ValueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As MatchUpValueSet In valueSetList
                ' Each element is cloned again when moved back, so the stored objects are separate
                ' from the temporary lists.
                ValueSets.Add(CType(valueSet.Clone, MatchUpValueSet))
            Next

            For Each currentExercise As Exercise In exerciseList
                Me.Items.Add(CType(currentExercise.Clone, Exercise))
            Next
        End Sub
#End Region

#Region "XML Support"
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Layout: an outer element named by ElementName holds the General properties, then the
            ' base class content, then a ValueSets element with one child per value set.
            ' ReadElement expects this layout.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As MatchUpValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            ' The first call closes ValueSets and the second closes the outer element, matching
            ' the two start calls.
            writer.WriteEndElement()
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Only settings are written here, with no value sets, so options can be saved apart from
        ''' generated data.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' A null iterator is ignored silently rather than raising an error, unlike the write
            ' methods.
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim iteratormatchUpExercise As System.Xml.XPath.XPathNodeIterator
            Dim matchUpValueSetIterator As System.Xml.XPath.XPathNodeIterator = _
                iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

            matchUpValueSetIterator.MoveNext()
            matchUpValueSetIterator = _
                matchUpValueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

            If matchUpValueSetIterator.Count > 0 Then
                While matchUpValueSetIterator.MoveNext
                    Dim valueSet As New MatchUpValueSet

                    iteratormatchUpExercise = _
                        matchUpValueSetIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(iteratormatchUpExercise)
                    ' Sets are added to whatever ValueSets already holds. SetupAfterOpen then
                    ' rebuilds the exercises from them.
                    ValueSets.Add(valueSet)
                End While
            End If
        End Sub

        ''' <summary>Read the options.</summary>
        ''' <param name="iterator">XmlDocument iterator with the options</param>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            ' Reads the same General properties that WriteOptions writes, then hands the rest to
            ' the base class.
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)
        End Sub
#End Region

#Region "Edit Support"
        ''' <summary>
        ''' Allow editing of a match-up exercise.
        ''' </summary>
        ''' <param name="item">Item being edited.</param>
        ''' <returns>True if need a refresh.</returns>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Only exercise items are handled. For any other item, or when Edit returns False, the
            ' function ends without Return and yields the Boolean default, False.
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim matchUpItem As MatchUpExercise = CType(item, MatchUpExercise)

                ' Edit the match-up exercise
                If matchUpItem.Edit Then
                    ' The answer bank entry at this exercise's index is replaced with the edited
                    ' solution, and True tells the caller to refresh.
                    AnswerBank.ChangeAnswerBank(matchUpItem.ExerciseIndex, matchUpItem.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End Function
#End Region

#Region "Copy Support"
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies every field by reference. The value set collection is then
            ' replaced so the clone can change its sets without touching the original's.
            Dim obj As MatchUp = CType(MemberwiseClone(), MatchUp)

            obj._valueSets = CType(ValueSets.Clone(), TCollection(Of MatchUpValueSet))

            ' The base class finishes copying its own members into the clone before it is
            ' returned.
            obj = CType(MyBase.Clone(obj), MatchUp)
            Return obj
        End Function
#End Region
    End Class
End Namespace
