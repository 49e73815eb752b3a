' Builds, saves and reloads a set of fraction-division exercises. FractionGroups is the shared
' state: GenerateNewData fills it with random pairs of fractions, retrying to avoid repeated
' pairs, and ReadElement appends pairs read from XML. CreateExercises must run afterwards to turn
' each group into a FractionsDivisionExercise with a computed solution in Items. WriteElement and
' WriteOptions save the General and WholeNumbers settings, WriteElement also nesting each
' exercise's XML, and the Read methods take them back in the same order.
Imports System.Math
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Fractions

Public Class FractionsDivision
    Inherits FractionOperations

    ''' <summary>
    ''' Appends the secondary properties, nests the whole-number settings under them as a
    ''' subcategory, then adds the base class's final properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim properties As PropertyEnumerator = Nothing


        properties = Me.GetSecondaryProperties(propGrid)
        Me.WholeNumbers.GetProperties(propGrid, properties, "Whole Numbers")

        MyBase.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()
        Me.ElementName = "FractionsDivision"
        Me.Name = "Fractions Division"
        Me.Instructions.Text = My.Resources.InstructionsDivision
        Me.HasAnswerBank = True
        Me.Orientation = Enums.OrientationEnumeration.Horizontal
    End Sub

    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub

    Private Sub GenerateFractions()
        ' Ticks Mod Integer.MaxValue keeps the seed within Integer range so CInt cannot overflow.
        Dim randomNumber As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))
        Dim denominatorArray() As Integer = MathResourceStudio.Math.Utilities.GetRandomIntegerArray(Me.Denominators, 200)
        Dim denominator1, denominator2 As Integer
        Dim fraction1, fraction2 As Fraction
        Dim fractionGroup As FractionGroup
        Dim wholeNumber1, wholeNumber2 As Integer

        'The randomizers.
        Dim randomizer1, randomizer2, rangeHigh, rangeLow As Integer
        rangeLow = Me.WholeNumbers.RangeLow
        rangeHigh = Me.WholeNumbers.RangeHigh

        ' Random.Next throws when its lower bound exceeds its upper one, so rangeLow is passed
        ' through CheckMinValue against rangeHigh before any draw.
        rangeLow = MathResourceStudio.Math.Utilities.CheckMinValue(rangeLow, rangeHigh)

        Me.FractionGroups.Clear()
        Me.DuplicateCount = 0

        ' Each exercise gets up to 1001 attempts; if every attempt repeats an earlier pair,
        ' DuplicateCount grows by one and the last repeated pair is kept anyway, so
        ' NumberOfExercises groups are always added.
        For i As Integer = 0 To Me.NumberOfExercises - 1

            fractionGroup = New FractionGroup

            For j As Integer = 0 To 1000
                fractionGroup.Fractions.Clear()
                If Me.WholeNumbers.UseWholeNumbers Then
                    ' The upper bound of Next is exclusive, so rangeHigh + 1 makes it inclusive: a
                    ' range of 1 to 9 yields 1 through 9.
                    wholeNumber1 = randomNumber.Next(rangeLow, rangeHigh + 1)
                    wholeNumber2 = randomNumber.Next(rangeLow, rangeHigh + 1)
                Else
                    wholeNumber1 = 0
                    wholeNumber2 = 0
                End If

                denominator1 = denominatorArray(MathResourceStudio.Math.Utilities.GetRandomCounter200)

                'Check for common denominators
                If Not Me.CommonDenominators Then
                    denominator2 = denominatorArray(MathResourceStudio.Math.Utilities.GetRandomCounter200)
                Else
                    denominator2 = denominator1
                End If

                ' Numerators are drawn below the denominator, so a denominator of 4 gives 1, 2 or
                ' 3.
                randomizer1 = randomNumber.Next(1, denominator1)
                randomizer2 = randomNumber.Next(1, denominator2)

                fraction1 = New Fraction(randomizer1, denominator1, wholeNumber1)
                If Me.LowestTerms Then
                    fraction1.NormalizeNumerator()
                End If
                fraction2 = New Fraction(randomizer2, denominator2, wholeNumber2)
                If Me.LowestTerms Then
                    fraction2.NormalizeNumerator()
                End If

                fractionGroup.Fractions.Add(fraction1)
                fractionGroup.Fractions.Add(fraction2)

                'Check for duplicates
                If Me.CheckForDuplicates(i, fractionGroup) Then
                    If j = 1000 Then
                        Me.DuplicateCount += 1
                    End If
                Else
                    Exit For
                End If

            Next
            Me.FractionGroups.Add(fractionGroup)

        Next

        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' A match needs both operands equal in the same order under Fraction's = operator, so a
    ''' swapped pair is not a repeat. With groupIndex 0 the loop is empty, and falling off the end
    ''' returns False.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean
        For i As Integer = 0 To groupIndex - 1
            If Me.FractionGroups.Item(i).Fractions.Item(0) = currentGroup.Fractions.Item(0) And _
                Me.FractionGroups.Item(i).Fractions.Item(1) = currentGroup.Fractions.Item(1) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Rebuilds Items from FractionGroups; ExerciseIndex records each exercise's position, which
    ''' EditItem uses to find its answer-bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim fractionExcercise As FractionsDivisionExercise

        Me.Items.Clear()

        For i As Integer = 0 To Me.FractionGroups.Count - 1
            fractionExcercise = New FractionsDivisionExercise(Me.FractionGroups.Item(i))
            fractionExcercise.CalculateSolution()
            fractionExcercise.ExerciseIndex = i
            Me.Items.Add(fractionExcercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName holding the General and WholeNumbers settings, the
    ''' base class's content, then an Exercises element with each exercise's XML; the two
    ''' WriteEndElement calls close Exercises and then the outer element.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        Dim exercise As FractionsDivisionExercise

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings first. Each child element of the first Exercises descendant becomes a
    ''' FractionGroup and each of its children one fraction; a null iterator returns at once.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        Properties.XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")
        MyBase.ReadElement(iterator)
        Dim iterator1 As XPathNodeIterator
        Dim iterator2 As XPathNodeIterator
        Dim iterator3 As XPathNodeIterator
        Dim denominator As Integer
        Dim fraction As Fraction
        Dim fractionGroup As FractionGroup

        iterator1 = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator2.Count > 0 Then
            While iterator2.MoveNext
                fractionGroup = New FractionGroup

                iterator3 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                While iterator3.MoveNext
                    iterator3.Current.MoveToFirstAttribute()
                    ' Attribute order carries meaning: first is the whole number, second the
                    ' numerator, third the denominator, so values 1, 3 and 4 become New
                    ' Fraction(3, 4, 1).
                    Dim randomizer1 As Integer = Math.Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)
                    iterator3.Current.MoveToNextAttribute()
                    Dim randomizer2 As Integer = Math.Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)
                    iterator3.Current.MoveToNextAttribute()
                    denominator = Math.Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)
                    fraction = New Fraction(randomizer2, denominator, randomizer1)
                    fractionGroup.Fractions.Add(fraction)
                    iterator3.Current.MoveToParent()
                End While
                Me.FractionGroups.Add(fractionGroup)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        Properties.XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Only exercise items are edited; after a successful edit the answer-bank entry at the
    ''' exercise's index is replaced with the new solution text. Any other path returns False by
    ''' default.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As MathResourceStudio.Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim Exercise As FractionsDivisionExercise = CType(item, FractionsDivisionExercise)
                If Exercise.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(Exercise.ExerciseIndex, Exercise.Solution.ToString)
                    Return True
                End If
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim c As FractionsDivision = CType(Me.MemberwiseClone, FractionsDivision)
        c = CType(MyBase.Clone(c), FractionsDivision)

        Return c
    End Function
End Class
