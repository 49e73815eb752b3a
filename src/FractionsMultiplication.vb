' Produces a set of fraction multiplication exercises and stores it as XML. GenerateNewData fills
' FractionGroups with random pairs of fractions, retrying to avoid repeated pairs. CreateExercises
' then turns each group into an exercise with a calculated solution. WriteElement and ReadElement
' store and restore the settings plus exercise data, WriteOptions and ReadOptions handle only
' settings, and EditItem changes one exercise and updates its answer-bank entry.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Items
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Represents fraction multiplication.
''' </summary>
Public Class FractionsMultiplication
    Inherits FractionOperations

#Region "Public Overriden Methods"
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing

        ' The whole-number settings go under the subcategory returned by GetSecondaryProperties,
        ' before the final section is appended.
        propEnum = Me.GetSecondaryProperties(propGrid)
        WholeNumbers.GetProperties(propGrid, propEnum, "Whole Numbers")
        Me.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructor"
    Public Sub New()

        Me.ElementName = "FractionsMultiplication"
        Me.Name = "Fractions Multiplication"
        Me.Instructions.Text = My.Resources.InstructionsMultiplication
        Me.HasAnswerBank = True
        Me.Orientation = OrientationEnumeration.Horizontal

    End Sub
#End Region

#Region "Private Methods"
    Public Overrides Sub GenerateNewData()

        Me.GenerateFractions()

    End Sub

    Private Sub GenerateFractions()

        ' Taking ticks modulo Integer.MaxValue keeps the seed inside Integer range, so CInt cannot
        ' overflow.
        Dim generator As New Random(CInt(Date.Now.Ticks Mod Integer.MaxValue))
        ' Denominators come from a 200-entry array built from the set's denominator choices and
        ' are picked through GetRandomCounter200.
        Dim denominators() As Integer = GetRandomIntegerArray(Me.Denominators, 200)
        Dim denom1, denom2 As Integer
        Dim rangeLow, rangeHigh As Integer
        Dim numerator1, numerator2 As Integer
        Dim fraction1, fraction2 As Fraction
        Dim fractionValueGroup As FractionGroup
        Dim wholeNumber1, wholeNumber2 As Integer

        rangeLow = Me.WholeNumbers.RangeLow
        rangeHigh = Me.WholeNumbers.RangeHigh
        rangeLow = CheckMinValue(rangeLow, rangeHigh)

        ' Clearing here matters for CheckForDuplicates, which treats the first ff entries of
        ' FractionGroups as the groups made in this run.
        Me.FractionGroups.Clear()
        Me.DuplicateCount = 0

        For ff As Integer = 0 To Me.NumberOfExercises - 1

            fractionValueGroup = New FractionGroup()

            ' Each exercise gets up to 1001 attempts, and the loop leaves on the first pair not
            ' already used.
            For dd As Integer = 0 To 1000

                fractionValueGroup.Fractions.Clear()

                If Me.WholeNumbers.UseWholeNumbers Then
                    ' Random.Next excludes its upper bound, hence the +1. With a range of 1 to 9
                    ' the call is Next(1, 10), which yields 1 through 9.
                    wholeNumber1 = generator.Next(rangeLow, rangeHigh + 1)
                    wholeNumber2 = generator.Next(rangeLow, rangeHigh + 1)
                Else
                    wholeNumber1 = 0
                    wholeNumber2 = 0
                End If

                denom1 = denominators(GetRandomCounter200)
                If Not Me.CommonDenominators Then
                    denom2 = denominators(GetRandomCounter200)
                Else
                    denom2 = denom1
                End If

                ' Next(1, denom) gives a numerator from 1 to denom - 1, so the fraction part is
                ' proper; with a denominator of 1, Next(1, 1) returns 1.
                numerator1 = generator.Next(1, denom1)
                numerator2 = generator.Next(1, denom2)

                fraction1 = New Fraction(numerator1, denom1, wholeNumber1)

                If Me.LowestTerms Then
                    fraction1.NormalizeNumerator()
                End If

                fraction2 = New Fraction(numerator2, denom2, wholeNumber2)

                If Me.LowestTerms Then
                    fraction2.NormalizeNumerator()
                End If

                fractionValueGroup.Fractions.Add(fraction1)
                fractionValueGroup.Fractions.Add(fraction2)

                If Not Me.CheckForDuplicates(ff, fractionValueGroup) Then
                    Exit For
                Else
                    ' If even the last attempt repeats an earlier pair, that pair is kept anyway
                    ' and counted. ShowDuplicates is raised after the loop.
                    If dd = 1000 Then
                        Me.DuplicateCount += 1
                    End If
                End If

            Next

            Me.FractionGroups.Add(fractionValueGroup)

        Next

        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean

        ' Compares both fractions in order with the Fraction = operator, and And evaluates both
        ' comparisons. Reaching the end without a match returns False, the Boolean default.
        For ff As Integer = 0 To groupIndex - 1
            If Me.FractionGroups(ff).Fractions(0) = currentGroup.Fractions(0) And _
                    Me.FractionGroups(ff).Fractions(1) = currentGroup.Fractions(1) Then
                Return True
            End If
        Next

    End Function
#End Region

#Region "Public Overrides Methods"
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()

        ' ExerciseIndex records each exercise's position so EditItem can update the matching
        ' answer-bank entry.
        For ff As Integer = 0 To Me.FractionGroups.Count - 1
            Dim exercise As FractionsMultiplicationExercise = New FractionsMultiplicationExercise(Me.FractionGroups(ff))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = ff
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'General Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Number Properties
        XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")

        'Exercises Data
        writer = MyBase.WriteElement(writer)
        ' The Exercises element nests inside the set's element: the first end call closes
        ' Exercises and the second closes the set.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As FractionsMultiplicationExercise

        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the options section of the opt file.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.WholeNumbers, "WholeNumbers")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Read element in the Xml file and populate the object with it.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Return

        'General Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Number Properties
        XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")

        MyBase.ReadElement(iterator)

        'Exercise Data
        Dim iterator2 As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Moves to the first Exercises element and walks its element children, one per exercise.
        ' Each child's own element children are its fractions.
        iterator2.MoveNext()
        iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)

        If iterator2.Count > 0 Then
            Dim nn As Integer
            Dim fraction As Fraction
            Dim fractionValueGroup As FractionGroup

            Do While iterator2.MoveNext()
                fractionValueGroup = New FractionGroup()
                Dim iterator3 As XPathNodeIterator = iterator2.Current.SelectChildren(XPathNodeType.Element)
                Do While iterator3.MoveNext()
                    ' Attributes are read by position, not by name: first the whole number, then
                    ' the numerator, then the denominator, so their order in the file matters.
                    iterator3.Current.MoveToFirstAttribute()

                    Dim wholeNumber As Integer = Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)
                    iterator3.Current.MoveToNextAttribute()

                    Dim numerator As Integer = Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)
                    iterator3.Current.MoveToNextAttribute()

                    nn = Utilities.IntegerStringToInvariantInteger(iterator3.Current.Value)

                    fraction = New Fraction(numerator, nn, wholeNumber)
                    fractionValueGroup.Fractions.Add(fraction)

                    ' Returns the navigator from the attribute to its element so iterator3 can
                    ' move on to the next fraction.
                    iterator3.Current.MoveToParent()
                Loop

                Me.FractionGroups.Add(fractionValueGroup)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Return

        'General Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Number Properties
        XmlUtilities.ReadProperties(iterator, Me.WholeNumbers, "WholeNumbers")

        MyBase.ReadOptions(iterator)

    End Sub

    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean

        If item Is Nothing Then Return False

        ' Items that are not exercises are refused, and a cancelled edit falls through and returns
        ' False.
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As FractionsMultiplicationExercise = CType(item, FractionsMultiplicationExercise)

        If exercise.Edit() Then
            Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString())
            Return True
        End If

    End Function

    ''' <summary>
    ''' Clone object.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exerciseSet As FractionsMultiplication = CType(Me.MemberwiseClone(), FractionsMultiplication)
        exerciseSet = CType(Clone(exerciseSet), FractionsMultiplication)

        Return exerciseSet
    End Function
#End Region

End Class
