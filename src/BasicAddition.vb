' Generates, stores and edits worksheets of two-number addition exercises. GenerateNewData builds
' one NumberGroup of two Numbers per exercise, then fills them with random values drawn from the
' two addend settings, optionally constrained so each sum lies between the LimitSums bounds.
' CreateExercises wraps each group in an exercise and computes its solution. The addend and limit
' settings are shown in a property grid, written to and read from XML alongside the exercises and
' hidden values, and copied on Clone. EditItem keeps the answer bank in step after a single
' exercise is edited by hand.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

Public Class BasicAddition
    Inherits BasicOperations

#Region " Properties "

    ''' <summary>
    ''' Each instance starts with its own addend and limit settings objects; Clone replaces them
    ''' with copies so a cloned worksheet does not share them with its source.
    ''' </summary>
    Private _addend1 As BasicAdditionAddend1 = New BasicAdditionAddend1
    Private _addend2 As BasicAdditionAddend2 = New BasicAdditionAddend2
    Private _limitSums As BasicAdditionLimitSums = New BasicAdditionLimitSums

    Public Property Addend1() As BasicAdditionAddend1
        Get
            Return _addend1
        End Get
        Set(ByVal value As BasicAdditionAddend1)
            _addend1 = value
        End Set
    End Property

    Public Property Addend2() As BasicAdditionAddend2
        Get
            Return _addend2
        End Get
        Set(ByVal value As BasicAdditionAddend2)
            _addend2 = value
        End Set
    End Property

    Public Property LimitSums() As BasicAdditionLimitSums
        Get
            Return _limitSums
        End Get
        Set(ByVal value As BasicAdditionLimitSums)
            _limitSums = value
        End Set
    End Property

#End Region

#Region " GetProperties "

    ''' <summary>
    ''' Builds the grid in a fixed order. The inherited secondary properties come first and return
    ''' the category that the Addend 1, Addend 2 and Limit Sums subcategories are appended under,
    ''' and the inherited final properties are added last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim specialCategoryEnumerator As PropertyEnumerator = Nothing

        'Get the secondary properties
        specialCategoryEnumerator = GetSecondaryProperties(propGrid)

        'Add subcategory and properties 
        Addend1.GetProperties(propGrid, specialCategoryEnumerator, "Addend 1")
        Addend2.GetProperties(propGrid, specialCategoryEnumerator, "Addend 2")
        LimitSums.GetProperties(propGrid, specialCategoryEnumerator, "Limit Sums")

        'Get the final properties
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor and Shared "

    ''' <summary>
    ''' ElementName becomes the XML element written by WriteElement, and HasAnswerBank marks this
    ''' worksheet as one whose answer bank EditItem updates.
    ''' </summary>
    Public Sub New()
        ElementName = "BasicAddition"
        Name = "Basic Addition"
        Instructions.Text = My.Resources.InstructionsAddition
        HasAnswerBank = True
    End Sub

#End Region

#Region " GenerateNewData "

    ''' <summary>
    ''' Rebuilds the groups from scratch, with one NumberGroup holding exactly two Numbers per
    ''' exercise, so a NumberOfExercises of zero leaves the set empty. GenerateNumberPairs reads
    ''' Numbers(0) and Numbers(1) of every group, so the groups must exist in this shape before it
    ''' runs.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Re-initialize the groups
        NumberSet.Groups.Clear()

        Dim number1 As Number
        Dim number2 As Number
        Dim group As NumberGroup

        'Create set of exercise groups
        For index As Integer = 0 To NumberOfExercises - 1
            group = New NumberGroup
            number1 = New Number
            group.Numbers.Add(number1)
            number2 = New Number
            group.Numbers.Add(number2)
            NumberSet.Groups.Add(group)
        Next

        'Enumerate numbers and generate random numbers
        GenerateNumberPairs()
    End Sub

    ''' <summary>
    ''' Assigns random values to every pair already in NumberSet. Without sum limits, each addend is
    ''' drawn from its own range. With limits, each range is capped at the maximum sum and up to 101
    ''' draws are tried for an in-range sum, falling back to splitting a random total. Each pair is
    ''' redrawn up to 1001 times while it duplicates an earlier group.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        'Special case variables
        Dim range1Low As Long = Addend1.RangeLow
        Dim range2Low As Long = Addend2.RangeLow
        Dim range1High As Long = Addend1.RangeHigh
        Dim range2High As Long = Addend2.RangeHigh
        Dim dist1 As DistributionEnumeration = Addend1.Distribution
        Dim dist2 As DistributionEnumeration = Addend2.Distribution
        Dim sumMin As Integer = LimitSums.MinimumSum
        Dim sumMax As Integer = LimitSums.MaximumSum
        Dim rand As Random
        Dim ranges1 As MyCollections.TCollection(Of DigitRange)
        Dim ranges2 As MyCollections.TCollection(Of DigitRange)
        Dim number1 As Number
        Dim number2 As Number
        Dim randPair As Integer
        Dim tryCountNumber As Integer
        Dim numberPair As NumberGroup
        Dim groupIndex As Integer
        Dim tryCountPair As Integer
        Dim success As Boolean
        Dim range1Cap As Long
        Dim range2Cap As Long
        Dim range1LowCap As Long
        Dim range2LowCap As Long
        ' For bounds are inclusive, so the pair loop below makes 101 draws (0 To 100) and the
        ' duplicate loop 1001 draws (0 To 1000).
        Dim tryCountLimit As Integer = 100
        Dim tryCountNumberLimit As Integer = 1000
        rand = New Random
        ' Reset on every run so the warning flag at the end reflects only this generation.
        DuplicateCount = 0

        'check for valid range settings
        range1Low = NumberSet.CheckMinValue(range1Low, range1High)
        range2Low = NumberSet.CheckMinValue(range2Low, range2High)
        sumMin = NumberSet.CheckMinValue(sumMin, sumMax)

        'Create the digit ranges
        ranges1 = Utilities.SetRanges(range1Low, range1High)
        ranges2 = Utilities.SetRanges(range2Low, range2High)

        'Enumerate groups
        For Each numberPair In NumberSet.Groups

            'Get a Number pair
            number1 = numberPair.Numbers(0)
            number2 = numberPair.Numbers(1)

            'Check for duplicate numbers
            For tryCountNumber = 0 To tryCountNumberLimit
                If LimitSums.Limit = False Then
                    'Get a random value for each number in the pair
                    number1.GeneratedValue = Utilities.GetRandomLong(range1Low, range1High, dist1, ranges1)
                    number2.GeneratedValue = Utilities.GetRandomLong(range2Low, range2High, dist2, ranges2)

                Else

                    'Create the cap for the initial random number
                    range1Cap = GetLimitedRangeValue(CInt(range1High), sumMax)
                    range1LowCap = GetLimitedRangeValue(CInt(range1Low), sumMax)
                    range2Cap = GetLimitedRangeValue(CInt(range2High), sumMax)
                    range2LowCap = GetLimitedRangeValue(CInt(range2Low), sumMax)

                    'Try to generate a set that falls within the capped range
                    success = False
                    For tryCountPair = 0 To tryCountLimit

                        'Get a random value for each number in the pair
                        number1.GeneratedValue = Utilities.GetRandomLong(range1LowCap, range1Cap, dist1, ranges1)
                        number2.GeneratedValue = Utilities.GetRandomLong(range2LowCap, range2Cap, dist2, ranges2)

                        'If the summation falls in the accepted range return it
                        If number1.GeneratedValue + number2.GeneratedValue <= sumMax And number1.GeneratedValue + number2.GeneratedValue >= sumMin Then
                            success = True
                            Exit For
                        End If
                    Next

                    'if initial set of numbers don;t work then create a number set.
                    If success = False Then
                        'get random number that can be split into set
                        randPair = rand.Next(sumMin, sumMax + 1)

                        'split the pair and randomize the addend order
                        number1.GeneratedValue = rand.Next(randPair + 1)
                        number2.GeneratedValue = randPair - number1.GeneratedValue
                    End If
                End If

                'Test for duplicate 
                If NumberSet.CheckForDuplicates(groupIndex, numberPair) = False Then
                    'It is not a duplicate, lets go to the next exercise
                    Exit For
                Else
                    ' Counted only on the final attempt, so a group adds at most one to
                    ' DuplicateCount and keeps its last, still duplicated values.
                    If tryCountNumber = tryCountNumberLimit Then
                        'We cant find a unique number: maybe there wasnt enough numbers to be unique
                        DuplicateCount += 1
                    End If
                End If
            Next
            ' groupIndex follows the position of the current group for the duplicate check and
            ' rises once per group, whether or not the group ended unique.
            groupIndex += 1
        Next

        'Set Warning flags
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Clamps a bound to the maximum sum by returning limitedValue when currentValue exceeds it,
    ''' and currentValue otherwise. Example: (25, 18) returns 18 and (9, 18) returns 9.
    ''' </summary>
    Private Shared Function GetLimitedRangeValue(ByVal currentValue As Integer, ByVal limitedValue As Integer) As Integer
        'Caps the value that will be used to generate random numbers. 
        'The idea behind this is that if a number pair falls outside the accepted range
        'generate a pairs using a lower bound which should fall within the sum parameters

        If currentValue > limitedValue Then
            Return limitedValue
        Else
            Return currentValue
        End If
    End Function

#End Region

#Region " CreateExercises "

    ''' <summary>
    ''' Replaces Items with one exercise per group, in NumberSet order, and computes each solution
    ''' up front. ExerciseIndex records the position that EditItem later uses to update the matching
    ''' answer-bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        'Clear out the existing collection of exercise objects, will create new ones
        Items.Clear()
        Dim exercise As BasicAdditionExercise

        'Enumerate groups and load the exercises into the item collection
        For index As Integer = 0 To NumberSet.Groups.Count - 1
            exercise = New BasicAdditionExercise(NumberSet.Groups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next

    End Sub

#End Region

#Region " Write "

    ''' <summary>
    ''' Writes one element named by ElementName holding, in order, the General, Addend1, Addend2 and
    ''' LimitSums settings, the base class content, an Exercises element with each exercise's own
    ''' XML, and a HiddenValues element with one value child per hidden integer. The section names
    ''' must match those ReadElement asks for.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Addend 1
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        'Addend 2
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        'LimitSums
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")

        writer = MyBase.WriteElement(writer)

        'Exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim exercise As BasicAdditionExercise
        For Each item As Item In Items
            ' Every item is cast to BasicAdditionExercise, and CType throws InvalidCastException
            ' for an item of any other type.
            exercise = CType(item, BasicAdditionExercise)
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'HiddenNumber
        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each number As Integer In HiddenValues
            writer.WriteElementString("value", CStr(number))
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings, under an Options element, in the same order as WriteElement but
    ''' without exercises or hidden values; ReadOptions reads the same sections back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Addend 1
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        'Addend 2
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        'LimitSums
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")

        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer

    End Function

#End Region

#Region " Read "

    ''' <summary>
    ''' Restores the settings, the base content, the exercise groups and the hidden values from the
    ''' element under iterator. Groups are appended to NumberSet.Groups as they are read, and a
    ''' Nothing iterator leaves everything unchanged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim childiterator As XPathNodeIterator
        Dim descendantIterator As XPathNodeIterator

        'Check for null iterator
        If iterator Is Nothing Then Exit Sub

        'General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        'Addend 1
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        'Addend 2
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        'LimitSums
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums", "LimitSumsProperties")

        MyBase.ReadElement(iterator)

        'Load exercises
        descendantIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        descendantIterator.MoveNext()
        descendantIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)

        If descendantIterator.Count > 0 Then

            Do While descendantIterator.MoveNext
                Dim group As NumberGroup = New NumberGroup
                Dim number As Number

                childiterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While childiterator.MoveNext
                    number = New Number
                    ' Each number element is read by position: its first attribute holds
                    ' GeneratedValue and the next holds DecimalPlaces, both parsed with invariant
                    ' culture, so attributes in another order would be misread. MoveToParent
                    ' returns the navigator from the attribute to the element before the next
                    ' child is read.
                    childiterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(childiterator.Current.Value, CultureInfo.InvariantCulture)
                    childiterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(childiterator.Current.Value, CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                    childiterator.Current.MoveToParent()
                Loop
                NumberSet.Groups.Add(group)
            Loop
        End If

        'Hidden values
        descendantIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If descendantIterator.Count > 0 Then
            descendantIterator.MoveNext()
            descendantIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
            If descendantIterator.Count > 0 Then
                Do While descendantIterator.MoveNext

                    HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(descendantIterator.Current.Value))

                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions by reading the same four sections and then the base options; a Nothing
    ''' iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        'Check for null iterator
        If iterator Is Nothing Then Exit Sub

        'General properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        'Addend 1
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
        'Addend 2
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")
        'LimitSums
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums", "LimitSumsProperties")

        MyBase.ReadOptions(iterator)

    End Sub

#End Region

#Region " EditItem "

    ''' <summary>
    ''' Returns True only when the item is an exercise and its dialog is confirmed. Nothing,
    ''' non-exercise items and a cancelled dialog fall through to the Boolean default of False. On
    ''' success, the answer-bank entry at the exercise's index is replaced with the recalculated
    ''' solution's formatted value.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        Dim exercise As BasicAdditionExercise

        If item Is Nothing Then Exit Function
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Exit Function

        exercise = CType(item, BasicAdditionExercise)
        If exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If
    End Function

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone shares reference fields with the source, so NumberSet and the three settings
    ''' objects are replaced with their own clones. The copy is then passed to the inherited Clone
    ''' overload, and that overload's result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myBasicAddition As BasicAddition

        myBasicAddition = CType(MyBase.MemberwiseClone(), BasicAddition)
        myBasicAddition.NumberSet = CType(NumberSet.Clone(), NumberSet)
        myBasicAddition.Addend1 = CType(Addend1.Clone(), BasicAdditionAddend1)
        myBasicAddition.Addend2 = CType(Addend2.Clone(), BasicAdditionAddend2)
        myBasicAddition.LimitSums = CType(LimitSums.Clone(), BasicAdditionLimitSums)

        myBasicAddition = CType(Me.Clone(myBasicAddition), BasicAddition)

        Return myBasicAddition

    End Function

#End Region

End Class
