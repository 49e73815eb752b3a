' Holds the number of one place-value exercise, its digitized form, which digit is asked about,
' and the answer text. Exercises are set up in order: ValueToDigits builds the digits from Value,
' DetermineSelectedDigitIndex picks a numeric digit at random, and SetPlaceValue marks it and
' copies its phrase into Solution. WriteXml and ReadXml save and restore only Value and
' SelectedDigitIndex.
Option Explicit On
Option Strict On

Public Class PlaceValueValueSet
    Implements ICloneable

#Region "Private Field Declarations"

    Private _value As Decimal
    Private _decimalPlaces As Integer
    Private _digitizedNumber As PlaceValueDigitizedNumber = New PlaceValueDigitizedNumber()
    Private _solution As String
    Private _selectedDigitIndex As Integer

#End Region

#Region "Proeprty Procedures"

    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal Value As Decimal)
            _value = Value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return (_decimalPlaces)
        End Get
        Set(ByVal Value As Integer)
            _decimalPlaces = Value
        End Set
    End Property

    Public Property DigitizedNumber() As PlaceValueDigitizedNumber
        Get
            Return _digitizedNumber
        End Get
        Set(ByVal Value As PlaceValueDigitizedNumber)
            _digitizedNumber = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal Value As String)
            _solution = Value
        End Set
    End Property

    Public Property SelectedDigitIndex() As Integer
        Get
            Return (_selectedDigitIndex)
        End Get
        Set(ByVal Value As Integer)
            _selectedDigitIndex = Value
        End Set
    End Property

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' Trailing zeros are dropped first, so the displayed decimals are only the significant ones.
    ''' Example: 1234.50 becomes 1234.5, with 1 decimal place, and is formatted as "1,234.5" in an
    ''' English culture.
    ''' </summary>
    Public Sub ValueToDigits()
        Dim cleanValue As Decimal = Math.Utilities.RemoveTrailingZerosInDecimal(Value)
        DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(cleanValue)
        DigitizedNumber.NumberToDigits(FormattedValue(), DecimalPlaces)
    End Sub

    ''' <summary>
    ''' Makes up to 101 random tries to land on a numeric entry, skipping separators. If every try
    ''' misses, SelectedDigitIndex keeps its previous value.
    ''' </summary>
    Public Sub DetermineSelectedDigitIndex()
        Dim i As Integer
        Dim rand As Integer

        For i = 0 To 100
            rand = Math.Utilities.GetRandomInteger(0, DigitizedNumber.Digits.Count)
            If DigitizedNumber.Digits.Item(rand).NumericValue Then
                SelectedDigitIndex = rand
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Clears every Selected flag first, so only one digit is underlined. An index outside the list
    ''' leaves the flags cleared and sets Solution to "Error".
    ''' </summary>
    Public Sub SetPlaceValue()
        Dim i As Integer

        For i = 0 To DigitizedNumber.Digits.Count - 1
            DigitizedNumber.Digits.Item(i).Selected = False
        Next i

        Try
            DigitizedNumber.Digits.Item(SelectedDigitIndex).Selected = True
            Solution = DigitizedNumber.Digits.Item(SelectedDigitIndex).PlaceValue
        Catch ex As ArgumentOutOfRangeException
            Solution = "Error"
        End Try
    End Sub

    Private Function FormattedValue() As String
        ' The "n" format uses the current culture's group and decimal separators, and
        ' NumberToDigits passes over them as non-numeric characters.
        Dim formatString As String = "n" & DecimalPlaces
        Return (Value.ToString(formatString, System.Globalization.CultureInfo.CurrentCulture))
    End Function

    Public Sub Clear()
        DigitizedNumber.Clear()
    End Sub

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("value", Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("selectedDigitIndex", SelectedDigitIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return (writer)
    End Function

    ''' <summary>
    ''' Reads the attributes by position, so the first must be the value and the second the index,
    ''' as WriteXml writes them. Digits, DecimalPlaces and Solution are not rebuilt here.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Value = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            SelectedDigitIndex = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedValueSet As PlaceValueValueSet

        clonedValueSet = CType(Me.MemberwiseClone(), PlaceValueValueSet)
        ' The digitized number is copied so that Selected flags are not shared between copies.
        clonedValueSet.DigitizedNumber = CType(DigitizedNumber.Clone(), PlaceValueDigitizedNumber)

        Return (clonedValueSet)
    End Function

#End Region

End Class
