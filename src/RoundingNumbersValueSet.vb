Option Explicit On
Option Strict On

Imports System.Globalization

''' <summary>
''' One rounding exercise: the number, the place it is rounded to and the rounded answer. Number
''' holds the digits without the decimal point, DecimalValue the number shown. RoundTo is one entry
''' of RoundingNumbers.RoundToCollection, for example "Hundred (100)"; its digit in the number is
''' the one underlined. Only Number, DecimalPlaces, IsCurrency and RoundTo are saved; the rest is
''' rebuilt from them.
''' </summary>
Public Class RoundingNumbersValueSet
    Implements ICloneable

#Region "Private Field Declarations"

    Private _number As Long
    Private _decimalValue As Decimal
    Private _decimalPlaces As Integer
    Private _isCurrency As Boolean
    Private _digitizedNumber As PlaceValueDigitizedNumber = New PlaceValueDigitizedNumber()
    Private _roundTo As String = String.Empty
    Private _roundingMethod As String = "Common"
    Private _roundedValue As Decimal
    Private _solution As String = String.Empty

#End Region

#Region "Property Procedures"

    Public Property Number() As Long
        Get
            Return _number
        End Get
        Set(ByVal Value As Long)
            _number = Value
        End Set
    End Property

    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal Value As Decimal)
            _decimalValue = Value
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

    Public Property IsCurrency() As Boolean
        Get
            Return _isCurrency
        End Get
        Set(ByVal Value As Boolean)
            _isCurrency = Value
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

    Public ReadOnly Property RoundTo() As String
        Get
            Return _roundTo
        End Get
    End Property

    ''' <summary>
    ''' "Common" rounds a midpoint away from zero; any other text rounds it to the even
    ''' neighbour.
    ''' </summary>
    Public Property RoundingMethod() As String
        Get
            Return _roundingMethod
        End Get
        Set(ByVal Value As String)
            _roundingMethod = Value
        End Set
    End Property

    Public ReadOnly Property RoundedValue() As Decimal
        Get
            Return _roundedValue
        End Get
    End Property

    ''' <summary>
    ''' The rounded value as shown in the answer. Set by RoundValue.
    ''' </summary>
    Public ReadOnly Property Solution() As String
        Get
            Return _solution
        End Get
    End Property

    ''' <summary>
    ''' The number as shown: currency text, or the current culture's number format with
    ''' DecimalPlaces places, for example "4,567" or "12.345".
    ''' </summary>
    Public ReadOnly Property FormattedValue() As String
        Get
            Return FormatValue(DecimalValue, DecimalPlaces)
        End Get
    End Property

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' Picks one of the given round-to entries at random. Only entries whose digit the number
    ''' has are offered; when none fits, every entry is. The digits must be built first.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal roundToItems As ArrayList)
        If roundToItems Is Nothing OrElse roundToItems.Count = 0 Then Exit Sub

        Dim candidates As New ArrayList
        For Each item As Object In roundToItems
            If AcquireDigitIndex(CStr(item)) > -1 Then candidates.Add(item)
        Next
        If candidates.Count = 0 Then candidates = roundToItems

        SetRoundToPoint(CStr(candidates(Math.Utilities.GetRandomInteger(0, candidates.Count))))
    End Sub

    ''' <summary>
    ''' Sets RoundTo and underlines its digit. A place the number lacks leaves no digit underlined.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal roundTo As String)
        _roundTo = roundTo

        For Each item As Digit In DigitizedNumber.Digits
            item.Selected = False
        Next

        Dim index As Integer = AcquireDigitIndex(roundTo)
        If index > -1 Then DigitizedNumber.Digits.Item(index).Selected = True
    End Sub

    ''' <summary>
    ''' Rounds DecimalValue to the RoundTo place. 4,567 to the hundred gives 4,600. A midpoint
    ''' such as 1,250 gives 1,300 with "Common" and 1,200 otherwise. Without a readable RoundTo the
    ''' value stays as it is.
    ''' </summary>
    Public Sub RoundValue()
        Dim place As Decimal = AcquireRoundToValue(RoundTo)
        Dim mode As MidpointRounding = MidpointRounding.ToEven
        If RoundingMethod = "Common" Then mode = MidpointRounding.AwayFromZero

        If place > 0 Then
            _roundedValue = Decimal.Round(DecimalValue / place, mode) * place
        Else
            _roundedValue = DecimalValue
        End If

        ' Places below one keep as many decimals as the place has, so 12.345 to the tenth shows
        ' 12.3; larger places show none.
        Dim places As Integer = 0
        If place > 0 AndAlso place < 1 Then
            places = Math.Utilities.GetNumberOfDecimalPlaces(Math.Utilities.RemoveTrailingZerosInDecimal(place))
        End If
        _solution = FormatValue(_roundedValue, places)
    End Sub

    ''' <summary>
    ''' Replaces the number with an edited value. Currency keeps two places; otherwise the places
    ''' come from the value, so 12.50 gives one. Digits, underline and answer are rebuilt for the
    ''' same RoundTo.
    ''' </summary>
    Public Sub SetValue(ByVal value As Decimal)
        If IsCurrency Then
            DecimalPlaces = 2
        Else
            DecimalPlaces = Math.Utilities.GetNumberOfDecimalPlaces(Math.Utilities.RemoveTrailingZerosInDecimal(value))
        End If
        Number = CLng(Decimal.Round(value * CDec(10 ^ DecimalPlaces)))
        DecimalValue = Number * New Decimal(1, 0, 0, False, CByte(DecimalPlaces))
        DigitizedNumber.NumberToDigits(FormattedValue, DecimalPlaces)
        SetRoundToPoint(RoundTo)
        RoundValue()
    End Sub

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps saved files readable under any locale.
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("isCurrency", IsCurrency.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("roundTo", RoundTo)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator stands on the valueSet element, as RoundingNumbers.ReadElement passes it.
    ''' DecimalValue is rebuilt from Number and DecimalPlaces.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim element As Xml.XPath.XPathNavigator = iterator.Current
        Number = Long.Parse(element.GetAttribute("number", String.Empty), NumberStyles.Integer, CultureInfo.InvariantCulture)
        DecimalPlaces = Math.Utilities.IntegerStringToInvariantInteger(element.GetAttribute("decimalPlaces", String.Empty))
        IsCurrency = Boolean.Parse(element.GetAttribute("isCurrency", String.Empty))
        _roundTo = element.GetAttribute("roundTo", String.Empty)
        DecimalValue = Number * New Decimal(1, 0, 0, False, CByte(DecimalPlaces))
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedValueSet As RoundingNumbersValueSet = CType(Me.MemberwiseClone(), RoundingNumbersValueSet)
        ' The digit list is copied, so underlining on the copy does not reach the original.
        clonedValueSet.DigitizedNumber = CType(DigitizedNumber.Clone(), PlaceValueDigitizedNumber)
        Return clonedValueSet
    End Function

#End Region

#Region "Private Functions"

    Private Function FormatValue(ByVal value As Decimal, ByVal places As Integer) As String
        If IsCurrency Then
            Return Math.Utilities.NumberToCurrentCurrency(value)
        End If
        Return value.ToString("n" & places.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The value in the brackets of a round-to entry: "Tenth (0.1)" gives 0.1. Anything
    ''' unreadable gives 0.
    ''' </summary>
    Private Shared Function AcquireRoundToValue(ByVal roundTo As String) As Decimal
        If roundTo Is Nothing Then Return 0
        Dim openAt As Integer = roundTo.LastIndexOf("("c)
        Dim closeAt As Integer = roundTo.LastIndexOf(")"c)
        If openAt < 0 OrElse closeAt <= openAt Then Return 0

        Dim value As Decimal
        If Decimal.TryParse(roundTo.Substring(openAt + 1, closeAt - openAt - 1), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, value) Then
            Return value
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Position in DigitizedNumber.Digits of the digit at the round-to place, or -1 when the
    ''' number has no digit there. Digits are counted from the right, where the last one stands
    ''' for 10 to the power -DecimalPlaces: in "4,567" the hundred is the "5".
    ''' </summary>
    Private Function AcquireDigitIndex(ByVal roundTo As String) As Integer
        Dim place As Decimal = AcquireRoundToValue(roundTo)
        If place <= 0 Then Return -1

        Dim placeFromRight As Integer = CInt(System.Math.Round(System.Math.Log10(CDbl(place)))) + DecimalPlaces
        If placeFromRight < 0 Then Return -1

        Dim counted As Integer = 0
        For index As Integer = DigitizedNumber.Digits.Count - 1 To 0 Step -1
            If DigitizedNumber.Digits.Item(index).NumericValue Then
                If counted = placeFromRight Then Return index
                counted += 1
            End If
        Next
        Return -1
    End Function

#End Region

End Class
