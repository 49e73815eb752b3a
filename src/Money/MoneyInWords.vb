' Builds and manages exercises in which money amounts are written in words, or turned from words
' back into standard form. Random amounts are drawn from a configured range and held in
' MoneyInWordsValueSet objects. Each value set gets its solution from the current task, currency
' and conjunction options and is wrapped in one MoneyInWordsExercise item, whose layout is then
' sized to match the others. ValueSets and the inherited Items stay parallel by index, so any code
' that reorders one must reorder the other. Options and value sets round-trip through XML, and
' after loading, the exercises are rebuilt from the stored value sets.
Imports System
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Money
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Namespace Money
    Public Class MoneyInWords
        Inherits ExerciseSet

#Region " Member Variables "

        ''' <summary>
        ''' Holds one value set per exercise. After CreateExercises, ValueSets(i) pairs with
        ''' Items(i).
        ''' </summary>
        Private _valueSets As TCollection(Of MoneyInWordsValueSet) = New TCollection(Of MoneyInWordsValueSet)
        Private _task As MoneyInWordsTaskEnumeration = MoneyInWordsTaskEnumeration.StandardToWords
        Private _currency As MoneyInWordsCurrencyEnumeration = MoneyInWordsCurrencyEnumeration.Dollar
        ''' <summary>
        ''' These are raw whole numbers, before scaling. The defaults 10 to 9999 become amounts 0.10
        ''' to 99.99 once GenerateNewData multiplies by 0.01.
        ''' </summary>
        Private _rangeHigh As Long = 9999
        Private _rangeLow As Long = 10
        Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
        ''' <summary>
        ''' Passed to each exercise's CalculateDimensions. The property grid limits it to 200
        ''' through 1400.
        ''' </summary>
        Private _expandedWidth As Integer = 500
        Private _conjunctionHundreds As Boolean
        Private _conjunctionDecimals As Boolean

#End Region

#Region " Public Properties "

        Public ReadOnly Property ValueSets() As TCollection(Of MoneyInWordsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Standard to Words", "Words to Standard")> _
        <Browsable(True)> _
        Public Property Task() As MoneyInWordsTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As MoneyInWordsTaskEnumeration)
                _task = value
            End Set
        End Property

        <Browsable(True)> _
        <PropertyValueDisplayedAs("Dollar", "Pound", "Euro")> _
        Public Property Currency() As MoneyInWordsCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal value As MoneyInWordsCurrencyEnumeration)
                _currency = value
            End Set
        End Property

        ''' <summary>
        ''' The limit applies to raw values, so 9999999999999 allows amounts up to 99,999,999,999.99
        ''' after scaling.
        ''' </summary>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999999999L)> _
        <Browsable(True)> _
        Public Property RangeHigh() As Long
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Long)
                _rangeHigh = value
            End Set
        End Property

        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1L, 9999999999999L)> _
        <Browsable(True)> _
        Public Property RangeLow() As Long
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Long)
                _rangeLow = value
            End Set
        End Property

        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
        <Browsable(True)> _
        Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(ByVal value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property

        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 200I, 1400)> _
        <Browsable(True)> _
        Public Property ExpandedWidth() As Integer
            Get
                Return _expandedWidth
            End Get
            Set(ByVal value As Integer)
                _expandedWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Read only by SetSolutions, which copies it to every value set before their solutions are
        ''' computed.
        ''' </summary>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
        <Browsable(True)> _
        Public Property ConjunctionHundreds() As Boolean
            Get
                Return _conjunctionHundreds
            End Get
            Set(ByVal value As Boolean)
                _conjunctionHundreds = value
            End Set
        End Property

        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
        <Browsable(True)> _
        Public Property ConjunctionDecimals() As Boolean
            Get
                Return _conjunctionDecimals
            End Get
            Set(ByVal value As Boolean)
                _conjunctionDecimals = value
            End Set
        End Property
#End Region

#Region " Public Overridden Methods - ExerciseSet "

#Region " Properties "

        ''' <summary>
        ''' Adds this set's grid entries between the shared entries from GetInitialProperties and
        ''' GetFinalProperties. Each entry's Tag tells the caller how much work a change needs.
        ''' DocumentRefresh is used for answer lines. ExerciseSetUpdate is for options that only
        ''' recompute solutions or layout. ExerciseSetGenerate is for range and distribution, which
        ''' need new random data.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim pe As PropertyEnumerator = Nothing
            Dim newPe As PropertyEnumerator = Nothing
            pe = GetInitialProperties(propGrid)
            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("checkbox") 'Do not localize.
            newPe.Property.Value.Look = New PropertyCheckboxLook
            newPe.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            newPe.Property.Comment = "Determines whether an answer line is provided for each exercise."

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.RadioButton, "Task", Me, "Task", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton") 'Do not localize.
            newPe.Property.Value.Look = New PropertyRadioButtonLook
            ' Gives one row per choice. Task has two displayed values, so its radio list gets a
            ' height multiplier of 2.
            newPe.Property.HeightMultiplier = newPe.Property.Value.GetDisplayedValues().Length
            newPe.Property.Comment = "Sets the task for this activity."
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.RadioButton, "Currency", Me, "Currency", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton") 'Do not localize.
            newPe.Property.Value.Look = New PropertyRadioButtonLook
            newPe.Property.HeightMultiplier = newPe.Property.Value.GetDisplayedValues().Length
            newPe.Property.Comment = "Sets the currency type."
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            ' Formatted with the current culture to match the validator limits. For example, a
            ' culture that groups with commas gives "1 to 9,999,999,999,999".
            Dim strDigitsLow As String = 1I.ToString("N0", CultureInfo.CurrentCulture)
            Dim strDigitsHigh As String = 9999999999999L.ToString("N0", CultureInfo.CurrentCulture)
            Dim strDigits As String = strDigitsLow & " to " & strDigitsHigh
            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "") 'Do not localize.
            newPe.Property.Comment = "Sets the high end of the value range. Valid values: " & strDigits
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "") 'Do not localize.
            newPe.Property.Comment = "Sets the low end of the value range. Valid values: " & strDigits
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton") 'Do not localize.
            newPe.Property.Value.Look = New PropertyRadioButtonLook
            newPe.Property.HeightMultiplier = newPe.Property.Value.GetDisplayedValues().Length
            newPe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Conjunction - Hundreds and Tens", Me, "ConjunctionHundreds", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("checkbox") 'Do not localize.
            newPe.Property.Value.Look = New PropertyCheckboxLook
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            newPe.Property.Comment = "Determines whether a conjunction is used between hundreds and tens."

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Conjunction - Integers and Decimals", Me, "ConjunctionDecimals", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("checkbox") 'Do not localize.
            newPe.Property.Value.Look = New PropertyCheckboxLook
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            newPe.Property.Comment = "Determines whether a conjunction is used between integer values and decimal values."

            newPe = propGrid.AppendProperty(pe, PropertyIdEnumeration.TextWrapping, "Text Wrapping", Me, "ExpandedWidth", "") 'Do not localize.
            newPe.Property.Feel = propGrid.GetRegisteredFeel("editupdown") 'Do not localize.
            newPe.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            newPe.Property.Comment = "Controls the wrapping of the text in the column. If using two-column sections, set at a number lower than 500. For a one column section, with the page set to Landscape, use a setting higher than 500. Valid range is 200 to 1400."

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " Exercise Set Operation "

        Public Sub New()
            ' ElementName is the element name that WriteElement writes for this set.
            ElementName = "Money.MoneyInWords" 'Do not localize.
            Name = "Money in Words"
            Instructions.Text = "Express the currency values in words."
            HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' The order matters. New value sets must exist before solutions are set, exercises are
        ''' built from those value sets, and each exercise needs its structure before the base class
        ''' finishes generation.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' No data is generated here, because ReadElement has already loaded the value sets.
        ''' Solutions, exercises and structure are rebuilt from them, and RefreshStructure applies
        ''' fonts, colors and sizes before the base class receives the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            SetSolutions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, so RefreshStructure lays out exercises with the appearance
        ''' and numbering settings as they stand afterwards.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Only solutions are recomputed from the current options. The random amounts and the
        ''' exercise items stay as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            MyBase.ExerciseSetUpdate()
        End Sub

#Region " Generate Data "

        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises distinct amounts. For each exercise, up to 1001
        ''' random draws are tried, and the first one not already in the list is kept. If the draw
        ''' at count 1000 (the 1001st attempt) is still a duplicate, it is kept anyway and counted
        ''' in DuplicateCount, which turns on ShowDuplicates.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim ranges As TCollection(Of DigitRange)
            Dim match As Boolean
            Dim count As Integer
            Dim num As Decimal

            Dim lowNum As Long = RangeLow
            Dim highNum As Long = RangeHigh
            'Filters out duplicate values and corrects the low number to avoid catastrophic failure, should the user, for some reason, adjust the low value upward in Preview mode.
            ' This is an inconsequential change for document mode and adds an additional layer of usability.
            lowNum = Utilities.CheckMinValue(lowNum, highNum)
            ' Built once from the corrected bounds and reused for every draw below.
            ranges = Utilities.SetRanges(lowNum, highNum)
            ValueSets.Clear()
            ' Reset here so the count reflects only this generation.
            DuplicateCount = 0
            Dim i As Integer
            Dim j As Integer
            For i = 0 To NumberOfExercises - 1
                count = 0
                Do
                    num = Utilities.GetRandomLong(lowNum, highNum, Distribution, ranges)
                    ' This adjust the value so that it is reduced by 100 to accommodate money values.
                    num = CDec(CDbl(num) * 0.01)
                    ' A linear scan of the amounts kept so far. For i = 0 nothing is compared and
                    ' match is still False from its default, so the first draw is always kept.
                    For j = 0 To i - 1
                        If num = ValueSets(j).Number Then
                            match = True
                            Exit For
                        Else
                            match = False
                        End If
                    Next
                    If Not match Then
                        Dim valueSet As New MoneyInWordsValueSet
                        valueSet.Number = num
                        ValueSets.Add(valueSet)
                        Exit Do
                    Else
                        ' On the last allowed attempt, the duplicate is kept so the set still has
                        ' one value per exercise. Count then passes 1000 and ends the loop.
                        If count = 1000 Then
                            Dim valueSet As New MoneyInWordsValueSet
                            valueSet.Number = num
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                    count += 1
                Loop Until count > 1000
            Next
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Pushes the current options onto every value set and lets each compute its own solution.
        ''' Task is passed as its integer value.
        ''' </summary>
        Private Sub SetSolutions()
            Dim valueSet As MoneyInWordsValueSet
            For Each valueSet In ValueSets
                valueSet.Task = CInt(Task)
                valueSet.Currency = Currency
                valueSet.ConjunctionHundreds = ConjunctionHundreds
                valueSet.ConjunctionDecimals = ConjunctionDecimals
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch with one exercise per value set, in the same order. Each
        ''' exercise's position is recorded in ExerciseIndex, which EditItem uses to find the
        ''' matching answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            Dim exercise As MoneyInWordsExercise
            Dim i As Integer
            Items.Clear()
            For i = 0 To ValueSets.Count - 1
                exercise = New MoneyInWordsExercise(ValueSets(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next
        End Sub

#Region " Format - Exercise "

        ''' <summary>
        ''' Each exercise builds its own structure here. Styling and sizing are left to
        ''' RefreshStructure.
        ''' </summary>
        Public Sub CreateStructure()
            Dim exercise As Exercise
            For Each exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' Applies appearance and numbering styles, then sizes every exercise to the tallest one.
        ''' If the exercises need 2, 3 and 1 lines, all are laid out for 3 lines at ExpandedWidth so
        ''' rows line up. maxLines starts at 0, so an empty set passes 0. Answer lines are then
        ''' given common widths.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim exercise As MoneyInWordsExercise
            For Each exercise In Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            Dim numberOfLines As Integer
            Dim maxLines As Integer
            For Each exercise In Items
                numberOfLines = exercise.CalculateNumberOfLines()
                If numberOfLines > maxLines Then
                    maxLines = numberOfLines
                End If
            Next
            For Each exercise In Items
                exercise.CalculateDimensions(ExpandedWidth, maxLines)
            Next
            SetAnswerLines()
        End Sub

        ''' <summary>
        ''' Gives every exercise the widest answer line width and the widest number label width
        ''' found across all exercises, so columns line up. For example, answer widths 40, 65 and 52
        ''' all become 65. The maximums start at 0, so an empty set changes nothing.
        ''' </summary>
        Public Sub SetAnswerLines()
            Dim exercise As MoneyInWordsExercise
            Dim numLabelWidth As Integer
            Dim ansLineWidth As Integer
            Dim maxNumLabelWidth As Integer
            Dim maxAnsLineWidth As Integer
            Dim showAnswerLine As Boolean = AnswerLine
            For Each exercise In Items
                ansLineWidth = exercise.AcquireAnswerLabelWidth()
                If ansLineWidth > maxAnsLineWidth Then
                    maxAnsLineWidth = ansLineWidth
                End If
            Next
            For Each exercise In Items
                numLabelWidth = exercise.AcquireNumberLabelWidth()
                If numLabelWidth > maxNumLabelWidth Then
                    maxNumLabelWidth = numLabelWidth
                End If
            Next
            For Each exercise In Items
                exercise.NumberLabelWidth = maxNumLabelWidth
                exercise.AnswerLineWidth = maxAnsLineWidth
                exercise.SetAnswerLineVisibility(showAnswerLine)
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Reorders value sets and exercises with the same scrambled index list, so Items(k) still
        ''' pairs with ValueSets(k). Both are cloned into new collections before the originals are
        ''' cleared, then cloned again on the way back.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim newValueSets As TCollection(Of MoneyInWordsValueSet) = New TCollection(Of MoneyInWordsValueSet)
            Dim newItems As ItemCollection = New ItemCollection
            Dim indices As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim i As Integer
            For i = 0 To ValueSets.Count - 1
                newValueSets.Add(DirectCast(ValueSets(indices(i)).Clone(), MoneyInWordsValueSet))
                newItems.Add(DirectCast(Me.Items(indices(i)).Clone(), Exercise))
            Next
            ValueSets.Clear()
            Me.Items.Clear()
            Dim valueSet As MoneyInWordsValueSet
            For Each valueSet In newValueSets
                ValueSets.Add(DirectCast(valueSet.Clone(), MoneyInWordsValueSet))
            Next
            Dim item As Exercise
            For Each item In newItems
                Me.Items.Add(DirectCast(item.Clone(), Exercise))
            Next
        End Sub

#Region " Xml "

        ''' <summary>
        ''' Writes this set's element in a fixed order: the General properties, then the base class
        ''' content, then a ValueSets element with one child per value set. ReadElement reads them
        ''' back in that order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com") 'Do not localize.
            writer = XmlUtilities.WriteProperties(writer, Me, "General") 'Do not localize.
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com") 'Do not localize.
            Dim valueSet As MoneyInWordsValueSet
            For Each valueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement() ' end ValueSets
            writer.WriteEndElement() ' end moneyInWords
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement("Options", "http://www.zallalor.com") 'Do not localize.
            writer = XmlUtilities.WriteProperties(writer, Me, "General") 'Do not localize.
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement() ' ends Options
            Return writer
        End Function

        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General") ' Do not localize.
                MyBase.ReadElement(iterator)
                Dim valueSetIterator As XPathNodeIterator
                ' Takes the first ValueSets descendant. Each of its element children is one value
                ' set, and that child's own element children are handed to ReadXml.
                Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True) 'Do not localize
                valueSetsIterator.MoveNext()
                valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                If valueSetsIterator.Count > 0 Then
                    Dim valueSet As MoneyInWordsValueSet
                    While valueSetsIterator.MoveNext()
                        valueSet = New MoneyInWordsValueSet
                        valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                        valueSet.ReadXml(valueSetIterator)
                        ' Loaded value sets are appended to whatever ValueSets already holds; the
                        ' collection is not cleared first.
                        ValueSets.Add(valueSet)
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads only what WriteOptions writes: the General properties and the base options. No
        ''' value sets are read here.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General") ' Do not localize.
                MyBase.ReadOptions(iterator)
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Returns True only when the item is an exercise and its editor reports a change. In that
        ''' case, the answer bank entry at that exercise's index is replaced with the new formatted
        ''' solution.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MoneyInWordsExercise = DirectCast(item, MoneyInWordsExercise)
                If exercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
            Return False
        End Function

#Region " ICloneable Interface "

        ''' <summary>
        ''' MemberwiseClone would leave both objects sharing one ValueSets collection. So the copy
        ''' gets its own collection from ValueSets.Clone() before the base class clones its
        ''' remaining state into it.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim obj As MoneyInWords = DirectCast(MemberwiseClone(), MoneyInWords)
            obj._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of MoneyInWordsValueSet))
            obj = DirectCast(MyBase.Clone(obj), MoneyInWords)
            Return obj
        End Function

#End Region

#End Region

#End Region

    End Class

End Namespace
