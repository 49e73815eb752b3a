' Holds the values behind an equivalent-fractions exercise: a base fraction, a list that starts
' with a copy of it followed by scaled multiples, and settings for how many multiples to make and
' which parts to hide. AddEquivalents builds the list, SetHiddenValues then marks the numerators
' or denominators to be filled in, and AcquireFormattedSolution reads those hidden values back as
' the answer. WriteXml and ReadXml store and restore the settings, base fraction and list in a
' fixed positional order.
Namespace Fractions
Public Class EquivalentFractionsValueSet
    Implements ICloneable

    Public Property BaseFraction() As Fraction
    Public ReadOnly Property Fractions() As New MyCollections.TCollection(Of Fraction)
    Public Property NumberOfEquivalents() As Integer
    Public Property HiddenValues() As Integer       ' 0 = numerator, 1 = denominator, 2=either
    '----------------------------------------------------------------------------------------
    Public Sub AddEquivalents()
        Dim multiplier As Integer
        Dim number As Integer
        Dim baseNumerator As Integer = BaseFraction.Numerator
        Dim baseDenominator As Integer = BaseFraction.Denominator
        ' The list is rebuilt from scratch: its first entry repeats the base numerator and
        ' denominator with whole number 0, and the multiples follow.
        Fractions.Clear()                                   'clear previous equivalents
        Dim equivalent As New Fraction(baseNumerator, baseDenominator, 0)
        Fractions.Add(equivalent)
        ' The loop runs NumberOfEquivalents + 1 times, so the list ends with NumberOfEquivalents +
        ' 2 fractions; for 2 that is the base plus three multiples.
        For i As Integer = 0 To NumberOfEquivalents
            ' Redraws until the number differs from the previous multiplier, so two adjacent
            ' multiples never repeat; multiplier starts at 0 before the first draw.
            Do
                number = Math.Utilities.GetRandomInteger(2, 11)
            Loop While number = multiplier
            multiplier = number
            ' Scaling both parts by the same multiplier keeps the value unchanged: 2/3 with
            ' multiplier 4 becomes 8/12.
            Dim numerator As Integer = baseNumerator * multiplier
            Dim denominator As Integer = baseDenominator * multiplier
            equivalent = New Fraction(numerator, denominator, 0)
            Fractions.Add(equivalent)
        Next
    End Sub
    '----------------------------------------------------------------------------------------
    Public Sub SetHiddenValues()
        'set all hidden values to false
        For Each currentFraction As Fraction In Fractions
            ' Both flags are cleared first so that repeated calls start fresh instead of piling up
            ' hidden parts.
            currentFraction.HiddenNumerator = False
            currentFraction.HiddenDenominator = False
        Next
        'handle case of only two fractions
        If Fractions.Count = 2 Then
            If Math.Utilities.GetRandomInteger(0, 2) = 0 Then
                SetHiddenValue(Fractions.Item(0))
            Else
                SetHiddenValue(Fractions.Item(1))
            End If
        Else
            'set first fraction not hidden
            For i As Integer = 1 To Fractions.Count - 1 'skip first term which is the base fraction
                SetHiddenValue(Fractions.Item(i))
            Next
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub SetHiddenValue(ByVal target As Fraction)
        Dim numeratorOrDenominator As Integer
        'set hidden numerator or denominator
        If HiddenValues = HiddenValuesEnumeration.Mixed Then 'random choice to hide numerator or denominator, not whole number
            numeratorOrDenominator = Math.Utilities.GetRandomInteger(0, 2)
        Else                        'both numerator or both denominator are hidden
            numeratorOrDenominator = HiddenValues
        End If

        ' A value that matches neither case leaves the fraction with nothing hidden.
        Select Case numeratorOrDenominator
            Case HiddenValuesEnumeration.Numerators  'hide numerator
                target.HiddenNumerator = True
            Case HiddenValuesEnumeration.Denominators  'hide denominator
                target.HiddenDenominator = True
        End Select
    End Sub
    '----------------------------------------------------------------------------------------
    Public Function AcquireFormattedSolution() As String
        Dim solution As String = String.Empty
        ' Each fraction contributes its numerator if that is hidden, otherwise its denominator if
        ' that is hidden; hidden numerators 8 and 9 give "8, 9, ", which is trimmed to "8, 9".
        For Each currentFraction As Fraction In Fractions
            If currentFraction.HiddenNumerator Then
                solution &= currentFraction.Numerator & ", "
            ElseIf currentFraction.HiddenDenominator Then
                solution &= currentFraction.Denominator & ", "
            End If
        Next
        ' The length check leaves the result empty when nothing is hidden.
        If solution.Length > 1 Then
            solution = solution.Substring(0, solution.Length - 2)
        End If
        Return solution
    End Function
    '----------------------------------------------------------------------------------------
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            ' ReadXml relies on this order: numberOfEquivalents as the first attribute,
            ' hiddenValues as the second, the first child element as the base fraction and each
            ' later child as a list entry.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numberOfEquivalents", NumberOfEquivalents.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("hiddenValues", HiddenValues.ToString(Globalization.CultureInfo.InvariantCulture))
            writer = BaseFraction.WriteXml(writer)
            For Each currentFraction As Fraction In Fractions
                writer = currentFraction.WriteXml(writer)
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    '----------------------------------------------------------------------------------------
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so they must appear in the order
            ' WriteXml writes them.
            iterator.Current.MoveToFirstAttribute()
            NumberOfEquivalents = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            HiddenValues = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            ' Moving back to the element allows its child elements to be selected.
            iterator.Current.MoveToParent()
            Dim iteratorChildren As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            iteratorChildren.MoveNext()
            BaseFraction = ReadFraction(iteratorChildren)
            While iteratorChildren.MoveNext
                ' Entries are appended to Fractions, which is not cleared here.
                Fractions.Add(ReadFraction(iteratorChildren))
            End While
        End If
    End Sub
    '----------------------------------------------------------------------------------------
    Private Shared Function ReadFraction(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Fraction
        Dim wholeNumber As Integer
        Dim numerator As Integer
        Dim denominator As Integer
        Dim hiddenNumerator As Boolean
        Dim hiddenDenominator As Boolean
        ' Expects the attributes in the order whole number, numerator, denominator, hidden
        ' numerator, hidden denominator; moving back to the element afterwards leaves the caller's
        ' iterator ready for MoveNext.
        iterator.Current.MoveToFirstAttribute()
        wholeNumber = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        numerator = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        denominator = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        hiddenNumerator = CBool(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        hiddenDenominator = CBool(iterator.Current.Value)
        iterator.Current.MoveToParent()
        Dim result As New Fraction(numerator, denominator, wholeNumber)
        result.HiddenNumerator = hiddenNumerator
        result.HiddenDenominator = hiddenDenominator
        Return result
    End Function
    '----------------------------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone leaves BaseFraction shared with the original, while the list is replaced
        ' by its own clone so that adding or clearing entries in the copy does not touch the
        ' original.
        Dim valueSet As EquivalentFractionsValueSet = CType(Me.MemberwiseClone(), EquivalentFractionsValueSet)
        valueSet._Fractions = CType(Me.Fractions.Clone(), MyCollections.TCollection(Of Fraction))
        Return valueSet
    End Function

End Class
End Namespace
