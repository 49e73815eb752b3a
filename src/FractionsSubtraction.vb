''' <summary>
'''  The Fractions Subtraction sheet generator.
''' </summary>
Public Class FractionsSubtraction
    Inherits FractionOperations

#Region " PROPERTIES CODE "

    ''' <summary>
    ''' Builds the property-grid entries for this sheet in a fixed order: the category from
    ''' GetSecondaryProperties, then an Orientation radio-button entry and the WholeNumbers settings
    ''' inside that category, and last GetFinalProperties. A null grid raises ArgumentNullException
    ''' before anything is appended.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim secondaryCat, primaryCatItm As VisualHint.SmartPropertyGrid.PropertyEnumerator

        ' -----------------------------------------------------------------
        ' GET GENERAL PROPERTIES
        ' -----------------------------------------------------------------
        secondaryCat = GetSecondaryProperties(propGrid)

        '    <FirstNumber> - orientation
        primaryCatItm = propGrid.AppendProperty(secondaryCat, Enums.PropertyIdEnumeration.RadioButton, "Orientation", Me, "Orientation", "")
        primaryCatItm.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        primaryCatItm.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Each displayed value of the radio look is one option, so the row height is multiplied by
        ' the option count; three options, for instance, give a row three lines tall.
        primaryCatItm.Property.HeightMultiplier = primaryCatItm.Property.Value.GetDisplayedValues.Length
        primaryCatItm.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        primaryCatItm.Property.Comment = "Sets the exercise orientation."

        ' The whole-number settings go under the same category; GenerateFractions reads them back
        ' as WholeNumbers.RangeLow, RangeHigh and UseWholeNumbers.
        WholeNumbers.GetProperties(propGrid, secondaryCat, "Whole Numbers")

        ' -----------------------------------------------------------------
        '   LAST CATEGORIES
        ' -----------------------------------------------------------------

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " NEW CODE "
    ''' <summary>
    '''  The main constructor for class.
    ''' </summary>
    Public Sub New()
        ' ElementName is the XML element name that WriteElement opens for this sheet.
        ElementName = "FractionsSubtraction"
        Name = "Fractions Subtraction"
        Instructions.Text = My.Resources.InstructionsSubtraction
        HasAnswerBank = True
    End Sub

    Public Overrides Sub GenerateNewData()
        GenerateFractions()
    End Sub

    ''' <summary>
    ''' Fills FractionGroups with NumberOfExercises pairs, each a minuend (Fraction1) and a
    ''' subtrahend (Fraction2). Each pair is redrawn until the subtrahend is smaller, and separately
    ''' until the pair differs from every earlier pair; DuplicateCount counts the exercises for
    ''' which the second search ran out.
    ''' </summary>
    Private Sub GenerateFractions()
        Dim arrayOfNumbers As Integer()
        Dim NewDenominator As Integer
        Dim CurrentDenominator As Integer
        Dim Fraction1 As Fractions.Fraction = Nothing
        Dim Fraction2 As Fractions.Fraction = Nothing
        Dim CurrentFractionGroup As Fractions.FractionGroup
        ' Ticks is a Long; modulo Integer.MaxValue keeps the seed within Integer range so CInt cannot
        ' overflow.
        Dim GeneralRandom As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))
        ' A pool of 200 denominators built from Denominators; the pair loop below picks from it at
        ' the index Math.Utilities.GetRandomCounter200 returns.
        arrayOfNumbers = Math.Utilities.GetRandomIntegerArray(Denominators, 200)
        Dim CurrentNumerator As Integer
        Dim NewNumerator As Integer

        Dim currentWholeNumber As Integer
        Dim shiftingWholeNumber As Integer
        Dim innerCounter As Integer
        Dim FractionWholeNumberLow As Integer = Me.WholeNumbers.RangeLow
        Dim FractionWholeNumberHigh As Integer = Me.WholeNumbers.RangeHigh

        FractionWholeNumberLow = Math.Utilities.CheckMinValue(FractionWholeNumberLow, FractionWholeNumberHigh)
        Me.FractionGroups.Clear()
        Me.DuplicateCount = 0

        For I As Integer = 0 To NumberOfExercises - 1
            CurrentFractionGroup = New Fractions.FractionGroup
            Dim outerCounter As Integer = 0

            ' outerCounter runs 0 through 1000, so up to 1001 pairs are tried before a duplicate
            ' is accepted.
            Do
                CurrentFractionGroup.Fractions.Clear()

                If Me.WholeNumbers.UseWholeNumbers = True Then
                    ' Random.Next excludes its upper bound, so the subtrahend's whole number lies
                    ' in RangeLow to RangeHigh - 1, which leaves room for a larger one.
                    currentWholeNumber = GeneralRandom.Next(FractionWholeNumberLow, FractionWholeNumberHigh)
                    innerCounter = 0

                    Do
                        ' The minuend's whole number is drawn from currentWholeNumber to RangeHigh
                        ' inclusive, so it is never smaller. Two draws are tried for a different
                        ' value, and the pair may still end with equal whole numbers, which the
                        ' branches below handle.
                        shiftingWholeNumber = GeneralRandom.Next(currentWholeNumber, FractionWholeNumberHigh + 1)

                        If shiftingWholeNumber <> currentWholeNumber Then Exit Do

                        innerCounter += 1
                    Loop While innerCounter <= 1

                Else
                    ' Without whole numbers both parts are 0, which sends the pair through the
                    ' equal-whole-number branch below.
                    shiftingWholeNumber = 0
                    currentWholeNumber = 0

                End If

                ' --------------------------------------------------
                '   FIND RANDOM LARGER FRACTION
                ' --------------------------------------------------
                innerCounter = 0

                ' Up to 201 tries for a pair whose subtrahend is smaller than its minuend; if none
                ' succeeds, the last pair built is still used.
                Do
                    CurrentDenominator = arrayOfNumbers(Math.Utilities.GetRandomCounter200)

                    If Me.CommonDenominators = False Then
                        NewDenominator = arrayOfNumbers(Math.Utilities.GetRandomCounter200)
                    Else
                        NewDenominator = CurrentDenominator
                    End If


                    ' The names cross over: NewNumerator and CurrentDenominator form Fraction1
                    ' with shiftingWholeNumber, while CurrentNumerator and NewDenominator form
                    ' Fraction2 with currentWholeNumber.
                    If shiftingWholeNumber = currentWholeNumber Then
                        If Me.CommonDenominators = True Then
                            ' With denominator 2 the only proper numerator is 1, so both
                            ' fractional parts are equal; when the whole numbers are also equal
                            ' the comparison fails and the loop draws again.
                            If NewDenominator = 2 Then
                                NewNumerator = 1
                                CurrentNumerator = 1
                            Else
                                ' With equal whole numbers and one denominator d, the subtrahend
                                ' numerator lies in 1 to d-2 and the minuend numerator above it,
                                ' up to d-1. For d = 5, CurrentNumerator 2 allows NewNumerator 3
                                ' or 4.
                                CurrentNumerator = GeneralRandom.Next(1, NewDenominator - 1)
                                NewNumerator = GeneralRandom.Next(CurrentNumerator + 1, CurrentDenominator)
                            End If

                        Else
                            ' With unlike denominators both numerators are only kept proper (1 to
                            ' denominator-1), and the order is left to the comparison at the end
                            ' of the loop.
                            NewNumerator = GeneralRandom.Next(1, CurrentDenominator)
                            CurrentNumerator = GeneralRandom.Next(1, NewDenominator)
                        End If
                    Else
                        If Me.CommonDenominators = True Then
                            If NewDenominator = 2 Then
                                NewNumerator = 1
                                CurrentNumerator = 1

                            Else
                                ' The minuend has the larger whole number, so its fractional part
                                ' is made the smaller one, forcing a borrow. With d = 5, whole
                                ' numbers 3 and 1, NewNumerator 1 and CurrentNumerator 3, the pair
                                ' is 3 1/5 - 1 3/5.
                                NewNumerator = GeneralRandom.Next(1, NewDenominator - 1)
                                CurrentNumerator = GeneralRandom.Next(NewNumerator + 1, CurrentDenominator)
                            End If

                        Else
                            NewNumerator = GeneralRandom.Next(1, CurrentDenominator)
                            CurrentNumerator = GeneralRandom.Next(1, NewDenominator)
                        End If

                    End If


                    Fraction1 = New Fractions.Fraction(NewNumerator, CurrentDenominator, shiftingWholeNumber)
                    ' When LowestTerms is set, each fraction passes through NormalizeNumerator
                    ' before the comparison, so the order is checked on the fractions as stored.
                    If Me.LowestTerms = True Then Fraction1.NormalizeNumerator()

                    Fraction2 = New Fractions.Fraction(CurrentNumerator, NewDenominator, currentWholeNumber)
                    If Me.LowestTerms = True Then Fraction2.NormalizeNumerator()

                    ' Uses the Fraction < operator; only a strictly smaller subtrahend ends the
                    ' search early.
                    If Fraction2 < Fraction1 Then
                        Exit Do
                    End If

                    innerCounter += 1

                Loop While innerCounter <= 200

                CurrentFractionGroup.Fractions.Add(Fraction1)
                CurrentFractionGroup.Fractions.Add(Fraction2)

                ' Only groups 0 to I-1 are compared, and at this point those are exactly the
                ' groups already generated.
                If CheckForDuplicates(I, CurrentFractionGroup) = False Then
                    Exit Do
                Else    'If duplicate is found, then enter this block
                    ' Only the last failed retry counts, so DuplicateCount rises by at most one
                    ' per exercise, and the duplicate group is still added below.
                    If outerCounter = 1000 Then Me.DuplicateCount += 1
                End If
                outerCounter += 1

            Loop While outerCounter <= 1000

            Me.FractionGroups.Add(CurrentFractionGroup)
        Next

        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True


    End Sub

    ''' <summary>
    ''' Returns True when an earlier group holds equal first and second fractions in the same order,
    ''' so a swapped pair is not a duplicate. And evaluates both comparisons. When nothing matches,
    ''' including when groupIndex is 0, the function falls through to its default False.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As Fractions.FractionGroup) As Boolean
        For I As Integer = 0 To groupIndex - 1
            If Me.FractionGroups.Item(I).Fractions.Item(0) = currentGroup.Fractions.Item(0) And _
            Me.FractionGroups.Item(I).Fractions.Item(1) = currentGroup.Fractions.Item(1) Then
                Return True
            End If
        Next
    End Function


    ''' <summary>
    '''  Create the exercises for this sheet.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim exer As FractionsSubtractionExercise
        Me.Items.Clear()

        ' Creates one exercise per stored group, with ExerciseIndex equal to its position;
        ' EditItem relies on that index to update the matching answer-bank entry.
        For I As Integer = 0 To Me.FractionGroups.Count - 1
            exer = New FractionsSubtractionExercise(Me.FractionGroups.Item(I))
            exer.CalculateSolution()

            exer.ExerciseIndex = I
            Me.Items.Add(exer)
        Next

    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        ' Writes in this order: General properties, WholeNumbers properties, base-class content,
        ' then an Exercises element holding each item's XML. The two WriteEndElement calls close
        ' Exercises and then this sheet's element, which is the layout ReadElement walks.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        Properties.XmlUtilities.WriteProperties(writer, WholeNumbers, "WholeNumbers")
        writer = MyBase.WriteElement(writer)

        Dim exer As FractionsSubtractionExercise
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exer In Me.Items
            writer = exer.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' An ArgumentNullException for a null writer is not an InvalidOperationException, so it
        ' still escapes. An InvalidOperationException raised while writing is swallowed, and the
        ' writer is returned in whatever state it reached.
        Try
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            Properties.XmlUtilities.WriteProperties(writer, WholeNumbers, "WholeNumbers")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer
        Catch ex As InvalidOperationException
        End Try
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A null iterator is ignored, whereas the write methods throw on a null writer.
        If iterator Is Nothing Then Return
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        Properties.XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")
        MyBase.ReadElement(iterator)

        Dim fraction As Fractions.Fraction
        Dim fractionGrp As Fractions.FractionGroup
        ' True lets the current node itself match; only the first Exercises element found is used.
        Dim iterExercices As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

        iterExercices.MoveNext()
        iterExercices = iterExercices.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' Each child element of Exercises becomes one FractionGroup, appended to FractionGroups
        ' without clearing what the list already holds.
        If iterExercices.Count > 0 Then
            Do While iterExercices.MoveNext
                fractionGrp = New Fractions.FractionGroup
                Dim iterChildFracts As System.Xml.XPath.XPathNodeIterator = iterExercices.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                Do While iterChildFracts.MoveNext
                    Dim WholeNumber As Integer
                    Dim Numerator As Integer
                    Dim Denominator As Integer
                    ' Attributes are read by position, not by name: first the whole number, then
                    ' the numerator, then the denominator. Stored XML with its attributes in
                    ' another order would silently swap the values.
                    iterChildFracts.Current.MoveToFirstAttribute()
                    WholeNumber = Math.Utilities.IntegerStringToInvariantInteger(iterChildFracts.Current.Value)
                    iterChildFracts.Current.MoveToNextAttribute()
                    Numerator = Math.Utilities.IntegerStringToInvariantInteger(iterChildFracts.Current.Value)
                    iterChildFracts.Current.MoveToNextAttribute()
                    Denominator = Math.Utilities.IntegerStringToInvariantInteger(iterChildFracts.Current.Value)
                    fraction = New Fractions.Fraction(Numerator, Denominator, WholeNumber)
                    fractionGrp.Fractions.Add(fraction)
                    ' Moves the navigator from the last attribute back to its element, so the next
                    ' MoveNext continues among the sibling fraction elements.
                    iterChildFracts.Current.MoveToParent()
                Loop

                Me.FractionGroups.Add(fractionGrp)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Options hold settings only; no exercises are read here.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        Properties.XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns False for Nothing, for items that are not exercises, and when the editor dialog is
    ''' not confirmed. DirectCast throws if an exercise item is of another class.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then _
         Return False

        If item.ItemType <> Enums.ItemTypeEnumeration.Exercise Then _
          Return False

        Dim ex As FractionsSubtractionExercise = DirectCast(item, FractionsSubtractionExercise)

        If ex.Edit() = True Then
            ' Replaces the answer-bank entry at the exercise's index with the recalculated
            ' solution text.
            Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.Solution.ToString)
            Return True
        End If

    End Function


#End Region

#Region " CLONE CODE "
    ''' <summary>
    '''  Clones the current object.
    ''' </summary>
    ''' <returns>A deep copy of the object.</returns>
    Public Overrides Function Clone() As Object

        Dim clonedObject As FractionsSubtraction

        ' MemberwiseClone gives a shallow copy, which is then passed to the Clone overload that
        ' takes an object; that overload's result is what is returned.
        clonedObject = DirectCast(Me.MemberwiseClone, FractionsSubtraction)
        clonedObject = DirectCast(Clone(clonedObject), FractionsSubtraction)

        Return clonedObject
    End Function

#End Region
End Class
