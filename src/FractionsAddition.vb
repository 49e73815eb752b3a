' Generates, saves, reloads and edits a set of fraction addition exercises, each a group of two
' fractions. GenerateNewData fills FractionGroups with random pairs drawn from the configured
' denominators and whole-number range, retrying while a pair repeats an earlier one;
' CreateExercises then turns each group into an exercise with its solution. WriteElement and
' ReadElement persist the settings and the groups in matching order, while WriteOptions and
' ReadOptions persist the settings alone. EditItem pushes a single exercise's edit back into the
' answer bank.
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties

Public Class FractionsAddition
    Inherits FractionOperations

#Region "Public Overrides Methods"
    ''' <summary>
    ''' The secondary properties come first and return the parent under which the orientation radio
    ''' buttons and whole-number settings are added; the final properties are appended last. The
    ''' radio row's height multiplier equals its count of displayed values, giving each option its
    ''' own line.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        Dim wholeNumbersProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim orientationProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing


        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If


        wholeNumbersProperty = Me.GetSecondaryProperties(propGrid)
        orientationProperty = propGrid.AppendProperty(wholeNumbersProperty, PropertyIdEnumeration.RadioButton, "Orientation", Me, "Orientation", "")
        orientationProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        orientationProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        orientationProperty.Property.HeightMultiplier = orientationProperty.Property.Value.GetDisplayedValues.Length
        orientationProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        orientationProperty.Property.Comment = "Sets the exercise orientation."

        Me.WholeNumbers.GetProperties(propGrid, wholeNumbersProperty, "Whole Numbers")

        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        Me.ElementName = "FractionsAddition"
        Me.Name = "Fractions Addition"
        Me.Instructions.Text = My.Resources.InstructionsAddition
        HasAnswerBank = True
    End Sub

    Public Overrides Sub GenerateNewData()
        Me.GenerateFractions()
    End Sub


    Private Sub GenerateFractions()
        Dim denominators() As Integer
        Dim denominator1 As Integer
        Dim denominator2 As Integer
        Dim numerator1 As Integer
        Dim numerator2 As Integer
        Dim wholeNumber1 As Integer
        Dim wholeNumber2 As Integer
        Dim fraction1 As Fraction
        Dim fraction2 As Fraction
        Dim fractionGroup As FractionGroup


        Dim generator As Random

        ' The seed is the clock's ticks reduced below Integer.MaxValue so CInt cannot overflow;
        ' equal tick values give the same sequence.
        generator = New Random(CInt(System.DateTime.Now.Ticks Mod Integer.MaxValue))
        denominators = GetRandomIntegerArray(Me.Denominators, 200)

        Dim lowRange As Integer
        Dim highRange As Integer
        lowRange = Me.WholeNumbers.RangeLow
        highRange = Me.WholeNumbers.RangeHigh

        lowRange = CheckMinValue(lowRange, highRange)

        ' Clearing matters because CheckForDuplicates compares by index only against groups added
        ' earlier in this run.
        Me.FractionGroups.Clear()
        Me.DuplicateCount = 0

        For counter1 As Integer = 0 To Me.NumberOfExercises - 1
            fractionGroup = New FractionGroup
            Dim duplicateAttempts As Integer = 0
            ' Each try rebuilds both fractions. A duplicate raises duplicateAttempts; the 1001st
            ' duplicate in a row (attempts = 1000) raises DuplicateCount, takes attempts to 1001
            ' and ends the loop, so that repeated group is kept instead of retrying forever.
            Do
                fractionGroup.Fractions.Clear()
                If Me.WholeNumbers.UseWholeNumbers Then
                    wholeNumber1 = generator.Next(lowRange, highRange + 1)
                    wholeNumber2 = generator.Next(lowRange, highRange + 1)
                Else
                    wholeNumber1 = 0
                    wholeNumber2 = 0
                End If
                denominator1 = denominators(GetRandomCounter200())
                If Me.CommonDenominators = False Then
                    denominator2 = denominators(GetRandomCounter200())
                Else
                    ' With common denominators the second fraction reuses the first denominator,
                    ' as in 3/8 + 5/8.
                    denominator2 = denominator1
                End If
                ' Random.Next excludes the upper bound, so the numerator runs from 1 to
                ' denominator - 1; with denominator 7 it is 1 to 6. With denominator 1 both bounds
                ' are equal and Next returns 1.
                numerator1 = generator.Next(1, denominator1)
                numerator2 = generator.Next(1, denominator2)
                fraction1 = New Fraction(numerator1, denominator1, wholeNumber1)
                ' Reduction happens before the duplicate check, so reduced forms are what get
                ' compared.
                If Me.LowestTerms = True Then
                    fraction1.NormalizeNumerator()
                End If
                fraction2 = New Fraction(numerator2, denominator2, wholeNumber2)
                If Me.LowestTerms = True Then
                    fraction2.NormalizeNumerator()
                End If
                fractionGroup.Fractions.Add(fraction1)
                fractionGroup.Fractions.Add(fraction2)

                If CheckForDuplicates(counter1, fractionGroup) Then
                    If duplicateAttempts = 1000 Then
                        Me.DuplicateCount += 1
                    End If
                    duplicateAttempts += 1
                Else
                    Exit Do
                End If
            Loop Until duplicateAttempts > 1000

            Me.FractionGroups.Add(fractionGroup)

        Next

        ' Set only when at least one kept group repeats an earlier one.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Compares first with first and second with second using Fraction's = operator, so the same
    ''' pair in swapped order does not count as a duplicate. Leaving the loop returns the default
    ''' False, which also covers groupIndex 0.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean
        For counter As Integer = 0 To groupIndex - 1
            If (Me.FractionGroups(counter).Fractions(0) = currentGroup.Fractions(0) And Me.FractionGroups(counter).Fractions(1) = currentGroup.Fractions(1)) Then
                Return True
            End If
        Next

    End Function

    ''' <summary>
    ''' Each exercise gets its solution and its position as ExerciseIndex, which EditItem uses to
    ''' find its answer-bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Dim newExercise As FractionsAdditionExercise
        Me.Items.Clear()

        For counter1 As Integer = 0 To Me.FractionGroups.Count - 1

            newExercise = New FractionsAdditionExercise(Me.FractionGroups(counter1))
            newExercise.CalculateSolution()
            newExercise.ExerciseIndex = counter1
            Me.Items.Add(newExercise)

        Next
    End Sub

    ''' <summary>
    ''' The order here (general properties, whole-number properties, base data, then Exercises with
    ''' one child per exercise) is the layout ReadElement reads back.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As FractionsAdditionExercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()  ' elementname

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If


        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")

        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()


        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            Dim newExerciseIterator As Xml.XPath.XPathNodeIterator
            Dim newFraction As Fraction
            Dim newGroup As FractionGroup
            Dim newFractionIterator As System.Xml.XPath.XPathNodeIterator
            Dim newWholeNumber As Integer
            Dim newNumerator As Integer
            Dim newDenominator As Integer

            XmlUtilities.ReadProperties(iterator, Me, "General")
            XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")

            MyBase.ReadElement(iterator)

            ' Each element child of Exercises becomes one group, and each of its element children
            ' one fraction.
            newExerciseIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            newExerciseIterator.MoveNext()

            newExerciseIterator = newExerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            If newExerciseIterator.Count > 0 Then

                Do While newExerciseIterator.MoveNext()

                    newGroup = New FractionGroup

                    newFractionIterator = newExerciseIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                    Do While newFractionIterator.MoveNext()
                        ' Attributes are read by position, not name: whole number, then numerator,
                        ' then denominator. MoveToParent brings the navigator back from the
                        ' attribute to the element so the iterator can step to the next sibling.
                        newFractionIterator.Current.MoveToFirstAttribute()
                        newWholeNumber = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
                        newFractionIterator.Current.MoveToNextAttribute()
                        newNumerator = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
                        newFractionIterator.Current.MoveToNextAttribute()
                        newDenominator = IntegerStringToInvariantInteger(newFractionIterator.Current.Value)
                        newFraction = New Fraction(newNumerator, newDenominator, newWholeNumber)

                        newGroup.Fractions.Add(newFraction)

                        newFractionIterator.Current.MoveToParent()
                    Loop

                    ' Groups are appended to whatever FractionGroups already holds.
                    Me.FractionGroups.Add(newGroup)
                Loop
            End If

        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")


            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' After a confirmed edit the answer-bank entry at the exercise's index gets its new solution
    ''' text. Nothing, a non-exercise item or a cancelled edit returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim exercise As FractionsAdditionExercise
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                exercise = CType(item, FractionsAdditionExercise)
                If exercise.Edit() Then
                    Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString())
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes a shallow copy, hands it to the inherited Clone overload and returns that result.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim _clone As FractionsAddition
        _clone = CType(Me.MemberwiseClone(), FractionsAddition)

        _clone = CType(Me.Clone(_clone), FractionsAddition)

        Return _clone
    End Function

#End Region

End Class
