' Holds a worksheet activity whose exercises each add a varying count of random numbers. It shows
' its settings in a property grid, and the calls run in an order: GenerateNewData fills NumberSet
' with one NumberGroup per exercise. SetRounding, SetDecimalPlaces and SetFormatting then adjust
' those numbers in place, and CreateExercises wraps each group in a MultipleAddendsExercise.
' WriteElement and ReadElement save and restore the settings and the generated numbers as XML, and
' EditItem keeps the answer bank in step after an exercise is edited.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath

Public Class MultipleAddends
    Inherits AdvancedOperations

#Region "Properties"

#Region "Exercise Set Generate Properties"
    ''' <summary>
    ''' Kept as a pipe-separated list of counts, such as "3|4". The numeric default is converted
    ''' implicitly to the string "3".
    ''' </summary>
    Private _addends As String = 3
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorAddends), GetType(UITypeEditor))> _
    Public Property Addends() As String
        Get
            ' GetNumberOfAddends parses this text when data is generated, so each entry must
            ' convert to an Integer.
            Return _addends
        End Get
        Set(ByVal value As String)
            _addends = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound passed to NumberSet.GenerateNewValues. The validator attribute holds it within
    ''' plus or minus 9,999,999,999,999,999, the same limits shown in the grid comment.
    ''' </summary>
    Private _rangeHigh As Long = 99
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), _
     Browsable(True)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound passed with RangeHigh to NumberSet.GenerateNewValues.
    ''' </summary>
    Private _rangeLow As Long = 10
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999999L, 9999999999999999L}), _
     Browsable(True)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The two display strings label the radio buttons, and their count also sets the row height in
    ''' GetProperties.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
#End Region

#Region "Exercise Set Update Properties"
    ''' <summary>
    ''' Read by SetRounding, which rebuilds ModifiedValue from GeneratedValue on every call, so it
    ''' can be switched on and off without regenerating.
    ''' </summary>
    Private _round As Boolean
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Passed as text to Utilities.GetDecimalPlaces in SetDecimalPlaces. It has no effect while
    ''' Currency is set, because currency forces two places.
    ''' </summary>
    Private _decimals As String = 0
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' Switches SetDecimalPlaces to a fixed two places and SetFormatting to currency output.
    ''' </summary>
    Private _currency As Boolean
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property
#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds the grid rows on top of the rows from GetSecondaryProperties and ends with
    ''' GetFinalProperties, so these rows sit between the shared ones. Each row's Tag records
    ''' whether a change needs new data (ExerciseSetGenerate) or only a re-format of the existing
    ''' numbers (ExerciseSetUpdate).
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing

        Dim prop As PropertyEnumerator = Nothing

        propEnum = GetSecondaryProperties(propGrid)

        'Exercise Set Generate Properties
        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Addends", Me, "Addends", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of addends in each exercise. Select multiple values to vary the number of addends. " & _
            "Example: 3|4 will produce a set of 3 and 4 addend exercises."

        ' Both range rows show the same limits as the validators, formatted for the current
        ' culture. In en-US this gives "-9,999,999,999,999,999 to 9,999,999,999,999,999".
        Dim RangeValueLow As String = (-9999999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to "
        Dim RangeValueHigh As String
        RangeValueHigh = 9999999999999999L.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & _
            RangeValueLow & RangeValueHigh
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & _
            RangeValueLow & RangeValueHigh
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' One row per displayed value, so the two-option Distribution list is two rows tall.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution " & _
            "of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Exercise Set Update Properties
        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Round", Me, "Round", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Comment = "Determines whether numbers are rounded down to highest value. " & _
            "Example: 289 becomes 200."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        prop = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Determines whether exercises are formatted as currency."

        ' The Decimals row is created with the raw id 8001 instead of a PropertyIdEnumeration
        ' member.
        prop = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets the number of decimal places in each number."

        ' Greyed out in currency mode, since SetDecimalPlaces then ignores Decimals. The check
        ' runs only when the grid is built, so it reflects Currency at that moment.
        If Currency Then
            propGrid.EnableProperty(prop, False)
        End If

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()

        ' ElementName is also the XML element name used by WriteElement.
        ElementName = "MultipleAddends"
        Name = "Multiple Addends"
        Instructions.Text = My.Resources.InstructionsAddition
        HasAnswerBank = True
    End Sub


    ''' <summary>
    ''' Generates a set of numbers for a multiple addend worksheet.
    ''' </summary>
    ''' <remarks>Creates a nested set of Number Groups within a Number Group.</remarks>
    Public Overrides Sub GenerateNewData()
        ' Holds one addend count per exercise, so it must be indexed by the same 0 to
        ' NumberOfExercises - 1 range as the loop below.
        Dim iAddends As Integer() = GetNumberOfAddends()

        ' Old groups are dropped so that the set holds exactly NumberOfExercises groups
        ' afterwards.
        NumberSet.Groups.Clear()

        Dim i As Integer
        Dim j As Integer

        'Creates groups for each exercise.
        For i = 0 To NumberOfExercises - 1
            Dim NewNumberGroup As New NumberGroup

            'Creates a number for each addend.
            For j = 0 To iAddends(i) - 1
                ' Numbers are added empty here, and their values are filled for the whole set by
                ' the single GenerateNewValues call after the loops.
                Dim NewNumber As New Number
                NewNumberGroup.Numbers.Add(NewNumber)
            Next j

            NumberSet.Groups.Add(NewNumberGroup)
        Next i

        'Generate some values!
        DuplicateCount = NumberSet.GenerateNewValues(RangeLow, RangeHigh, Distribution)

        'Check for DuplicateCount > 0 to determine whether to show 
        'duplicate warning.
        If DuplicateCount > 0 Then
            ' This only ever sets the flag to True. A run with no duplicates leaves ShowDuplicates
            ' as it was before.
            ShowDuplicates = True
        End If

    End Sub


    ''' <summary>
    ''' Must run after NumberSet is filled, either by GenerateNewData or by ReadElement. Every group
    ''' becomes one exercise with its solution already calculated.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim i As Integer

        Items.Clear()

        For i = 0 To NumberSet.Groups.Count - 1
            Dim NewExercise As New MultipleAddendsExercise(NumberSet.Groups(i))
            NewExercise.CalculateSolution()
            ' The index matches the exercise's position in Items, and EditItem uses it to find the
            ' answer bank entry to replace.
            NewExercise.ExerciseIndex = i
            Items.Add(NewExercise)
        Next i

    End Sub

    ''' <summary>
    ''' Randomizes the number of addends per exercise.
    ''' </summary>
    ''' <returns>Returns the number of addends for each exercise.</returns>
    Private Function GetNumberOfAddends() As Integer()
        ' Only ArgumentOutOfRangeException is handled here, so other exceptions, such as a failed
        ' conversion of a non-numeric entry, propagate to the caller.
        Try
            Dim riRandom As New Random
            Dim i As Integer
            Dim cs As Char = "|"
            Dim sa As String = Addends
            ' With "3|4", saSplit is {"3", "4"} and iLength is 2.
            Dim saSplit As String() = sa.Split(cs)
            Dim iLength As Integer = saSplit.Length
            Dim iPosition As Integer
            ' VB array bounds are inclusive, so this allocates exactly NumberOfExercises slots.
            Dim iaAddends(NumberOfExercises - 1) As Integer

            'Randomizes the number of addends.
            For i = 0 To iaAddends.Length - 1
                ' The upper bound of Next is exclusive, so with two entries iPosition is 0 or 1.
                ' Each exercise draws its own count, and a repeated entry such as "3|3|4" makes 3
                ' twice as likely as 4.
                iPosition = riRandom.Next(0, iLength)
                ' Implicit String to Integer conversion. Surrounding spaces are tolerated, but any
                ' non-numeric text throws.
                iaAddends(i) = saSplit(iPosition)
            Next i

            Return iaAddends
        Catch ex As ArgumentOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rounds numbers down to highest value.  Set before decimal places.
    ''' </summary>
    Public Overrides Sub SetRounding()
        ' Rounding always starts from GeneratedValue, not from an earlier ModifiedValue, so
        ' repeated calls do not compound. For example, 289 becomes 200 every time.
        Dim NumberGroup As NumberGroup
        Dim Number As Number

        'Rounds down for each addend.
        If Round Then
            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    Number.ModifiedValue = Utilities.RoundToHighestValue(Number.GeneratedValue)
                    Number.Rounded = True
                Next
            Next

            'Resets numbers if rounding set to false.
        Else
            ' Restores each ModifiedValue to its generated value, which undoes any earlier
            ' rounding.
            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    Number.ModifiedValue = Number.GeneratedValue
                    Number.Rounded = False
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Sets the number of decimal places in each number.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        ' Returns the array that the per-group or per-number picks below index through
        ' Utilities.GetDecimalCounter.
        Dim DecimalPlaces() As Integer = Utilities.GetDecimalPlaces(Decimals, 100)
        Dim DecimalPlace As Integer
        Dim NumberGroup As NumberGroup
        Dim Number As Number


        'Two decimal places for currency.
        If Currency Then
            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    ' Currency ignores the Decimals setting entirely and fixes cents at two
                    ' places.
                    Number.DecimalPlaces = 2
                Next
            Next

            'Changes decimal places per exercise orientation.
        ElseIf Orientation = OrientationEnumeration.Vertical Then
            'Places are set at the group level rather than each element since each
            'value is displayed as a string in vertical format and doesn't need to
            'be formatted at the number level.
            For Each NumberGroup In NumberSet.Groups
                NumberGroup.VerticalOrientation = True

                ' One pick per group, so every number in a vertical column shares its decimal
                ' places and the digits line up.
                DecimalPlace = DecimalPlaces(Utilities.GetDecimalCounter)

                For Each Number In NumberGroup.Numbers
                    Number.DecimalPlaces = DecimalPlace
                Next
            Next

        Else
            For Each NumberGroup In NumberSet.Groups
                NumberGroup.VerticalOrientation = False
                For Each Number In NumberGroup.Numbers
                    ' In horizontal layout the counter is read once per number, so numbers within
                    ' one exercise can differ.
                    Number.DecimalPlaces = DecimalPlaces(Utilities.GetDecimalCounter)
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Sets number formatting as comma-separated, padded decimal (when applicable),
    ''' and currency.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        Dim NumberGroup As NumberGroup
        Dim Pad As Boolean
        Dim Number As Number

        'Only applies comma separation and decimal padding in non-currency 
        'exercises.
        If Not Currency Then

            ' Both orientations set Pad to True, so non-currency numbers are always padded.
            If Orientation = OrientationEnumeration.Vertical Then
                Pad = True
            Else
                Pad = True
            End If

            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    Number.DecimalPadding = Pad
                    Number.Currency = False
                    ' Formatting uses the DecimalPlaces and ModifiedValue set earlier, so this
                    ' should follow SetRounding and SetDecimalPlaces.
                    Number.SetDecimalFormatting()
                Next
            Next

        ElseIf Orientation = OrientationEnumeration.Vertical Then
            'If exercise is formatted as vertical and currency, the currency symbol is shown once per group.
            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    Number.DecimalPadding = True
                    Number.Currency = False
                    Number.SetDecimalFormatting()
                Next

                ' After every number is formatted without a symbol, only the first number of the
                ' column is re-formatted with currency. The symbol therefore appears once at the
                ' top. This assumes each group has at least one number.
                NumberGroup.Numbers.Item(0).Currency = True
                NumberGroup.Numbers.Item(0).SetDecimalFormatting()
            Next
        Else
            'If exercise is formatted as horizontal and currency, the currency 
            'symbol is included with each number.
            For Each NumberGroup In NumberSet.Groups
                For Each Number In NumberGroup.Numbers
                    Number.DecimalPadding = True
                    Number.Currency = True
                    Number.SetDecimalFormatting()
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes the activity element with properties in the "General" category, then the base class
    ''' content, then an Exercises element holding one child per exercise. ReadElement relies on
    ''' this order and nesting.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        'Writes exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        ' Every item is cast to MultipleAddendsExercise, so Items must hold only exercises of that
        ' type when this runs.
        For Each Exercise As MultipleAddendsExercise In Items
            writer = Exercise.WriteXml(writer)
        Next

        ' The first end tag closes Exercises, and the second closes the activity element opened
        ' above.
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, with no exercises, inside an Options element, for ReadOptions to
    ''' restore.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()


        Return writer
    End Function

    ''' <summary>
    ''' Reads exercises from an activity XML element.
    ''' </summary>
    ''' <param name="iterator">The XPathNodeIterator containing the Activity node.</param>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A missing iterator leaves the activity unchanged instead of throwing.
        If iterator Is Nothing Then
            Exit Sub
        End If

        ' Settings are restored before the numbers are read, matching the order WriteElement used.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadElement(iterator)

        Dim exercises As XPathNodeIterator = iterator.Current.SelectDescendants _
            ("Exercises", "http://www.zallalor.com", True)
        ' Moves onto the first matching Exercises node. Passing True to SelectDescendants also
        ' lets the current node itself match.
        exercises.MoveNext()

        exercises = exercises.Current.SelectChildren(XPathNodeType.Element)

        ' Groups are appended to NumberSet without clearing it first, so this expects an empty
        ' set. CreateExercises then builds the exercises from the restored groups.
        If exercises.Count > 0 Then
            While exercises.MoveNext

                Dim numberGroup As New NumberGroup
                Dim NumberIterator As XPathNodeIterator = exercises.Current.SelectChildren(XPathNodeType.Element)

                While NumberIterator.MoveNext
                    Dim NewNumber As New Number

                    ' Attributes are read by position, not by name, so each number element must
                    ' list GeneratedValue first and DecimalPlaces second. InvariantCulture keeps
                    ' parsing independent of the user's locale.
                    NumberIterator.Current.MoveToFirstAttribute()
                    'Gets the first attribute, GeneratedValue
                    NewNumber.GeneratedValue = Long.Parse(NumberIterator.Current.Value, _
                        System.Globalization.CultureInfo.InvariantCulture)
                    NumberIterator.Current.MoveToNextAttribute()
                    'Gets the next attribute, DecimalPlaces
                    NewNumber.DecimalPlaces = Integer.Parse(NumberIterator.Current.Value, _
                        System.Globalization.CultureInfo.InvariantCulture)

                    numberGroup.Numbers.Add(NewNumber)

                    ' Returns the navigator from the attribute to its element, so the next
                    ' MoveNext advances to the following sibling number.
                    NumberIterator.Current.MoveToParent()
                End While

                NumberSet.Groups.Add(numberGroup)

            End While

        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        ' Reads the same "General" properties that WriteOptions wrote and leaves NumberSet
        ' untouched.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadOptions(iterator)


    End Sub

    ''' <summary>
    ''' Returns True only when an exercise item was actually edited, and False otherwise by VB's
    ''' default return value.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim Exercise As MultipleAddendsExercise = item

            If Exercise.Edit Then
                ' The edited exercise's new formatted solution replaces the answer bank entry
                ' stored at its ExerciseIndex.
                AnswerBank.ChangeAnswerBank(Exercise.ExerciseIndex, Exercise.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly, so reference fields are shared with the
        ' original until replaced.
        Dim NewOperation As MultipleAddends = CType(Me.MemberwiseClone, MultipleAddends)

        ' Gives the copy its own NumberSet, so regenerating or re-formatting one activity does not
        ' change the other's numbers.
        NewOperation.NumberSet = CType(Me.NumberSet.Clone, Math.NumberSet)

        ' The partly built copy is passed to the Clone overload taking an argument, which returns
        ' the final object.
        NewOperation = CType(Me.Clone(NewOperation), MultipleAddends)

        Return NewOperation
    End Function

#End Region

End Class
