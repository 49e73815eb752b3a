''' <summary>
''' Represents a collection of number pairs to be divided by each other, specified in the <see cref="Exercise"/> Class.
''' </summary>
Public Class AdvancedDivision

    Inherits AdvancedOperations

#Region "Constructor"

    ''' <summary>
    '''  Initializes a new instance of the <see cref="AdvancedDivision"/> class.
    ''' </summary>
    Public Sub New()

        'Set object variables
        ElementName = "AdvancedDivision"
        Name = "Advanced Division"
        Instructions.Text = My.Resources.Resources.InstructionsDivision
        ' HasAnswerBank is set because EditItem pushes each edited exercise's solution into
        ' the answer bank.
        HasAnswerBank = True

    End Sub

#End Region

#Region "PropertyVariables"

    ''' <summary>
    ''' Specifies the dividend used in an exercise.
    ''' </summary>
    Private _dividend As New DividendProperties()
    ''' <summary>
    ''' Specifies the divisor used in an exercise.
    ''' </summary>
    Private _divisor As New DivisorProperties()
    ''' <summary>
    ''' Determines how many decimal places are displayed in the answer.
    ''' </summary>
    Private _roundAnswers As Enums.DecimalRoundingEnumeration = Enums.DecimalRoundingEnumeration.RoundTo3
    ''' <summary>
    ''' Determines whether numbers are formatted as currency or not.
    ''' </summary>
    Private _currency As Boolean

#End Region

#Region "CustomProperties"
    ''' <summary>
    ''' Specifies the dividend used in an exercise.
    ''' </summary>
    Public Property Dividend() As DividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal Value As DividendProperties)
            _dividend = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the divisor used in an exercise.
    ''' </summary>
    Public Property Divisor() As DivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal Value As DivisorProperties)
            _divisor = Value
        End Set
    End Property

    ''' <summary>
    ''' Determines how many decimal places are displayed in the answer.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals"), _
    System.ComponentModel.Browsable(True)> _
    Public Property RoundAnswers() As Enums.DecimalRoundingEnumeration
        Get
            Return _roundAnswers
        End Get
        Set(ByVal Value As Enums.DecimalRoundingEnumeration)
            _roundAnswers = Value
        End Set
    End Property

    ''' <summary>
    ''' Determines whether numbers are formatted as currency or not.
    ''' </summary>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", ""), _
    System.ComponentModel.Browsable(True)> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal Value As Boolean)
            _currency = Value
        End Set
    End Property

#End Region

#Region "OverriddenMethods"

    ''' <summary>
    ''' Retrieves the properties for an instance of <see cref="AdvancedDivision"/>.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propDictionary As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        propDictionary = MyBase.GetSecondaryProperties(propGrid)

        'Format as Currency
        propEnumerator = propGrid.AppendProperty(propDictionary, Enums.PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        propEnumerator.Property.Comment = "Determines whether exercises are formatted as currency."

        'Round Answer
        propEnumerator = propGrid.AppendProperty(propDictionary, Enums.PropertyIdEnumeration.General, "Round Answers", Me, "RoundAnswers", "")
        propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnumerator.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        propEnumerator.Property.Comment = "Determines how many decimal places the answers are rounded to."

        'Dividend Properties
        Dividend.GetProperties(propGrid, propDictionary, "Dividend", Currency)

        'Divisor Properties
        Divisor.GetProperties(propGrid, propDictionary, "Divisor")

        'Add Artifacts and Problem Properties
        MyBase.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Generates a collection of numbers to be used to create a new <see cref="Exercise"/>.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim numberGroup As Math.NumberGroup
        Dim number As Math.Number

        ' Clearing first makes a new set replace the old one instead of appending to it. The
        ' loop creates empty placeholders that GenerateNumberPairs fills afterwards.
        Me.NumberSet.Groups.Clear()
        For index As Integer = 0 To NumberOfExercises - 1

            ' Every group holds exactly two numbers: index 0 is the dividend and index 1 is
            ' the divisor. Every other method in this class indexes them that way.
            numberGroup = New Math.NumberGroup()

            'Add Dividend
            number = New Math.Number()
            numberGroup.Numbers.Add(number)

            'Add Divisor
            number = New Math.Number()
            numberGroup.Numbers.Add(number)

            'Add Number Group
            Me.NumberSet.Groups.Add(numberGroup)

        Next

        ' Values are assigned only after all groups exist, since GenerateNumberPairs walks
        ' Me.NumberSet.Groups and fills them in place.
        GenerateNumberPairs()

        'Show duplicates message if it exists
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Generates specific number pairs for a <see cref="AdvancedDivision"/>.
    ''' </summary>
    Private Sub GenerateNumberPairs()

        Dim d1Ranges, d2Ranges As MyCollections.TCollection(Of Math.DigitRange)
        Dim d1Distribution, d2Distribution As Enums.DistributionEnumeration
        Dim dupCounter As Integer
        Dim group As Math.NumberGroup
        Dim currentGroupIndex As Integer
        Dim d1, d2 As Math.Number
        Dim d1RangeLow As Long = Me.Dividend.RangeLow
        Dim d2RangeLow As Long = Me.Divisor.RangeLow
        Dim d1RangeHigh As Long = Me.Dividend.RangeHigh
        Dim d2RangeHigh As Long = Me.Divisor.RangeHigh

        d1Distribution = Me.Dividend.Distribution
        d2Distribution = Me.Divisor.Distribution
        ' Reset so the count covers only this generation run.
        Me.DuplicateCount = 0

        'Check if any range values are invalid
        d1RangeLow = Math.NumberSet.CheckMinValue(d1RangeLow, d1RangeHigh)
        d2RangeLow = Math.NumberSet.CheckMinValue(d2RangeLow, d2RangeHigh)

        'Create range collections
        d1Ranges = Math.Utilities.SetRanges(d1RangeLow, d1RangeHigh)
        d2Ranges = Math.Utilities.SetRanges(d2RangeLow, d2RangeHigh)

        'Assign random numbers to each number group
        For Each group In Me.NumberSet.Groups

            d1 = group.Numbers(0)
            d2 = group.Numbers(1)

            ' Each group gets up to 1001 draws. On the 1001st failed check (dupCounter = 1000)
            ' the group is counted once as a duplicate, and the loop ends keeping its last,
            ' duplicated values.
            dupCounter = 0
            Do

                'Assign  random numbers
                d1.GeneratedValue = _
                Math.Utilities.GetRandomLong(d1RangeLow, d1RangeHigh, d1Distribution, d1Ranges)
                d2.GeneratedValue = _
                Math.Utilities.GetRandomLong(d2RangeLow, d2RangeHigh, d2Distribution, d2Ranges)

                'Check for zero
                If d1.GeneratedValue = 0 Then d1.GeneratedValue = 1
                If d2.GeneratedValue = 0 Then d2.GeneratedValue = 1

                'Check for duplicates
                If Not Me.NumberSet.CheckForDuplicates(currentGroupIndex, group) Then
                    Exit Do
                End If

                'increment duplicate counter
                If dupCounter = 1000 Then
                    Me.DuplicateCount += 1
                End If
                dupCounter += 1

            Loop Until dupCounter > 1000

            ' currentGroupIndex tells CheckForDuplicates which position the group occupies. It
            ' starts at 0 and must advance once per group, not once per draw.
            currentGroupIndex += 1

        Next

        'Check if any duplicates exists
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Populates the <see cref="AdvancedDivision.Items" /> collection with new <see cref="AdvancedDivisionExercise">exercises</see>.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Me.Items.Clear()

        For index As Integer = 0 To Me.NumberSet.Groups.Count - 1

            Dim exercise As New AdvancedDivisionExercise(Me.NumberSet.Groups(index))

            ' Currency exercises ignore RoundAnswers and always use RoundTo3.
            If Me.Currency = False Then
                exercise.RoundAnswer = Me.RoundAnswers
            Else
                exercise.RoundAnswer = Enums.DecimalRoundingEnumeration.RoundTo3
            End If

            exercise.CalculateSolution()
            ' ExerciseIndex equals the group's position; EditItem uses it to find the matching
            ' answer bank entry.
            exercise.ExerciseIndex = index
            Me.Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' Assigns decimal places to each <see cref="AdvancedDivisionExercise">exercise</see>.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        Dim d1Decimals, d2Decimals As Integer()
        Dim group As Math.NumberGroup

        d1Decimals = Math.Utilities.GetDecimalPlaces(Me.Dividend.Decimals, 100)
        d2Decimals = Math.Utilities.GetDecimalPlaces(Me.Divisor.Decimals, 100)

        For Each group In Me.NumberSet.Groups
            'Set decimal places of dividend
            If Me.Currency = False Then
                ' In currency mode the dividend is fixed at 2 decimal places and only the
                ' divisor takes a value from GetDecimalCounter.
                group.Numbers(0).DecimalPlaces = d1Decimals(Math.Utilities.GetDecimalCounter())
            Else
                group.Numbers(0).DecimalPlaces = 2
            End If

            'Set decimal places of divisor
            group.Numbers(1).DecimalPlaces = d2Decimals(Math.Utilities.GetDecimalCounter())

        Next

    End Sub

    ''' <summary>
    ''' Rounds the numbers of each <see cref="AdvancedDivisionExercise">exercise</see> if <see cref="Dividend.Round"/> 
    ''' or <see cref="Divisor.Round"/> is set to <b>True</b>.
    ''' </summary>
    Public Overrides Sub SetRounding()

        Dim group As Math.NumberGroup

        ' ModifiedValue is set in every branch, so after this call it holds either the rounded
        ' value or a copy of GeneratedValue. The dividend is never rounded in currency mode,
        ' while the divisor's rounding ignores Currency.
        For Each group In Me.NumberSet.Groups

            'Set number to be rounded to highest value
            If Me.Dividend.Round = True And Me.Currency = False Then
                group.Numbers(0).ModifiedValue = Math.Utilities.RoundToHighestValue(group.Numbers(0).GeneratedValue)
                group.Numbers(0).Rounded = True
            Else
                group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
                group.Numbers(0).Rounded = False
            End If


            'Set number to be rounded to highest value
            If Me.Divisor.Round = True Then
                group.Numbers(1).ModifiedValue = Math.Utilities.RoundToHighestValue(group.Numbers(1).GeneratedValue)
                group.Numbers(1).Rounded = True
            Else
                group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
                group.Numbers(1).Rounded = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' Formats each <see cref="AdvancedDivisionExercise">exercise</see> based on property settings.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        Dim group As Math.NumberGroup

        ' Both numbers always get DecimalPadding. Only the dividend can be formatted as
        ' currency; the divisor never is.
        For Each group In Me.NumberSet.Groups

            'Set number formatting
            If Me.Currency = False Then
                group.Numbers(0).DecimalPadding = True
                group.Numbers(0).Currency = False
                group.Numbers(0).SetDecimalFormatting()
            Else
                group.Numbers(0).DecimalPadding = True
                group.Numbers(0).Currency = True
                group.Numbers(0).SetDecimalFormatting()
            End If

            group.Numbers(1).DecimalPadding = True
            group.Numbers(1).Currency = False
            group.Numbers(1).SetDecimalFormatting()

        Next

    End Sub

    ''' <summary>
    ''' Writes the properties of <see cref="AdvancedDivision"/> to an XML file for 
    ''' reloading a saved instance of <see cref="AdvancedDivisionExercise">AdvancedDivisionExercise</see>.
    ''' </summary>
    ''' <returns>XmlTextWriter as writer</returns>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write the beginning of an element
        writer.WriteStartElement(Me.ElementName, _
        "http://www.zallalor.com")

        'Write the properties
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        ' Sections are written as General, Dividend and Divisor, then base-class data.
        ' ReadElement and ReadOptions read the same section names.
        Properties.XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        Properties.XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteElement(writer)

        'Start the writing of the exercise objects in current Section
        writer.WriteStartElement("Exercises", _
        "http://www.zallalor.com")

        Dim item As AdvancedDivisionExercise
        For Each item In Items
            ' Each exercise writes itself inside the Exercises element, which ReadElement
            ' later looks up by that name in the same namespace.
            writer = item.WriteXml(writer)
        Next

        'Finish with the Exercise Object in current Section
        writer.WriteEndElement()

        'Finish with the current Section
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the properties of <see cref="AdvancedDivision"/> to an XML file to save 
    ''' the current properties of <see cref="AdvancedDivision"/>.
    ''' </summary>
    ''' <returns>XmlTextWriter as writer</returns>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Start the writing of the properties in current Section
        writer.WriteStartElement("Options", _
        "http://www.zallalor.com")

        'Write the properties
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        Properties.XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        ' Only settings are saved here; no Exercises element is written.
        writer = MyBase.WriteOptions(writer)

        'Finish with the current Properties Section
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads the XML content of an <see cref="AdvancedDivision">AdvancedDivision</see> element into a new instance
    ''' of <see cref="AdvancedDivision">AdvancedDivision</see>. Is used for loading <see cref="AdvancedDivisionExercise">AdvancedDivisionExercises</see>
    ''' is called by <see cref="ItemCollection.ReadElement(Xml.XPath.XPathNodeIterator, OperationTypeEnumeration)"/>.
    ''' Only used for reloading saved exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Parse the Properties
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
        MyBase.ReadElement(iterator)

        'Parse the Exercises
        Dim exIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Only the first Exercises element is used, and each of its element children is read
        ' as one exercise.
        exIterator.MoveNext()
        exIterator = exIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If exIterator.Count > 0 Then
            While exIterator.MoveNext()

                ' Groups are appended to the existing NumberSet, which is not cleared here.
                ' Each child element of an exercise becomes one number in document order, so
                ' the first is the dividend and the second the divisor.
                Dim groupObj As Math.NumberGroup = New Math.NumberGroup()
                Dim numsIterator As System.Xml.XPath.XPathNodeIterator = exIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                While numsIterator.MoveNext()

                    Dim numberObj As Math.Number = New Math.Number()

                    'Parse the generated value
                    numsIterator.Current.MoveToFirstAttribute()
                    ' The first attribute is read as the generated value and the next as the
                    ' decimal places, so attribute order in the saved file matters. Invariant
                    ' culture keeps parsing the same under any locale; a non-numeric value
                    ' throws.
                    numberObj.GeneratedValue = Long.Parse(numsIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

                    'Parse the decimal places
                    numsIterator.Current.MoveToNextAttribute()
                    numberObj.DecimalPlaces = Integer.Parse(numsIterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

                    groupObj.Numbers.Add(numberObj)
                    ' Moves the navigator back from the attribute to the number element so the
                    ' next MoveNext continues among sibling elements.
                    numsIterator.Current.MoveToParent()

                End While

                Me.NumberSet.Groups.Add(groupObj)

            End While

        End If

    End Sub

    ''' <summary>
    ''' Reads the XML content of the resource options file into an instance 
    ''' of <see cref="AdvancedDivision">AdvancedDivision</see>.
    ''' Is called by <see cref="ItemCollection.ReadOptions(Xml.XPath.XPathNodeIterator, OperationTypeEnumeration)"/>.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Parse the properties
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")

        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Creates an instance of <see cref="AdvancedDivisionEditor"/> to edit the contents a
    ''' <see cref="AdvancedDivisionExercise"/>.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Overrides Function EditItem(ByVal item As [Items].Item) As Boolean

        ' Returns False, the default, when item is Nothing, is not an exercise, or the edit is
        ' not confirmed.
        If Not item Is Nothing Then

            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then

                Dim exercise As AdvancedDivisionExercise = DirectCast(item, AdvancedDivisionExercise)

                ' Only after a confirmed edit is the answer bank entry at ExerciseIndex
                ' replaced with the exercise's current formatted solution.
                If exercise.Edit() Then

                    'Update answer bank
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                    Return True

                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Creates a copy of the current instance of <see cref="AdvancedDivision"/>.
    ''' </summary>
    ''' <returns>AdvancedDivision</returns>
    Public Overrides Function Clone() As Object

        Dim newAdvOp As AdvancedDivision

        ' MemberwiseClone copies references, so NumberSet, Dividend and Divisor are replaced
        ' below by their Clone() results rather than left shared with this instance.
        newAdvOp = DirectCast(Me.MemberwiseClone(), AdvancedDivision)
        newAdvOp = DirectCast(MyBase.Clone(newAdvOp), AdvancedDivision)

        'Deep Copy reference types
        newAdvOp.NumberSet = DirectCast(Me.NumberSet.Clone(), Math.NumberSet)
        newAdvOp.Dividend = DirectCast(Me.Dividend.Clone(), DividendProperties)
        newAdvOp.Divisor = DirectCast(Me.Divisor.Clone(), DivisorProperties)

        Return newAdvOp

    End Function

#End Region

End Class
