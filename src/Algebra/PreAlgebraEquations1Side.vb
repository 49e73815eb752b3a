' Generates, lays out and saves a worksheet of single-variable equations. GenerateNewData fills
' ValueSets with random numbers, a factor, an operation name and a variable side, drawn from the
' range, operation and decimal settings. CalculateSolutions then gives each value set a letter and
' has it compute its own solution. CreateExercises and CreateStructure wrap each set in an
' exercise item, and RefreshStructure formats them. ValueSets and Items stay matched by index:
' exercise i is built from ValueSets(i), and Shuffle reorders both with the same index list. After
' a file is opened, ReadElement supplies the value sets and SetupAfterOpen rebuilds the items from
' them.
Option Explicit On 

Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters

Namespace Algebra

    Public Class PreAlgebraEquations1Side : Inherits ExerciseSet
#Region "********** PROPERTIES **********"

#Region "Pre-Algebra Equations (One Side) Properties"

        '*****
        Private _valueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)
        ''' <summary>
        ''' Holds one value set per exercise. CreateExercises builds Items from this list in the
        ''' same order, so the two lists must stay the same length and order.
        ''' </summary>
        Public ReadOnly Property ValueSets() As TCollection(Of PreAlgebraEquations1SideValueSet)
            Get
                Return Me._valueSets
            End Get
        End Property

        '*****
        Private _operations As OperationEnumerations = OperationEnumerations.Addition
        ''' <summary>
        ''' A flag combination: GetSelectedOperations tests each bit separately, so any mix of the
        ''' six operations can be selected at once.
        ''' </summary>
        <Browsable(True), _
        PropertyValueDisplayedAs( _
          New String() {"Addition", "Subtraction", _
                        "Multiplication", "Division", _
                        "Multiplication and Addition", "Multiplication and Subtraction"}) _
        > Public Property Operations() As OperationEnumerations
            Get
                Return Me._operations
            End Get
            Set(ByVal value As OperationEnumerations)
                Me._operations = value
            End Set
        End Property

        '*****
        Private _variableSide As PreAlgebraVariableSideEnumeration = PreAlgebraVariableSideEnumeration.Left
        ''' <summary>
        ''' For Left or Right, the enum is cast to an integer and copied into every value set. For
        ''' Mixed, each value set gets a random 0 or 1 instead.
        ''' </summary>
        <Browsable(True), _
        PropertyValueDisplayedAs( _
          New String() {"Left", "Right", _
                        "Mixed"}) _
        > Public Property VariableSide() As PreAlgebraVariableSideEnumeration
            Get
                Return Me._variableSide
            End Get
            Set(ByVal value As PreAlgebraVariableSideEnumeration)
                Me._variableSide = value
            End Set
        End Property

        '*****
        Private _rangeHigh As Integer = 9
        ''' <summary>
        ''' The validator bounds match the -999 to 999 text built in GetProperties. GenerateNewData
        ''' treats this value as inclusive by passing high + 1 to Random.Next.
        ''' </summary>
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), _
          -999, _
          999 _
        )> _
        Public Property RangeHigh() As Integer
            Get
                Return Me._rangeHigh
            End Get
            Set(ByVal value As Integer)
                Me._rangeHigh = value
            End Set
        End Property

        '*****
        Private _rangeLow As Integer = 1
        ''' <summary>
        ''' Passed through CheckMinValue together with RangeHigh before any numbers are drawn.
        ''' </summary>
        <Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), _
          -999, _
          999 _
        )> _
        Public Property RangeLow() As Integer
            Get
                Return Me._rangeLow
            End Get
            Set(ByVal value As Integer)
                Me._rangeLow = value
            End Set
        End Property

        '*****
        Private _decimals As DecimalsEnumeration = DecimalsEnumeration.None
        ''' <summary>
        ''' GenerateNewData casts this to an integer, and only the value 1 scales the drawn numbers
        ''' to tenths. Mixed instead draws 0 or 1 for each exercise.
        ''' </summary>
        <Browsable(True), _
        PropertyValueDisplayedAs( _
          New String() {"None", "Decimals", _
                        "Mixed"}) _
        > Public Property Decimals() As DecimalsEnumeration
            Get
                Return Me._decimals
            End Get
            Set(ByVal value As DecimalsEnumeration)
                Me._decimals = value
            End Set
        End Property

        '*****
        Private _variableLetters As String = "y"
        ''' <summary>
        ''' A "|"-separated list of letters. CalculateSolutions picks one at random for each value
        ''' set, so "x|y|z" spreads three letters across the exercises.
        ''' </summary>
        <Browsable(True), _
        TypeConverter(GetType(ConverterGeneric)), _
        Editor(GetType(EditorVariableLetters), GetType(Drawing.Design.UITypeEditor)) _
        > Public Property VariableLetters() As String
            Get
                Return Me._variableLetters
            End Get
            Set(ByVal value As String)
                Me._variableLetters = value
            End Set
        End Property

#End Region
#End Region
#Region "********** METHODS **********"

#Region "Pre-Algebra Equations (One Side) Methods"

#Region "SmartPropertyGrid"

        ''' <summary>
        ''' Appends this set's own entries between the entries from GetInitialProperties and
        ''' GetFinalProperties. The settings that change the drawn numbers are tagged
        ''' ExerciseSetGenerate, while VariableLetters is tagged ExerciseSetUpdate, matching
        ''' ExerciseSetUpdate, which only reruns CalculateSolutions.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim e As PropertyEnumerator = Nothing
            Dim pe As PropertyEnumerator = Nothing

            e = GetInitialProperties(propGrid)

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New PropertyCheckboxLook
            pe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            pe.Property.Comment = _
              "Determines whether an answer line is provided for each exercise."

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.CheckBox, "Operations", Me, "Operations", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe.Property.Value.Look = New PropertyCheckboxLook
            ' Gives the check box one row for each displayed value, so all six operation names are
            ' visible at once.
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = _
              "Sets the operations for the exercise set. " & _
                "NOTE: If no operation is selected, the activity will default to addition."

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Variable Side", Me, "VariableSide", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New PropertyRadioButtonLook
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = _
              "Sets the side the variable appears on."

            ' Shows the same bounds as the PropertyValidatorMinMax attributes, formatted for the
            ' current culture, and is shared by both range comments.
            Dim validRange As String = _
              (-999).ToString("N0", CultureInfo.CurrentCulture) & _
              " to " & _
              (999).ToString("N0", CultureInfo.CurrentCulture) & _
              "."
            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Number Range High", Me, "RangeHigh", "")
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = _
              "Sets the high end of the number value range. " & _
                "Valid values: " & validRange & " " & _
                "The values for minuends and dividends may be greater than the selected range."

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Number Range Low", Me, "RangeLow", "")
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = _
              "Sets the low end of the number value range. " & _
                "Valid values: " & validRange & " " & _
                "The values for minuends and dividends may be greater than the selected range."

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Decimals", Me, "Decimals", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            pe.Property.Value.Look = New PropertyRadioButtonLook
            pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe.Property.Comment = _
              "Sets whether numbers include decimal values."

            pe = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Variable Letters", Me, "VariableLetters", "")
            pe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            pe.Property.Comment = "Sets the letters to represent the variables."

            GetFinalProperties(propGrid)
        End Sub

#End Region
#Region "New"

        ''' <summary>
        ''' ElementName becomes the XML element name written by WriteElement.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.ElementName = "Algebra.PreAlgebraEquations1Side"

            Me.Name = "Pre-Algebra Equations (One Side)"

            Instructions.Text = "Solve for the variable."

            Me.HasAnswerBank = True
        End Sub

#End Region
#Region "Create"

        ''' <summary>
        ''' The order matters: value sets must exist before letters and solutions are assigned,
        ''' exercises wrap the finished value sets, and the structure is built from the exercises.
        ''' The base call runs last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CalculateSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Draws no new data: ValueSets already holds what ReadElement loaded, so only the items
        ''' and their layout are rebuilt.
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
        ''' Keeps the drawn numbers and only reruns CalculateSolutions, which picks a new random
        ''' letter for each value set and recomputes its solution.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            CalculateSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub

#End Region
#Region "GenerateNewData"

        ''' <summary>
        ''' For each exercise, up to 1001 attempts are made to draw a value set that IsDuplicate
        ''' does not reject. If attempt 1001 (iRand = 1000) is still a duplicate, it is added anyway
        ''' and counted in DuplicateCount. Then iRand becomes 1001 and the loop ends, so every
        ''' exercise gets exactly one set.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim low As Integer = Me.RangeLow
            Dim high As Integer = Me.RangeHigh

            Dim operationList As New ArrayList
            operationList = GetSelectedOperations()
            If operationList.Count = 0 Then
                Return
            End If

            Dim iRand As Integer
            Dim variable As Decimal
            Dim rand As Random
            Dim number As Decimal
            Dim factor As Decimal
            Dim operationIndex As Integer
            Dim operation As String = String.Empty

            low = CheckMinValue(low, high)

            ' Old sets are discarded and the duplicate count restarts, so each run starts from an
            ' empty list.
            Me._valueSets.Clear()
            Me.DuplicateCount = 0

            rand = New Random
            Dim i As Integer
            Dim exerciseCount As Integer = Me.NumberOfExercises - 1


            For i = 0 To exerciseCount
                iRand = 0
                Do
                    Dim valueSet As New PreAlgebraEquations1SideValueSet

                    ' The upper bound is exclusive, so the index runs from 0 to Count - 1.
                    operationIndex = rand.Next(0, operationList.Count)
                    operation = operationList.Item(operationIndex).ToString

                    ' Passing high + 1 makes RangeHigh reachable: with low 1 and high 9, each
                    ' value is a whole number from 1 to 9.
                    number = rand.Next(low, high + 1)
                    variable = rand.Next(low, high + 1)
                    factor = rand.Next(low, high + 1)

                    Dim theDecimal As Integer
                    If Me.Decimals = DecimalsEnumeration.Mixed Then
                        theDecimal = rand.Next(0, 2)
                    Else
                        theDecimal = CInt(Me.Decimals)
                    End If

                    If theDecimal = 1 Then
                        ' Scales the whole number to tenths, for example 7 becomes 0.7 and -15
                        ' becomes -1.5. The multiplication goes through Double before converting
                        ' back to Decimal.
                        number = CDec(CDbl(number) * 0.1)
                        variable = CDec(CDbl(variable) * 0.1)
                        factor = CDec(CDbl(factor) * 0.1)
                    End If

                    If Me.VariableSide = PreAlgebraVariableSideEnumeration.Mixed Then
                        valueSet.VariableSide = rand.Next(0, 2)
                    Else
                        valueSet.VariableSide = CType(Me.VariableSide, Integer)
                    End If

                    ' Only a placeholder here: CalculateSolutions later overwrites it with a
                    ' letter from VariableLetters.
                    valueSet.VariableLetter = "y"
                    valueSet.Operation = operation
                    valueSet.Number = number
                    valueSet.Variable = variable
                    valueSet.Factor = factor

                    ' Duplicates are judged by Number and Variable only, so a new operation or
                    ' factor alone does not make a set distinct.
                    If IsDuplicate(valueSet) = False Then
                        Me._valueSets.Add(valueSet)
                        Exit Do
                    Else
                        If iRand = 1000 Then
                            Me._valueSets.Add(valueSet)
                            Me.DuplicateCount += 1
                        End If
                    End If

                    iRand += 1

                Loop Until iRand > 1000
            Next

            ' ShowDuplicates is only ever set to True here, never cleared.
            If Me.DuplicateCount > 0 Then
                Me.ShowDuplicates = True
            End If
        End Sub

#End Region
#Region "GenerateNewVariableValuesSet"

        ''' <summary>
        ''' Linear scan of the sets accepted so far. For example, an existing set with Number 3 and
        ''' Variable 5 makes any new 3/5 set a duplicate, whatever its factor or operation.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As PreAlgebraEquations1SideValueSet) As Boolean
            Dim i As Integer

            For i = 0 To Me._valueSets.Count - 1
                If (Me._valueSets(i).Number = valueSet.Number) And _
                    (Me._valueSets(i).Variable = valueSet.Variable) Then
                    Return True
                End If
            Next

            Return False
        End Function

#End Region
#Region "GetSelectedOperations"

        ''' <summary>
        ''' Each flag is tested by masking, and its lowercase name is added in a fixed order that
        ''' differs from the display order. The name becomes the value set's Operation string, and
        ''' GenerateNewData picks among these names with equal chance.
        ''' </summary>
        Private Function GetSelectedOperations() As ArrayList
            Dim operationList As New ArrayList

            If (Me.Operations And OperationEnumerations.Addition) = _
              OperationEnumerations.Addition _
            Then
                operationList.Add("addition")
            End If

            If (Me.Operations And OperationEnumerations.Division) = _
              OperationEnumerations.Division _
            Then
                operationList.Add("division")
            End If

            If (Me.Operations And OperationEnumerations.Multiplication) = _
              OperationEnumerations.Multiplication _
            Then
                operationList.Add("multiplication")
            End If

            If (Me.Operations And OperationEnumerations.MultiplicationAddition) = _
              OperationEnumerations.MultiplicationAddition _
            Then
                operationList.Add("multiplicationAddition")
            End If

            If (Me.Operations And OperationEnumerations.MultiplicationSubtraction) = _
              OperationEnumerations.MultiplicationSubtraction _
            Then
                operationList.Add("multiplicationSubtraction")
            End If

            If (Me.Operations And OperationEnumerations.Subtraction) = _
              OperationEnumerations.Subtraction _
            Then
                operationList.Add("subtraction")
            End If

            ' With no flag set, the list falls back to addition, as the Operations comment in the
            ' property grid promises.
            If operationList.Count = 0 Then
                operationList.Add("addition")
            End If

            Return operationList
        End Function

#End Region
#Region "CalculateSolutions"

        ''' <summary>
        ''' The letter is assigned before CalculateSolution runs on each value set. A fresh Random
        ''' means repeated calls can give the same numbers different letters.
        ''' </summary>
        Private Sub CalculateSolutions()
            Dim rand As New Random
            Dim separator As Char = "|"c

            ' Splitting "x|y" gives {"x", "y"}, and rand.Next(2) then picks index 0 or 1.
            Dim letters() As String = Me.VariableLetters.Split(separator)
            Dim count As Integer = letters.Length()
            Dim position As Integer

            For Each valueSet As PreAlgebraEquations1SideValueSet In Me.ValueSets
                position = rand.Next(count)
                valueSet.VariableLetter = letters(position)

                valueSet.CalculateSolution()
            Next
        End Sub

#End Region
#Region "CreateExercises"

        ''' <summary>
        ''' Rebuilds Items from scratch. ExerciseIndex records each exercise's position, which
        ''' EditItem later uses to find its answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()
            Dim i As Integer

            For i = 0 To Me.ValueSets.Count - 1
                Dim exercise As New PreAlgebraEquations1SideExercise(Me.ValueSets(i))
                exercise.ExerciseIndex = i
                Me.Items.Add(exercise)
            Next
        End Sub

#End Region
#Region "CreateStructure"

        Public Sub CreateStructure()
            Dim exercise As Exercise

            For Each exercise In Me.Items
                exercise.CreateStructure()
            Next
        End Sub

#End Region
#Region "RefreshStructure"

        ''' <summary>
        ''' The currency alignment factor is computed once and applied to every exercise. Fonts and
        ''' colours are set, then answer-line visibility, and dimensions are calculated last because
        ''' they follow from both. Each item must be a PreAlgebraEquations1SideExercise for the
        ''' typed For Each to succeed.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim alignmentFactor As Integer = AcquireCurrencyAlignmentFactor()
            Dim exercise As PreAlgebraEquations1SideExercise

            For Each exercise In Me.Items
                exercise.CurrencyAlignmentFactor = alignmentFactor
                exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each exercise In Me.Items
                exercise.CalculateDimensions()
            Next
        End Sub

#End Region
#Region "SetAnswerLines"

        Public Sub SetAnswerLines()
            Dim display As Boolean = Me.AnswerLine
            Dim exercise As Exercise

            For Each exercise In Me.Items
                exercise.SetAnswerLineVisibility(display)
            Next
        End Sub

#End Region
#Region "Shuffle"

        ''' <summary>
        ''' The same scrambled index list reorders both ValueSets and Items, keeping them paired.
        ''' For example, with iList {2, 0, 1}, position 0 receives old value set 2 and old item 2.
        ''' ExerciseIndex values are copied by Clone but not renumbered here.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim iList As TCollection(Of Integer)
            Dim count As Integer

            Dim scrambledValueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)
            Dim scrambledItems As New ItemCollection

            iList = GetScrambledIntegers(Me.ValueSets.Count)

            For count = 0 To Me.ValueSets.Count - 1
                scrambledValueSets.Add(CType(Me.ValueSets(iList(count)).Clone(), PreAlgebraEquations1SideValueSet))
                scrambledItems.Add(CType(Me.Items.Item(iList(count)).Clone(), Exercise))
            Next

            ' The originals are cleared only after both scrambled copies are complete, because the
            ' loop above still reads them by index.
            Me.ValueSets.Clear()
            Me.Items.Clear()

            Dim vs As PreAlgebraEquations1SideValueSet
            For Each vs In scrambledValueSets
                Me.ValueSets.Add(CType(vs.Clone(), PreAlgebraEquations1SideValueSet))
            Next
            Dim item As Exercise
            For Each item In scrambledItems
                Me.Items.Add(CType(item.Clone(), Exercise))
            Next
        End Sub

#End Region
#Region "WriteXml"

        ''' <summary>
        ''' Writes the set's General properties, then the base content, then a ValueSets element
        ''' with one child per value set. ReadElement looks for that ValueSets element on load.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, Constants.NS)
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", Constants.NS)
            Dim v As PreAlgebraEquations1SideValueSet
            For Each v In Me.ValueSets
                writer = v.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

#End Region
#Region "WriteOptions"

        ''' <summary>
        ''' Writes only the General settings and the base options, with no value sets, inside an
        ''' Options element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement("Options", Constants.NS)

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement()

            Return writer
        End Function

#End Region
#Region "ReadXml"

        ''' <summary>
        ''' Reads the properties and base data, then takes the first ValueSets descendant. Each
        ''' element child of it becomes a new value set, filled from that child's own element
        ''' children. Loaded sets are appended to ValueSets, so it relies on the list starting
        ''' empty.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General")

                MyBase.ReadElement(iterator)

                Dim nodeIterator As XPathNodeIterator
                Dim nodeIterator2 As XPathNodeIterator

                nodeIterator2 = iterator.Current.SelectDescendants( _
                  "ValueSets", _
                  Constants.NS, _
                  True _
                )
                nodeIterator2.MoveNext()
                nodeIterator2 = nodeIterator2.Current.SelectChildren(XPathNodeType.Element)

                If nodeIterator2.Count > 0 Then
                    Do While nodeIterator2.MoveNext()
                        Dim valueSet As New PreAlgebraEquations1SideValueSet

                        nodeIterator = nodeIterator2.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(nodeIterator)
                        Me.ValueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

#End Region
#Region "ReadOptions"

        ''' <summary>
        ''' Mirrors WriteOptions: reads back the General properties and the base options.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                XmlUtilities.ReadProperties(iterator, Me, "General")

                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region
#Region "EditItem"

        ''' <summary>
        ''' Only exercise items are edited. After a successful edit, the answer bank entry at the
        ''' exercise's index is replaced with its new formatted solution, so the answer key follows
        ''' the edit. In every other case the function returns the Boolean default, False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing = False AndAlso _
              item.ItemType = Enums.ItemTypeEnumeration.Exercise _
            Then
                Dim exercise As PreAlgebraEquations1SideExercise = CType(item, PreAlgebraEquations1SideExercise)

                If exercise.Edit() = True Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End Function

#End Region
#Region "Clone"

        ''' <summary>
        ''' MemberwiseClone copies only references, so _valueSets is replaced with a cloned
        ''' collection to keep the copy from sharing the original's list. The copy is then passed to
        ''' the Clone overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedSet As PreAlgebraEquations1Side = CType(Me.MemberwiseClone(), PreAlgebraEquations1Side)
            clonedSet._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of PreAlgebraEquations1SideValueSet))

            clonedSet = CType(Clone(clonedSet), PreAlgebraEquations1Side)
            Return clonedSet
        End Function

#End Region

#End Region
#End Region

    End Class

End Namespace
