' Holds a list of decimal numbers and produces a sorted copy of them in the chosen direction,
' along with order, grouping and decimal-place settings. Numbers is the input, and
' CalculateSolution rebuilds OrderedNumbers from it, so it must run again after Numbers changes
' for the two to agree. Copy and ReadXml add to Numbers. WriteXml and ReadXml store the three
' settings as attributes of a valueSet element, followed by one number element per value. Clone
' copies the settings, then refills and re-sorts its own lists.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

Public Class OrderingNumbersValueSet
    Implements ICloneable

#Region "Instance Variables"
    ''' <summary>
    ''' Input values in the order they were added; CalculateSolution reads them but never changes
    ''' them.
    ''' </summary>
    Private _numbers As New TCollection(Of Decimal)
    ''' <summary>
    ''' Output of CalculateSolution. It is cleared and refilled on each call, and is otherwise left
    ''' as it is when Numbers changes.
    ''' </summary>
    Private _orderedNumbers As New TCollection(Of Decimal)
    Private _order As OrderingNumbersOrderEnumeration
    Private _decimalPlaces As Integer
    Private _grouping As OrderingNumbersGroupingEnumeration
#End Region

#Region "Accessors/Modifiers"

    Public ReadOnly Property Numbers() As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property OrderedNumbers() As TCollection(Of Decimal)
        Get
            Return _orderedNumbers
        End Get
    End Property

    Public Property Order() As OrderingNumbersOrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal Value As OrderingNumbersOrderEnumeration)
            _order = Value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal Value As Integer)
            _decimalPlaces = Value
        End Set
    End Property

    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal Value As OrderingNumbersGroupingEnumeration)
            _grouping = Value
        End Set
    End Property

#End Region

#Region "General Methods"
    ''' <summary>
    ''' Sorts by repeated selection: each of the Numbers.Count passes scans the working copy for its
    ''' extreme value, appends it to OrderedNumbers and removes it from the copy. Work grows with
    ''' the square of the count. Any Order value other than the two handled cases leaves
    ''' OrderedNumbers empty.
    ''' </summary>
    Public Sub CalculateSolution()

        Dim greatest As Decimal
        Dim least As Decimal
        Dim temp As Decimal

        ' Working on a separate collection lets the selection loops remove values without touching
        ' Numbers.
        Dim workingCopy As New TCollection(Of Decimal)

        For i As Integer = 0 To Numbers.Count - 1 'Copies values to a temporary holding collection.
            temp = Numbers(i)
            workingCopy.Add(temp)
        Next

        OrderedNumbers.Clear()

        Select Case Order
            Case OrderingNumbersOrderEnumeration.GreatestToLeast 'Orders largest to smallest.
                For i As Integer = 0 To Numbers.Count - 1
                    greatest = -9999999
                    For k As Integer = 0 To workingCopy.Count - 1
                        temp = workingCopy(k)
                        If temp > greatest Then
                            greatest = temp
                        End If
                    Next
                    ' Example: with Numbers {2, 7, 5}, the passes pick 7, then 5, then 2.
                    OrderedNumbers.Add(greatest)
                    ' Remove is called once per pass with the value just found, and the loop stops
                    ' at the first match.
                    For j As Integer = 0 To workingCopy.Count - 1
                        temp = workingCopy(j)
                        If temp = greatest Then
                            workingCopy.Remove(greatest)
                            Exit For
                        End If
                    Next
                Next


            Case OrderingNumbersOrderEnumeration.LeastToGreatest
                For i As Integer = 0 To Numbers.Count - 1
                    ' Because the comparison below is <=, the first entry scanned always replaces
                    ' this starting value.
                    least = Decimal.MaxValue
                    For k As Integer = 0 To workingCopy.Count - 1
                        temp = workingCopy(k)
                        If temp <= least Then
                            least = temp
                        End If
                    Next
                    OrderedNumbers.Add(least)
                    For j As Integer = 0 To workingCopy.Count - 1
                        temp = workingCopy(j)
                        If temp = least Then
                            workingCopy.Remove(least)
                            Exit For
                        End If
                    Next
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Appends the target's values after any already in Numbers. It does not clear first and does
    ''' not update OrderedNumbers.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim value As Decimal
        For i As Integer = 0 To target.Count - 1
            value = target.Item(i)
            Numbers.Add(value)
        Next
    End Sub

    ''' <summary>
    ''' Compares position by position, so the same values in a different order count as unequal.
    ''' Counts are checked first, so two empty lists are equal.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean
        If target.Count <> Numbers.Count Then
            Return False
        End If

        For i As Integer = 0 To target.Count - 1
            If Numbers.Item(i) <> target.Item(i) Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region "XML Methods"

    ''' <summary>
    ''' A null writer is returned with nothing written. Attributes go out in the order order,
    ''' grouping, decimalPlaces, which ReadXml relies on. Numbers use the invariant culture so the
    ''' file reads the same under any regional setting.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("order", Order)
            writer.WriteAttributeString("grouping", Grouping)
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))

            For i As Integer = 0 To Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Numbers.Item(i).ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the three settings by position from the attributes of the node Current refers to
    ''' before any MoveNext, so their order must match WriteXml; attribute names are not checked.
    ''' Each later MoveNext lands on one number element, whose first attribute becomes a value
    ''' appended to Numbers.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            iterator.Current.MoveToFirstAttribute()
            Order = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Grouping = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            DecimalPlaces = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            ' Returns from the attributes to the element so the loop below starts from there.
            iterator.Current.MoveToParent()

            Do While iterator.MoveNext
                Dim value As Decimal
                iterator.Current.MoveToFirstAttribute()
                value = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Numbers.Add(value)
                iterator.Current.MoveToParent()
            Loop
        End If

    End Sub

#End Region

#Region "Clone"

    ''' <summary>
    ''' The clone gets its own Numbers and OrderedNumbers collections, filled with the same values,
    ''' so editing the numbers of one leaves the other unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone carries over Order, Grouping and DecimalPlaces. OrderedNumbers is then
        ' rebuilt by CalculateSolution under the copied Order rather than copied, so it matches
        ' the cloned Numbers.
        Dim clonedSet As OrderingNumbersValueSet = DirectCast(MemberwiseClone(), OrderingNumbersValueSet)
        clonedSet._numbers = New TCollection(Of Decimal)
        clonedSet._orderedNumbers = New TCollection(Of Decimal)
        clonedSet.Copy(_numbers)
        clonedSet.CalculateSolution()
        Return clonedSet
    End Function

#End Region

End Class
