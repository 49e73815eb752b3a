Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.MySystem
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of two-addend sums where each place from ones to thousands can force, forbid or ignore
''' regrouping.
''' </summary>
Public Class BasicAdditionRegrouping
    Inherits BasicOperations

    Private _addend1 As New BasicAdditionRegroupingAddend1
    Private _addend2 As New BasicAdditionRegroupingAddend2
    Private _regrouping As New BasicAdditionRegroupingProperties
    ''' <summary>
    ''' Ticks are reduced modulo Int32.MaxValue so CInt cannot overflow. Instances created within
    ''' the same tick get the same sequence.
    ''' </summary>
    Private m_random As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))

#Region " Properties "

    Public Property Addend1() As BasicAdditionRegroupingAddend1
        Get
            Return _addend1
        End Get
        Set(ByVal Value As BasicAdditionRegroupingAddend1)
            _addend1 = Value
        End Set
    End Property

    Public Property Addend2() As BasicAdditionRegroupingAddend2
        Get
            Return _addend2
        End Get
        Set(ByVal Value As BasicAdditionRegroupingAddend2)
            _addend2 = Value
        End Set
    End Property

    Public Property Regrouping() As BasicAdditionRegroupingProperties
        Get
            Return _regrouping
        End Get
        Set(ByVal Value As BasicAdditionRegroupingProperties)
            _regrouping = Value
        End Set
    End Property

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryProperties As PropertyEnumerator = Nothing
        secondaryProperties = GetSecondaryProperties(propGrid)

        ' The property grid shows these categories in this order, under the secondary properties.
        Addend1.GetProperties(propGrid, secondaryProperties, "Addend 1")
        Addend2.GetProperties(propGrid, secondaryProperties, "Addend 2")
        Regrouping.GetProperties(propGrid, secondaryProperties, "Regrouping")

        GetFinalProperties(propGrid)
    End Sub


#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ElementName = "BasicAdditionRegrouping"
        Name = "Basic Addition and Regrouping"
        Instructions.Text = My.Resources.InstructionsAddition
        HasAnswerBank = True
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub GenerateNewData()
        'GenerateNewData is always responsible for creating one  NumberGroup
        'object for each NumberGroup in the test. When GenerateNewData is
        'complete, NumberSet.Groups should contain a NumberGroup for each 
        'NumberGroup in the test.

        'NumberGroups always contain the same number of 
        'Numbers. So reserve space for the proper number of Numbers in each 
        'NumberGroup.
        NumberSet.Groups.Clear()

        Dim i As Integer

        ' A NumberOfExercises of 0 leaves Groups empty.
        For i = 0 To NumberOfExercises - 1
            Dim numberGroup As New NumberGroup
            Dim firstAddend As New Number
            numberGroup.Numbers.Add(firstAddend)
            Dim secondAddend As New Number
            numberGroup.Numbers.Add(secondAddend)
            NumberSet.Groups.Add(numberGroup)
        Next

        'This subroutine generates values for each NumberGroup. 
        'All values stay within the constraints defined by the various ranges
        'and the regrouping properties.
        GenerateNumberPairs()
    End Sub

    Private Sub GenerateNumberPairs()
        Dim rangesAddend1 As TCollection(Of DigitRange)
        Dim rangesAddend2 As TCollection(Of DigitRange)
        Dim distributionAddend1 As DistributionEnumeration
        Dim distributionAddend2 As DistributionEnumeration

        Dim i As Integer
        Dim index As Integer

        Dim numberGroup As NumberGroup
        Dim firstAddend As Number
        Dim secondAddend As Number

        Dim lowAddend1 As Long = Addend1.RangeLow
        Dim lowAddend2 As Long = Addend2.RangeLow
        Dim highAddend1 As Long = Addend1.RangeHigh
        Dim highAddend2 As Long = Addend2.RangeHigh

        'Make sure the distribution is set correctly
        distributionAddend1 = Addend1.Distribution
        distributionAddend2 = Addend2.Distribution

        'Make sure the range is set correctly.
        lowAddend1 = NumberSet.CheckMinValue(lowAddend1, highAddend1)
        lowAddend2 = NumberSet.CheckMinValue(lowAddend2, highAddend2)

        ' Reset for each generation run. ShowDuplicates below is only ever set here, never
        ' cleared.
        DuplicateCount = 0

        'Get the sets of ranges for this pair of ranges
        rangesAddend1 = Utilities.SetRanges(lowAddend1, highAddend1)
        rangesAddend2 = Utilities.SetRanges(lowAddend2, highAddend2)

        'Create random numbers until you get one that is not a duplicate (not something that already has appeared in the test)
        For Each numberGroup In NumberSet.Groups
            'Each number has an address in the Numbers Collection. Numbers.Item(0) is the first addend. Numbers.Item(1) is the second addend.
            firstAddend = numberGroup.Numbers.Item(0)
            secondAddend = numberGroup.Numbers.Item(1)

            i = 0
            Do
                'Generate the next random group, taking into account the ranges and distributions of each number.
                firstAddend.GeneratedValue = Utilities.GetRandomLong(lowAddend1, highAddend1, distributionAddend1, rangesAddend1)
                ' SetRegrouping takes both values ByRef. Visual Basic copies a property argument
                ' back after the call, so the adjusted digits end up in GeneratedValue.
                secondAddend.GeneratedValue = Utilities.GetRandomLong(lowAddend2, highAddend2, distributionAddend2, rangesAddend2)

                'Enforce regrouping constraints
                SetRegrouping(firstAddend.GeneratedValue, secondAddend.GeneratedValue)

                'Check to see if we have a winner.
                If Not NumberSet.CheckForDuplicates(index, numberGroup) Then Exit Do

                'Increment the counters
                If i = 1000 Then DuplicateCount += 1
                ' Allows up to 1001 attempts. On the last one the pair is counted in
                ' DuplicateCount and kept even though it repeats an earlier group.
                i += 1

            Loop While i <= 1000

            ' index is the position of the current group and is passed to CheckForDuplicates; it
            ' starts at 0.
            index += 1
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Array index 0 is the ones place. Only places where both numbers have a digit and that are
    ''' below 4 are adjusted. For 345 + 27, only the ones and tens change.
    ''' </summary>
    Private Sub SetRegrouping(ByRef firstNumber As Long, ByRef secondNumber As Long)
        Dim firstArray() As Integer = NumberSet.NumberToArray(firstNumber)
        Dim secondArray() As Integer = NumberSet.NumberToArray(secondNumber)
        Dim integerPlace As Integer
        Dim firstLeadingDigit As Boolean
        Dim secondLeadingDigit As Boolean
        Dim regroupFromPrevious As Boolean
        Dim carry As Integer

        'This routine regroups rightmost to leftmost. 
        'Note that the length routine returns the # of digits, not the
        'index of the highest order digit (because the index starts at 0)
        'so we need to subtract one to use it as an index into the array
        For integerPlace = 0 To firstArray.Length - 1
            'The next section makes sure that a place is only handled when the
            'second number has a digit there too.
            If secondArray.Length - 1 >= integerPlace Then
                'Deal with leading digits on regrouping
                If firstArray.Length - 1 = integerPlace Then
                    ' The highest place of a number is its leading digit and must not become zero.
                    firstLeadingDigit = True
                Else
                    firstLeadingDigit = False
                End If

                If secondArray.Length - 1 = integerPlace Then
                    secondLeadingDigit = True
                Else
                    secondLeadingDigit = False
                End If

                'We don't want to force regrouping on the top place.
                regroupFromPrevious = False
                ' Places above thousands match no case and are left as generated.
                Select Case integerPlace
                    Case 0 'The ones place.
                        'Make sure that the two numbers aren't forced to regroup from
                        'the previous place. There is no previous place.
                        firstLeadingDigit = False
                        secondLeadingDigit = False
                        ApplyRegrouping(Regrouping.Regrouping1, firstArray(integerPlace), secondArray(integerPlace), firstLeadingDigit, secondLeadingDigit, regroupFromPrevious)
                    Case 1 'The tens place.
                        'Does the number have to regroup from the previous place?
                        If Regrouping.Regrouping1 = RegroupingEnumeration.Yes OrElse carry > 0 Then regroupFromPrevious = True
                        ApplyRegrouping(Regrouping.Regrouping10, firstArray(integerPlace), secondArray(integerPlace), firstLeadingDigit, secondLeadingDigit, regroupFromPrevious)
                    Case 2 'The hundreds place.
                        'Does the number have to regroup from the previous place?
                        If Regrouping.Regrouping10 = RegroupingEnumeration.Yes OrElse carry > 0 Then regroupFromPrevious = True
                        ApplyRegrouping(Regrouping.Regrouping100, firstArray(integerPlace), secondArray(integerPlace), firstLeadingDigit, secondLeadingDigit, regroupFromPrevious)
                    Case 3 'The thousands place.
                        'Does the number have to regroup from the previous place?
                        If Regrouping.Regrouping100 = RegroupingEnumeration.Yes OrElse carry > 0 Then regroupFromPrevious = True
                        ApplyRegrouping(Regrouping.Regrouping1000, firstArray(integerPlace), secondArray(integerPlace), firstLeadingDigit, secondLeadingDigit, regroupFromPrevious)
                End Select
                carry = (firstArray(integerPlace) + secondArray(integerPlace) + carry) \ 10
            End If
        Next

        'And finally, put the arrays back into the numbers
        firstNumber = NumberSet.ArrayToNumber(firstArray)
        secondNumber = NumberSet.ArrayToNumber(secondArray)
    End Sub

    ''' <summary>
    ''' Adjusts one pair of digits in place to satisfy regroupOption for this place.
    ''' </summary>
    Private Sub ApplyRegrouping(ByVal regroupOption As RegroupingEnumeration, ByRef digit1 As Integer, ByRef digit2 As Integer, ByVal leadingDigit1 As Boolean, ByVal leadingDigit2 As Boolean, ByVal regroupFromPrevious As Boolean)
        Dim topDigit As Integer
        Dim ratio As Integer
        Select Case regroupOption
            Case RegroupingEnumeration.Random 'Don't force any constraints
                'Continue on without any constraints
            Case RegroupingEnumeration.No 'Don't let this one get any sums >= 10, use carryover version.
                Dim maxValue As Integer
                If Not regroupFromPrevious Then
                    maxValue = 9
                Else
                    ' With a carry coming in, the two digits may sum to at most 8, since 1 + 4 + 4
                    ' = 9 still does not regroup.
                    maxValue = 8
                End If
                Dim range As Integer
                'Add these two digits up.
                If digit2 + digit1 > maxValue Then
                    'Because we don't want numbers to start with zero generate a minimum of 1 for subsequent digit values
                    If leadingDigit1 Then
                        ' The upper bound of Random.Next is exclusive, so maxValue + 1 makes
                        ' maxValue reachable.
                        digit1 = m_random.Next(1, maxValue + 1)
                    Else
                        digit1 = m_random.Next(0, maxValue + 1)
                    End If
                    'Digit two must be less than maxValue - digit1.
                    range = maxValue - digit1
                    ' Next(range) returns 0 to range - 1, and 0 when range is 0. With maxValue 9
                    ' and digit1 6, digit2 is 0 to 2.
                    digit2 = m_random.Next(range)
                End If
                If leadingDigit2 = True And digit2 = 0 Then
                    If digit1 = 9 Then digit1 = 8
                    ' The first digit of Addend2.RangeHigh caps a leading second digit, e.g.
                    ' RangeHigh 500 with digit1 2 gives range 3, so digit2 is 1 or 2.
                    topDigit = CInt(Addend2.RangeHigh.ToString(CultureInfo.InvariantCulture).Substring(0, 1))
                    If topDigit - digit1 > 0 Then
                        range = topDigit - digit1
                    Else
                        range = 9 - digit1
                    End If
                    digit2 = m_random.Next(1, range)
                End If
                'No regrouping
                If regroupFromPrevious Then
                    ' Re-checks the sum with the incoming carry and lowers one digit by 1 if it
                    ' would reach 10.
                    If digit1 + digit2 + 1 > 9 Then
                        If digit1 > 1 Then
                            digit1 -= 1
                        Else
                            digit2 -= 1
                        End If
                    End If
                End If
            Case RegroupingEnumeration.Yes 'Force regrouping; digit1 may not be zero.
                ' digit1 is at least 1 so that a digit2 below 10 can complete the carry.
                If digit1 = 0 Then digit1 = 1
                If digit2 + digit1 < 10 Then
                    ratio = 10 - digit1
                    ' digit2 is drawn from 10 - digit1 to 9, e.g. digit1 3 gives 7 to 9, so the
                    ' sum is always at least 10.
                    digit2 = m_random.Next(ratio, 10)
                End If
                If leadingDigit2 = True And digit2 = 0 Then digit2 = 1
        End Select
    End Sub

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()

        For ii As Integer = 0 To NumberSet.Groups.Count - 1
            ' ExerciseIndex matches the group's position, and EditItem uses it to update the
            ' answer bank entry.
            Dim exercise As New BasicAdditionRegroupingExercise(NumberSet.Groups.Item(ii))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = ii
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The write order is General, Addend1, Addend2, Regrouping, base data, Exercises,
        ' HiddenValues. ReadElement looks these up by the same names and namespace.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Regrouping, "Regrouping")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As BasicAdditionRegroupingExercise
        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'Write the hidden items if any
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        Dim value As Integer
        For Each value In HiddenValues
            writer.WriteElementString("value", CStr(value))
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Regrouping, "Regrouping")

        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Appends to NumberSet.Groups and HiddenValues without clearing them first. An unparsable
    ''' value makes Long.Parse or Integer.Parse throw.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        XmlUtilities.ReadProperties(iterator, Regrouping, "Regrouping", "RegroupingProperties")
        MyBase.ReadElement(iterator)

        Dim groupIterator As XPathNodeIterator

        'Exercises
        groupIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        groupIterator.MoveNext()

        groupIterator = groupIterator.Current.SelectChildren(XPathNodeType.Element)

        If groupIterator.Count > 0 Then
            While groupIterator.MoveNext
                Dim numberGroup As New NumberGroup
                Dim valueIterator As XPathNodeIterator = groupIterator.Current.SelectChildren(XPathNodeType.Element)

                While valueIterator.MoveNext
                    Dim number As New Number

                    'Read the generated value
                    valueIterator.Current.MoveToFirstAttribute()
                    ' Depends on attribute order: the first attribute is the generated value and
                    ' the second is the decimal places.
                    number.GeneratedValue = Long.Parse(valueIterator.Current.Value, CultureInfo.InvariantCulture)

                    'Read the decimal places info
                    valueIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(valueIterator.Current.Value, CultureInfo.InvariantCulture)

                    numberGroup.Numbers.Add(number)

                    ' Returns the navigator from the attribute to the number element before the
                    ' next MoveNext.
                    valueIterator.Current.MoveToParent()
                End While

                NumberSet.Groups.Add(numberGroup)
            End While
        End If

        'HiddenValues
        Dim hiddenIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If hiddenIterator.Count > 0 Then
            hiddenIterator.MoveNext()
            hiddenIterator = hiddenIterator.Current.SelectChildren(XPathNodeType.Element)

            If hiddenIterator.Count > 0 Then
                While hiddenIterator.MoveNext
                    HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(hiddenIterator.Current.Value))
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        XmlUtilities.ReadProperties(iterator, Regrouping, "Regrouping", "RegroupingProperties")

        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Returns False, the default, when the item is not an exercise or the edit is not
        ' accepted.
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim ex As BasicAdditionRegroupingExercise = CType(item, BasicAdditionRegroupingExercise)
            If ex.Edit() Then
                ' The answer bank entry at this exercise's index takes the edited solution.
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.NumberGroup.Solution.FormattedValue)
                Return True
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim clonedTest As BasicAdditionRegrouping
        ' MemberwiseClone shares every reference, including m_random. NumberSet and the three
        ' property objects are then replaced with clones.
        clonedTest = CType(MemberwiseClone(), BasicAdditionRegrouping)

        clonedTest.NumberSet = CType(NumberSet.Clone, NumberSet)

        clonedTest.Addend1 = CType(Addend1.Clone, BasicAdditionRegroupingAddend1)
        clonedTest.Addend2 = CType(Addend2.Clone, BasicAdditionRegroupingAddend2)
        clonedTest.Regrouping = CType(Regrouping.Clone, BasicAdditionRegroupingProperties)

        ' The base Clone overload then finishes the copy on this same instance.
        clonedTest = CType(Clone(clonedTest), BasicAdditionRegrouping)

        Return clonedTest
    End Function

#End Region
End Class
