' Builds and maintains a worksheet of single arithmetic facts: from the pipe-delimited first and
' second value lists and the selected operations, it generates QuickFactsValueSet entries, each
' holding two operands and an operation. Generating, updating and reopening all run the same
' chain. Solutions are computed on the value sets, one QuickFactsExercise is built per value set
' in matching order, and each exercise then builds its layout for the current orientation.
' ValueSets and the inherited Items collection stay index-aligned, and Shuffle preserves this by
' applying one permutation to both. Value sets are saved to and read from the document XML with
' the general properties, while options carry only the settings.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Properties

Public Class QuickFacts
    Inherits ExerciseSet

#Region " Variables "

    ''' <summary>
    ''' Holds the generated operand pairs; entry i feeds exercise i in Items, and the whole
    ''' collection is written to and read back from the document XML.
    ''' </summary>
    Private _valueSets As New TCollection(Of QuickFactsValueSet)

#End Region

#Region " Properties "

    ''' <summary>
    ''' Read-only, so the collection instance stays fixed; GenerateNewData, Shuffle and ReadElement
    ''' clear or fill it in place rather than replacing it.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of QuickFactsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' GetSelectedOperationArray reads the integer value of this property as bit flags: 1 addition,
    ''' 2 subtraction, 4 multiplication, 8 division.
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Addition", "Subtraction", "Multiplication", "Division"})> _
    Public Property Operation() As QuickFactsOperationEnumerations = QuickFactsOperationEnumerations.Addition

    ''' <summary>
    ''' Pipe-delimited list of candidate first operands; every piece must convert with CInt, because
    ''' GetLimitedValuesArray converts each one when subtraction is picked.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(Properties.Editors.EditorQuickFacts), GetType(Drawing.Design.UITypeEditor))> Public Property FirstValue() As String = "1|2|3|4|5|6|7|8|9"

    ''' <summary>
    ''' Same format as FirstValue; for division these values become the divisors, and the quotient
    ''' comes from the first value list.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(Properties.Editors.EditorQuickFacts), GetType(Drawing.Design.UITypeEditor))> Public Property SecondValue() As String = "1|2|3|4|5|6|7|8|9"

#End Region

#Region " Methods "

    ''' <summary>
    ''' Adds this activity's rows between the shared rows from GetInitialProperties and
    ''' GetFinalProperties. Each row's Tag sets how much is redone after an edit: orientation
    ''' rebuilds the exercises, answer lines refresh the document, and operation or value changes
    ''' regenerate all data.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim x As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        e = GetInitialProperties(propGrid)

        x = propGrid.AppendProperty(e, PropertyIdEnumeration.RadioButton, "Orientation", Me, "Orientation", "")
        x.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        x.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' One row per displayed option, so each radio button gets its own line.
        x.Property.HeightMultiplier = x.Property.Value.GetDisplayedValues.GetLength(0)
        x.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        x.Property.Comment = "Sets the exercise orientation."

        x = propGrid.AppendProperty(e, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        x.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        x.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        x.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        x.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Shown as check boxes so several operations can be combined into the flag value that
        ' GetSelectedOperationArray decodes.
        x = propGrid.AppendProperty(e, PropertyIdEnumeration.CheckBox, "Operation", Me, "Operation", "")
        x.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        x.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        x.Property.HeightMultiplier = x.Property.Value.GetDisplayedValues.GetLength(0)
        x.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        x.Property.Comment = "Sets the operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        x = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "First Value", Me, "FirstValue", "")
        x.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        x.Property.Comment = "Specifies the range of first values."

        x = propGrid.AppendProperty(e, PropertyIdEnumeration.General, "Second Value", Me, "SecondValue", "")
        x.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        x.Property.Comment = "Specifies the range of second values."

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Sets the defaults for a new activity; Operation, FirstValue and SecondValue already start at
    ''' addition with operands 1 through 9.
    ''' </summary>
    Sub New()

        MyBase.New()

        ' Set temporary naming strings.
        ElementName = "QuickFacts"
        Name = "Quick Facts"

        ' Format the generic instructions.
        Instructions.Text = "Calculate."

        ' Format the answer bank.
        HasAnswerBank = True

        ' Set the flag to indicate the activity can be printed for evaluation.
        OkToPrintForEvaluation = True

    End Sub

    ''' <summary>
    ''' Full regeneration: new random value sets first, then the derived solutions, exercises and
    ''' layout, and the base class last, once Items is filled.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets already holds the stored operands from ReadElement, so no new data
    ''' is generated; the exercises are rebuilt from them and then formatted with the loaded
    ''' appearance settings.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        SetSolutions()
        CreateExercises()
        CreateStructure()

        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Reapplies fonts, colours, numbering and answer lines to the existing exercises without
    ''' rebuilding them.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the current value sets and rebuilds the exercises and their layout, which is what an
    ''' orientation change needs.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises entries, each using a random operation from the
    ''' selected set, and retries to avoid repeating an earlier combination of first value, second
    ''' value and operation.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim r As New Random()
        Dim v As New ArrayList
        Dim f(), s() As Integer
        Dim op As QuickFactsOperationEnumeration
        Dim vs As QuickFactsValueSet
        Dim d As Boolean
        Dim cnt As Integer
        Dim r1, r2 As Integer
        Dim x, y As Integer

        ' Get the operations the user wants to use.
        v = GetSelectedOperationArray()

        ' If the code can't find any, bail.
        If v.Count = 0 Then Exit Sub

        ' Generate random numbers.
        f = Utilities.GetRandomIntegerArray(FirstValue, 100)
        ' Both arrays are indexed with r.Next(100), which gives positions 0 to 99, so each array
        ' must hold at least 100 entries.
        s = Utilities.GetRandomIntegerArray(SecondValue, 100)

        ' Old sets are discarded, so the duplicate check compares only against entries from this
        ' run; at step i the collection holds exactly i entries.
        ValueSets.Clear()

        DuplicateCount = 0

        ' Loop through the specified number of exercises.
        For i As Integer = 0 To NumberOfExercises - 1

            ' Set the attempt counter.
            cnt = 0

            ' Loop until a exercise that hasn't been generated is created.
            Do

                ' Select an operation.
                r1 = Utilities.GetRandomInteger(0, v.Count)

                ' Get a selected operation at random.
                op = CType(v(r1), QuickFactsOperationEnumeration)

                ' Depending on the operation, set the operational values.
                Select Case op
                    Case QuickFactsOperationEnumeration.Addition

                        ' Pick first and second values.
                        r2 = r.Next(100)
                        x = f(r2)
                        r2 = r.Next(100)
                        y = s(r2)

                    ' Ignores the random arrays. It scans scrambled copies of both lists and stops
                    ' at the first pair with x >= y, so the difference is not negative. For
                    ' example, first values 2, 7 and second values 5, 3 reject 2 against both,
                    ' then accept 7 and 5. If no pair qualifies, x and y keep the last entries
                    ' examined.
                    Case QuickFactsOperationEnumeration.Subtraction

                        ' Pick a first value greater than the minimum second value.
                        Dim fs(), ss() As Integer

                        fs = GetLimitedValuesArray(FirstValue)
                        ss = GetLimitedValuesArray(SecondValue)

                        For jX As Integer = 0 To fs.Length - 1
                            x = fs(jX)
                            For jY As Integer = 0 To ss.Length - 1
                                y = ss(jY)
                                If x >= y Then Exit For
                            Next jY
                            If x >= y Then Exit For
                        Next jX

                    Case QuickFactsOperationEnumeration.Multiplication

                        ' Pick first and second values.
                        r2 = r.Next(100)
                        x = f(r2)
                        r2 = r.Next(100)
                        y = s(r2)

                    Case QuickFactsOperationEnumeration.Division

                        ' Pick first and second values.
                        r2 = r.Next(100)
                        x = f(r2)
                        r2 = r.Next(100)
                        y = s(r2)
                        ' Builds the dividend as a product, so the division is exact and the
                        ' quotient is the picked first value; for example, x = 6 and y = 3 give 18
                        ' ÷ 3 = 6.
                        x = x * y

                End Select

                ' Check for doubles.
                For k As Integer = 0 To i - 1
                    ' A repeat needs all three fields to match. d holds the result of the scan,
                    ' and for the first exercise the scan is empty, so d stays False from its
                    ' declaration.
                    If x = ValueSets(k).FirstValue And y = ValueSets(k).SecondValue And op = ValueSets(k).Operation Then
                        d = True
                        Exit For
                    Else
                        d = False
                    End If
                Next k

                ' If not then add the value set to the collection.
                If d = False Then
                    ' A new combination is stored and the retry loop ends.
                    vs = New QuickFactsValueSet
                    vs.FirstValue = x
                    vs.SecondValue = y
                    vs.Operation = op
                    ValueSets.Add(vs)
                    Exit Do

                Else
                    ' If the attempt counter is equal to 1000 then
                    ' add a duplicate value set to the collection.
                    If cnt = 1000 Then
                        vs = New QuickFactsValueSet
                        vs.FirstValue = x
                        vs.SecondValue = y
                        vs.Operation = op
                        ValueSets.Add(vs)

                        DuplicateCount += 1
                    End If
                End If

                cnt += 1

            Loop Until cnt > 1000

        Next i

        ' Turns on the display of duplicates when any repeat had to be accepted.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Decodes Operation as bit flags: each Select lists the values from 1 to 15 that contain its
    ''' bit. For example, 5 (4+1) yields addition and multiplication, and 14 yields subtraction,
    ''' multiplication and division. A value with none of these bits, such as 0, falls back to
    ''' addition, so the list is never empty.
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList

        Dim vals As New ArrayList

        Select Case CInt(Operation)
            Case 1, 3, 5, 7, 9, 11, 13, 15
                vals.Add(QuickFactsOperationEnumeration.Addition)
        End Select

        Select Case CInt(Operation)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                vals.Add(QuickFactsOperationEnumeration.Subtraction)
        End Select

        Select Case CInt(Operation)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                vals.Add(QuickFactsOperationEnumeration.Multiplication)
        End Select

        Select Case CInt(Operation)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                vals.Add(QuickFactsOperationEnumeration.Division)
        End Select

        If vals.Count = 0 Then
            vals.Add(QuickFactsOperationEnumeration.Addition)
        End If

        Return vals

    End Function

    ''' <summary>
    ''' Splits a pipe-delimited list and returns its integers in the order given by
    ''' GetScrambledIntegers; for example, "3|8|5" returns those three values reordered. A piece
    ''' CInt cannot convert, such as an empty one from a trailing pipe, throws.
    ''' </summary>
    Private Shared Function GetLimitedValuesArray(ByVal valuesString As String) As Integer()

        Dim c As Char = "|"c
        Dim r As Integer
        Dim v() As String = valuesString.Split(New Char() {c})
        Dim vLen As Integer = v.Length
        Dim vals(vLen - 1) As Integer

        ' p supplies the source index for each output slot, so it must cover 0 to vLen - 1.
        Dim p As TCollection(Of Integer) = Utilities.GetScrambledIntegers(vLen)

        For j As Integer = 0 To vals.Length - 1
            r = p(j)
            vals(j) = CInt(v(r))
        Next

        Return vals

    End Function

    ''' <summary>
    ''' Each value set computes its own solution from its operands and operation; every rebuild
    ''' chain calls this before CreateExercises.
    ''' </summary>
    Private Sub SetSolutions()
        For Each m As QuickFactsValueSet In ValueSets
            m.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items with one QuickFactsExercise per value set; ExerciseIndex records the
    ''' position, which EditItem later uses as the answer bank slot.
    ''' </summary>
    Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim e As New QuickFactsExercise(ValueSets(i))
            e.ExerciseIndex = i
            Items.Add(e)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's layout for the current orientation; Items must already be filled by
    ''' CreateExercises.
    ''' </summary>
    Sub CreateStructure()
        For Each e As Exercise In Items
            e.CreateStructure(Orientation)
        Next
    End Sub

    ''' <summary>
    ''' Order matters: formatting and numbering come first, then the shared answer line width, and
    ''' dimensions last so they include that width. Every item is cast to QuickFactsExercise.
    ''' </summary>
    Sub RefreshStructure()

        For Each e As QuickFactsExercise In Items
            e.Orientation = Orientation
            e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()

        For Each e As QuickFactsExercise In Items
            e.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Gives every exercise the widest answer label width so the lines align; for example, widths
    ''' 20, 35 and 28 all become 35. With no items, nothing changes.
    ''' </summary>
    Sub SetAnswerLines()
        Dim w As Integer
        Dim showAnswerLine As Boolean = AnswerLine
        Dim maxAnswerLabelWidth As Integer

        ' Determine the max answer label width.
        For Each e As Exercise In Items
            w = e.AcquireAnswerLabelWidth()
            If w > maxAnswerLabelWidth Then
                maxAnswerLabelWidth = w
            End If
        Next e

        For Each e As Exercise In Items
            e.AnswerLineWidth = maxAnswerLabelWidth
            e.SetAnswerLineVisibility(showAnswerLine)
        Next e

    End Sub

    ''' <summary>
    ''' Reorders ValueSets and Items with the same permutation, so exercise i still belongs to value
    ''' set i. The new order is collected in side lists first because both originals are cleared
    ''' before refilling.
    ''' </summary>
    Public Overrides Sub Shuffle()

        ' Create sidecar newValueSets.
        Dim newValueSets As New TCollection(Of QuickFactsValueSet)
        Dim newItems As New Items.ItemCollection
        Dim newIndexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(newIndexes(i)).Clone, QuickFactsValueSet))
            ' Add the exercises to the collection.
            newItems.Add(CType(Items(newIndexes(i)).Clone, Exercise))
        Next

        ' Clear the lists.
        ValueSets.Clear()
        Items.Clear()

        ' Add items from the new value sets to the value sets.
        For Each newValueSet As QuickFactsValueSet In newValueSets
            ValueSets.Add(CType(newValueSet.Clone, QuickFactsValueSet))
        Next

        ' Add items from the collections to the item list.
        For Each newItem As Exercise In newItems
            Items.Add(CType(newItem.Clone, Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Writes the activity element with the general properties, then the base class content, then a
    ''' ValueSets element with one child per value set; ReadElement reads this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' ValueSets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each m As QuickFactsValueSet In ValueSets
            writer = m.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Options carry the general and base settings only; no value sets are written.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Create the options element.
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Mirrors WriteElement: it reads the properties and base data, then finds the ValueSets
    ''' element and hands each child element's own children to a new QuickFactsValueSet. Entries are
    ''' appended without clearing ValueSets first. A Nothing iterator reads nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim valueSetsDescendants, valueSetsChildren As XPathNodeIterator

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Value Sets
            valueSetsDescendants = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetsDescendants.MoveNext()
            valueSetsChildren = valueSetsDescendants.Current.SelectChildren(XPathNodeType.Element)

            If valueSetsChildren.Count > 0 Then
                Do While valueSetsChildren.MoveNext
                    Dim valueSet As New QuickFactsValueSet
                    valueSetsDescendants = valueSetsChildren.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetsDescendants)
                    ValueSets.Add(valueSet)
                Loop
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
    ''' For a confirmed edit of an exercise, updates the answer bank entry at its ExerciseIndex with
    ''' the new formatted solution and returns True. Any other item, a cancelled edit or Nothing
    ''' returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item IsNot Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim e As QuickFactsExercise = CType(item, QuickFactsExercise)
            If e.Edit Then
                AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireFormattedSolution())
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the value set collection reference is replaced
    ''' with ValueSets.Clone before the ExerciseSet overload of Clone completes the copy in the base
    ''' classes.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newActivity As QuickFacts

        newActivity = CType(MemberwiseClone(), QuickFacts)

        ' ValueSets.
        newActivity._valueSets = CType(ValueSets.Clone(), TCollection(Of QuickFactsValueSet))

        ' Complete the cloning in the base classes.
        newActivity = CType(Clone(CType(newActivity, ExerciseSet)), QuickFacts)

        Return newActivity

    End Function

#End Region

End Class
