Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums

Namespace Math
    ''' <summary>
    ''' Holds the number groups of a worksheet and fills them with random values. It retries so that
    ''' no two groups carry equal values in the same positions.
    ''' </summary>
    Public Class NumberSet
        Implements ICloneable

#Region " Private Variables "
        Private _groups As TCollection(Of NumberGroup)
#End Region

#Region " Properties "
        Public ReadOnly Property Groups() As TCollection(Of NumberGroup)
            Get
                Return Me._groups
            End Get
        End Property
#End Region

#Region " Constructors "
        Public Sub New()
            MyBase.New()
            Me._groups = New TCollection(Of NumberGroup)()
        End Sub
#End Region

#Region "Methods "
        ''' <summary>
        ''' Draws the first number of every group from bottomRange1..topRange1 and the second from
        ''' bottomRange2..topRange2, so each group needs at least two numbers. Returns how many
        ''' groups still match an earlier group after all attempts. Those groups keep their last,
        ''' duplicated values.
        ''' </summary>
        Public Function GenerateNumberPairs2(ByVal bottomRange1 As Long, ByVal topRange1 As Long, ByVal distribution1 As DistributionEnumeration, ByVal bottomRange2 As Long, _
                                             ByVal topRange2 As Long, ByVal distribution2 As DistributionEnumeration) As Integer

            bottomRange1 = CheckMinValue(bottomRange1, topRange1)
            bottomRange2 = CheckMinValue(bottomRange2, topRange2)

            Dim ranges1 As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange1, topRange1)
            Dim ranges2 As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange2, topRange2)

            Dim count As Integer = 0
            Dim groupIndex As Integer = 0
            ' cycle through each number group in the collection
            For Each group As NumberGroup In Me.Groups
                ' for now this method only works for groups consisting
                ' of two numbers
                Dim number1 As Number = group.Numbers(0)
                Dim number2 As Number = group.Numbers(1)

                ' generate new values for the number pairs, however before accepting
                ' these values we need to check if they will create duplicates
                Dim i As Integer = 0
                ' i runs from 0 through 1000, so a group gets up to 1001 draws before it is
                ' counted and left as is.
                Do
                    ' generate new values
                    number1.GeneratedValue = Utilities.GetRandomLong(bottomRange1, topRange1, distribution1, ranges1)
                    number2.GeneratedValue = Utilities.GetRandomLong(bottomRange2, topRange2, distribution2, ranges2)

                    ' check that these new values do not duplicate an existing number group
                    ' if duplicates do exist, then try again, otherwise accept values and exit loop
                    If Not Me.CheckForDuplicates(groupIndex, group) Then Exit Do

                    ' if we reach this point, then duplicates exist; on the last attempt
                    ' count the group as not generated
                    If i = 1000 Then
                        count += 1
                    End If
                    ' once counter > 1000, exit do, to prevent infinite looping
                    i += 1
                Loop While i <= 1000 ' prevents infinite loop
                ' groupIndex must equal the group's position in Groups, because CheckForDuplicates
                ' compares only against the groups before that index.
                groupIndex += 1
            Next
            Return count
        End Function

        ''' <summary>
        ''' Uses the same retry rule as GenerateNumberPairs2, but every number of every group draws
        ''' from one range and distribution.
        ''' </summary>
        Public Function GenerateNewValues(ByVal bottomRange As Long, ByVal topRange As Long, ByVal distribution As DistributionEnumeration) As Integer
            Dim count As Integer = 0
            Dim groupIndex As Integer = 0
            bottomRange = CheckMinValue(bottomRange, topRange)
            Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(bottomRange, topRange)

            ' generate new numbers; cycle through each number group in the collection
            For Each group As NumberGroup In Me.Groups
                Dim i As Integer = 0
                Do
                    ' cycle through each number in the group and generate a new value
                    For Each num As Number In group.Numbers
                        num.GeneratedValue = Utilities.GetRandomLong(bottomRange, topRange, distribution, ranges)
                    Next

                    ' check that these new values do not duplicate an existing number group
                    ' if duplicates do exist, then try again, otherwise accept values and exit loop
                    If Not Me.CheckForDuplicates(groupIndex, group) Then Exit Do

                    ' if we reach this point, then duplicates exist; on the last attempt
                    ' count the group as not generated
                    If i = 1000 Then
                        count += 1
                    End If
                    ' once counter > 1000, exit do, to prevent infinite looping
                    i += 1
                Loop While i <= 1000 ' prevents infinite loop
                groupIndex += 1
            Next

            Return count
        End Function

        ''' <summary>
        ''' An inverted range collapses to its top value. With min 10 and max 5 this returns 5, so
        ''' every draw then gives 5.
        ''' </summary>
        Public Shared Function CheckMinValue(ByVal min As Long, ByVal max As Long) As Long
            ' check to make sure the min value is not greater than
            ' the max value
            If min > max Then
                min = max
            End If
            Return min
        End Function

        Public Shared Function CheckMinValue(ByVal min As Integer, ByVal max As Integer) As Integer
            ' check to make sure the min value is not greater than
            ' the max value
            If min > max Then
                min = max
            End If
            Return min
        End Function

        ''' <summary>
        ''' Digits come back least significant first: 305 gives {5, 0, 3}. Characters that IsNumeric
        ''' rejects are skipped.
        ''' </summary>
        Public Shared Function NumberToArray(ByVal number As Long) As Integer()
            Dim index As Integer
            Dim digit As Integer
            Dim returnArray() As Integer = Nothing

            Dim numString As String = CStr(number)
            For i As Integer = numString.Length - 1 To 0 Step -1
                If IsNumeric(numString.Substring(i, 1)) Then
                    digit = CInt(numString.Substring(i, 1))
                    ReDim Preserve returnArray(index)
                    returnArray(index) = digit
                    index += 1
                End If
            Next
            Return returnArray
        End Function

        ''' <summary>
        ''' Reverses NumberToArray: {5, 0, 3} gives 305. Elements are joined as text, so {12, 3}
        ''' gives 312. An empty array leaves an empty string, which CLng cannot convert.
        ''' </summary>
        Public Shared Function ArrayToNumber(ByVal digitArray() As Integer) As Long
            If digitArray Is Nothing Then
                Throw New ArgumentNullException("digitArray")
            End If
            Dim index As Integer
            Dim sb As New System.Text.StringBuilder
            For index = digitArray.Length - 1 To 0 Step -1
                sb.Append(CStr(digitArray(index)))
            Next
            Return CLng(sb.ToString)
        End Function

        ''' <summary>
        ''' Returns True when a group at an index below groupCount has the same number count and an
        ''' equal GeneratedValue at every position. Otherwise the function ends without assignment
        ''' and returns False. Groups of a different size never match.
        ''' </summary>
        Public Function CheckForDuplicates(ByVal groupCount As Integer, ByVal currentGroup As NumberGroup) As Boolean
            For i As Integer = 0 To groupCount - 1
                If currentGroup.Numbers.Count = Me.Groups(i).Numbers.Count Then
                    Dim isDupe As Boolean = True
                    Dim j As Integer = 0
                    For j = 0 To currentGroup.Numbers.Count - 1
                        Dim cn As Decimal = currentGroup.Numbers(j).GeneratedValue
                        Dim pn As Decimal = Me.Groups(i).Numbers(j).GeneratedValue
                        If cn <> pn Then
                            isDupe = False
                        End If
                    Next
                    If isDupe Then
                        Return True
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' This is a shallow copy. The clone shares the same Groups collection and NumberGroup
        ''' objects, so changes made through either one show in both.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
#End Region

    End Class
End Namespace
