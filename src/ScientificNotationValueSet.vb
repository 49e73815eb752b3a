' Holds the data for one scientific-notation exercise. Number is the only stored input;
' CalculateSolution derives the formatted number, the coefficient and the exponent from it as
' current-culture strings. Only Number is written to and read from XML, so the other fields come
' from CalculateSolution. Task tells the exercise class which side is the answer.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Public Class ScientificNotationValueSet
    Implements ICloneable

#Region "Private Member Variables"

    Private _task As ScientificNotationTaskEnumeration
    Private _number As Decimal
    Private _numberFormatted As String
    Private _exponent As String
    Private _coefficient As String
    Private _decimalPlaces As Integer

#End Region

#Region "Public Properties"

    Public Property Task() As ScientificNotationTaskEnumeration
        Get
            Return Me._task
        End Get
        Set(ByVal value As ScientificNotationTaskEnumeration)
            Me._task = value
        End Set
    End Property

    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal Value As Decimal)
            _number = Value
        End Set
    End Property

    Public Property NumberFormatted() As String
        Get
            Return _numberFormatted
        End Get
        Set(ByVal Value As String)
            _numberFormatted = Value
        End Set
    End Property

    Public Property Exponent() As String
        Get
            Return Me._exponent
        End Get
        Set(ByVal value As String)
            Me._exponent = value
        End Set
    End Property

    Public Property Coefficient() As String
        Get
            Return Me._coefficient
        End Get
        Set(ByVal value As String)
            Me._coefficient = value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return Me._decimalPlaces
        End Get
        Set(ByVal value As Integer)
            Me._decimalPlaces = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Takes the coefficient and exponent from the "E15" exponential format, for example 1234.5
    ''' becomes "1.234500000000000E+003". The text before "E" has its trailing zeros removed and is
    ''' reformatted as "1.2345". The digits after the sign, "003", become the exponent 3 through
    ''' CDec.
    ''' </summary>
    Public Sub CalculateSolution()

        Dim formattedNumber As String
        Dim coefficientValue As Decimal
        Dim exponentText As String
        Dim tmp As String
        Dim exponentPosition As Integer
        Dim signPosition As Integer
        Dim negative As Boolean

        NumberFormatted = Math.Utilities.NumberToCurrentCultureFormat(Me.Number)
        NumberFormatted = Math.Utilities.RemoveTrailingDecimalZerosInString(NumberFormatted)

        formattedNumber = Me.Number.ToString("E15", CultureInfo.CurrentCulture)

        exponentPosition = formattedNumber.IndexOf("E"c)
        ' A "+" can only come from the exponent, so finding one means a positive exponent.
        ' Otherwise the last "-" is taken as the exponent sign: 0.05 gives
        ' "5.000000000000000E-002", so the coefficient is 5 and the exponent is the subtraction
        ' symbol followed by 2.
        If formattedNumber.IndexOf("+"c) > 0 Then
            signPosition = formattedNumber.IndexOf("+"c)

        Else
            signPosition = formattedNumber.LastIndexOf("-"c)
            negative = True
        End If

        tmp = formattedNumber.Substring(0, exponentPosition)
        exponentText = formattedNumber.Substring(signPosition + 1)

        tmp = Math.Utilities.StripTrailingDecimalZeros(tmp)
        coefficientValue = Decimal.Parse(tmp, CultureInfo.CurrentCulture)

        Me.Coefficient = Math.Utilities.NumberToCurrentCultureFormat(coefficientValue)
        If negative Then
            Me.Exponent = My.Resources.SymbolSubtraction & CDec(exponentText)
        Else
            Me.Exponent = CDec(exponentText)
        End If

    End Sub

    ''' <summary>
    ''' Writes a single valueSet element with Number as an invariant-culture attribute, so the file
    ''' reads the same in any culture. A Nothing writer is returned as it is.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then
            With writer

                .WriteStartElement("valueSet")
                .WriteAttributeString("number", Me.Number.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .WriteEndElement()

            End With
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the first attribute of the current node as Number; this matches WriteXml, which writes
    ''' just that one attribute.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then

            iterator.Current.MoveToFirstAttribute()
            Number = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        End If

    End Sub

#End Region

#Region "ICloneable"

    ''' <summary>
    ''' Every field is a value type or an immutable string, so the memberwise copy shares no
    ''' changeable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim newValueSet As ScientificNotationValueSet
        newValueSet = MyBase.MemberwiseClone

        Return newValueSet

    End Function

#End Region


End Class
