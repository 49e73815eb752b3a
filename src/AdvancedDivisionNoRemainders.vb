' Builds a worksheet of division exercises from pairs of numbers. GenerateNewData creates one
' two-number group for each exercise, and GenerateNumberPairs fills each pair with random values
' drawn from the Dividend and Divisor settings, retrying to avoid duplicates. CreateExercises
' wraps each group in an exercise object. SetRounding and SetFormatting derive each number's
' displayed value from its GeneratedValue. WriteElement and ReadElement save and load the settings
' together with the exercise numbers as XML, while WriteOptions and ReadOptions handle the
' settings alone; Clone replaces the shared references with copies.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedDivisionNoRemainders
    Inherits AdvancedOperations

    ''' <summary>
    ''' The Dividend settings drive index 0 of every group, and the Divisor settings drive index 1.
    ''' </summary>
    Private _Dividend As New NoRemaindersDividendProperties
    Private _Divisor As New NoRemaindersDivisorProperties

    Public Property Dividend() As NoRemaindersDividendProperties
        Get
            Return _Dividend
        End Get
        Set(ByVal value As NoRemaindersDividendProperties)
            _Dividend = value
        End Set
    End Property

    Public Property Divisor() As NoRemaindersDivisorProperties
        Get
            Return _Divisor
        End Get
        Set(ByVal value As NoRemaindersDivisorProperties)
            _Divisor = value
        End Set
    End Property

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim mainCat As PropertyEnumerator = Nothing

        ' The dividend and divisor subcategories go under the category returned here, and
        ' GetFinalProperties runs after both have been appended.
        mainCat = GetSecondaryProperties(propGrid)
        Me.Dividend.GetProperties(propGrid, mainCat, "Dividend")
        Me.Divisor.GetProperties(propGrid, mainCat, "Divisor")
        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        MyBase.New()

        ElementName = "AdvancedDivisionNoRemainders"
        MyBase.Name = "Advanced Division - No Remainders"
        Instructions.Text = My.Resources.InstructionsDivision
        HasAnswerBank = True
    End Sub

    Public Overrides Sub GenerateNewData()
        ' The groups are cleared first so that regenerating replaces the exercises instead of
        ' appending to them. Each group gets exactly two Numbers, because GenerateNumberPairs
        ' reads indices 0 and 1.
        Me.NumberSet.Groups.Clear()

        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim grp As New NumberGroup
            Dim num As New Number
            grp.Numbers.Add(num)
            num = New Number
            grp.Numbers.Add(num)
            Me.NumberSet.Groups.Add(grp)
        Next

        Me.GenerateNumberPairs()

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub GenerateNumberPairs()
        Dim lowLeft As Long = Me.Dividend.RangeLow
        Dim lowRight As Long = Me.Divisor.RangeLow
        Dim highLeft As Long = Me.Dividend.RangeHigh
        Dim highRight As Long = Me.Divisor.RangeHigh
        Dim distributionLeft As Enums.DistributionEnumeration = _
            Me.Dividend.Distribution
        Dim distributionRight As Enums.DistributionEnumeration = _
            Me.Divisor.Distribution
        Dim groupIndex As Integer
        Dim pt1, pt2 As Number

        ' Reset so the count reflects only this run.
        Me.DuplicateCount = 0

        ' Each low bound goes through CheckMinValue against its high bound before the ranges are
        ' built, so SetRanges and GetRandomLong both see the adjusted value.
        lowLeft = NumberSet.CheckMinValue(lowLeft, highLeft)
        lowRight = NumberSet.CheckMinValue(lowRight, highRight)

        ' The ranges are computed once per side and reused for every group and every retry.
        Dim rangesLeft As TCollection(Of DigitRange) = Utilities.SetRanges(lowLeft, highLeft)
        Dim rangesRight As TCollection(Of DigitRange) = Utilities.SetRanges(lowRight, highRight)

        'set the random numbers
        For Each grp As NumberGroup In Me.NumberSet.Groups
            pt1 = grp.Numbers(0)
            pt2 = grp.Numbers(1)

            Dim counter As Integer = 0

            Do
                pt1.GeneratedValue = Utilities.GetRandomLong(lowLeft, highLeft, _
                        distributionLeft, rangesLeft)
                pt2.GeneratedValue = Utilities.GetRandomLong(lowRight, highRight, _
                        distributionRight, rangesRight)

                ' A zero draw becomes 1 on both sides, so the divisor is never zero; for example,
                ' a range of 0 to 9 that draws 0 yields 1.
                If pt1.GeneratedValue = 0 Then pt1.GeneratedValue = 1
                If pt2.GeneratedValue = 0 Then pt2.GeneratedValue = 1

                ' groupIndex equals the index of this group, since it starts at 0 and rises once per
                ' group.
                If Not NumberSet.CheckForDuplicates(groupIndex, grp) Then
                    Exit Do
                End If
                ' counter runs from 0 to 1000, giving up to 1001 attempts. If the attempt at
                ' counter 1000 is still a duplicate, DuplicateCount rises by one and the loop ends
                ' with that duplicate pair left in place.
                If counter = 1000 Then
                    DuplicateCount += 1
                End If

                counter += 1
            Loop While counter <= 1000

            groupIndex += 1
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        ' ExerciseIndex records the group's position, which EditItem later uses to update the
        ' answer bank.
        Items.Clear()

        For i As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim ex As New AdvancedDivisionNoRemaindersExercise(Me.NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub

    Public Overrides Sub SetDecimalPlaces()
        'do nothing; only whole numbers used in this class
    End Sub

    ''' <summary>
    ''' Each pass starts from GeneratedValue, so turning Round off restores the unrounded value, and
    ''' Rounded records which case applied.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each grp As NumberGroup In NumberSet.Groups
            If Me.Dividend.Round Then
                grp.Numbers(0).ModifiedValue = _
                    CDec(Utilities.RoundToHighestValue(grp.Numbers(0).GeneratedValue))
                grp.Numbers(0).Rounded = True
            Else
                grp.Numbers(0).ModifiedValue = CDec(grp.Numbers(0).GeneratedValue)
                grp.Numbers(0).Rounded = False
            End If

            If Me.Divisor.Round Then
                grp.Numbers(1).ModifiedValue = _
                    CDec(Utilities.RoundToHighestValue(grp.Numbers(1).GeneratedValue))
                grp.Numbers(1).Rounded = True
            Else
                grp.Numbers(1).ModifiedValue = CDec(grp.Numbers(1).GeneratedValue)
                grp.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both numbers use decimal padding and no currency format before their formatting is applied.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each grp As NumberGroup In NumberSet.Groups
            grp.Numbers(0).DecimalPadding = True
            grp.Numbers(0).Currency = False
            grp.Numbers(0).SetDecimalFormatting()

            grp.Numbers(1).DecimalPadding = True
            grp.Numbers(1).Currency = False
            grp.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) _
                              As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The output is this element holding the General, Dividend and Divisor settings and the
        ' base content, then an Exercises element containing each exercise's XML. ReadElement
        ' looks for these same section and element names.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteElement(writer)

        'create Excercises root element
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        ' Every item must be an AdvancedDivisionNoRemaindersExercise or the loop throws;
        ' CreateExercises adds only that type.
        For Each exercise As AdvancedDivisionNoRemaindersExercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next

        writer.WriteEndElement() 'ending "Exercises" root
        ' The two end calls close Exercises first and then the outer element.
        writer.WriteEndElement() 'ending property name element
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) _
                              As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Writes the same settings as WriteElement under an Options element, without any
        ' exercises.
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() 'end of options element
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A missing iterator is ignored, leaving the current settings unchanged.
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", _
                                    "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", _
                                    "DivisorProperties")
        MyBase.ReadElement(iterator)

        ' The first Exercises descendant is located; each child element is one exercise and each
        ' grandchild is one number.
        Dim it As XPathNodeIterator = iterator.Current.SelectDescendants( _
            "Exercises", "http://www.zallalor.com", True)
        it.MoveNext()
        it = it.Current.SelectChildren(XPathNodeType.Element)

        If it.Count > 0 Then
            While it.MoveNext()
                Dim grp As New NumberGroup
                Dim it1 As XPathNodeIterator = it.Current.SelectChildren(XPathNodeType.Element)
                Dim num As Number
                While it1.MoveNext
                    num = New Number
                    ' The attributes are read by position: the first is GeneratedValue and the
                    ' second is DecimalPlaces, both parsed with the invariant culture. The written
                    ' attribute order must therefore stay the same.
                    it1.Current.MoveToFirstAttribute()
                    num.GeneratedValue = Long.Parse(it1.Current.Value, _
                                                    CultureInfo.InvariantCulture)
                    it1.Current.MoveToNextAttribute()
                    num.DecimalPlaces = Integer.Parse(it1.Current.Value, _
                                                      CultureInfo.InvariantCulture)
                    grp.Numbers.Add(num)
                    ' Moving back from the attribute to the element leaves the iterator positioned
                    ' correctly for its next MoveNext.
                    it1.Current.MoveToParent()
                End While

                ' Groups are appended to whatever the NumberSet already holds.
                Me.NumberSet.Groups.Add(grp)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", _
                                    "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", _
                                    "DivisorProperties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only for an exercise whose Edit returns True; in every other case the function
    ''' falls through to the default False. Any item of type Exercise is assumed to be an
    ''' AdvancedDivisionNoRemaindersExercise.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If Not (item Is Nothing) Then
            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim ex As AdvancedDivisionNoRemaindersExercise = _
                    DirectCast(item, AdvancedDivisionNoRemaindersExercise)

                If ex.Edit Then
                    'need to manually change the answer bank
                    Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, _
                                                    ex.NumberGroup.Solution.FormattedValue)
                    Return True
                End If
            End If
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim copy As AdvancedDivisionNoRemainders = _
            DirectCast(Me.MemberwiseClone(), AdvancedDivisionNoRemainders)

        ' After the shallow copy and the base Clone, NumberSet, Dividend and Divisor are replaced
        ' with their own Clone results, so the copy does not share those references with the
        ' original.
        copy = DirectCast(MyBase.Clone(copy), AdvancedDivisionNoRemainders)
        copy.NumberSet = DirectCast(Me.NumberSet.Clone, NumberSet)
        copy.Dividend = DirectCast(Me.Dividend.Clone, NoRemaindersDividendProperties)
        copy.Divisor = DirectCast(Me.Divisor.Clone, NoRemaindersDivisorProperties)
        Return copy
    End Function
End Class
