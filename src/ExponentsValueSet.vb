' Holds the base and exponent of an exponent exercise and derives the answer as three strings:
' whole number, numerator and denominator. Only base and exponent go to and from XML, in that
' attribute order. Because of that, CalculateSolution must run after ReadXml, or after either
' value changes, to refresh the strings.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math

Public Class ExponentsValueSet
    Implements ICloneable

#Region "Variables"
    Private _base As Integer
    Private _exponent As Integer

    'Solution values
    Private _numerator As String = String.Empty
    Private _denominator As String = String.Empty
    Private _wholeNumber As String = String.Empty

#End Region

#Region "Properties"

    Public Property Base() As Integer
        Get
            Return _base
        End Get
        Set(ByVal Value As Integer)
            _base = Value
        End Set
    End Property

    Public Property Exponent() As Integer
        Get
            Return _exponent
        End Get
        Set(ByVal Value As Integer)
            _exponent = Value
        End Set
    End Property

    Public Property Numerator() As String
        Get
            Return _numerator
        End Get
        Set(ByVal Value As String)
            _numerator = Value
        End Set
    End Property

    Public Property Denominator() As String
        Get
            Return _denominator
        End Get
        Set(ByVal Value As String)
            _denominator = Value
        End Set
    End Property

    Public Property WholeNumber() As String
        Get
            Return _wholeNumber
        End Get
        Set(ByVal Value As String)
            _wholeNumber = Value
        End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' An exponent of 0 gives the whole number 1. A negative exponent puts the base raised to the
    ''' exponent's absolute value under a numerator of 1, so 2 and -3 give 1/8; a denominator of
    ''' "1", as base 1 gives, collapses to the whole number 1. A positive exponent gives a whole
    ''' number with group separators in the current culture, so 10 and 3 give "1,000" under en-US.
    ''' Every whole-number result sets Numerator and Denominator to "0".
    ''' </summary>
    Public Sub CalculateSolution()
        If Exponent = 0 Then
            WholeNumber = CStr(1)
            Numerator = CStr(0)
            Denominator = CStr(0)
        Else
            Dim result As Double 'will be used as the calculation
            If Exponent < 0 Then
                'negative
                If Base < 0 Then 'negative base
                    'take it to the absolute value and make it negative after
                    result = -1 * System.Math.Pow(System.Math.Abs(Base), System.Math.Abs(Exponent))
                Else 'positive base
                    result = System.Math.Pow(Base, System.Math.Abs(Exponent))
                End If
                Denominator = CStr(result)
                If Denominator = CStr(1) Then
                    WholeNumber = CStr(1)
                    Denominator = CStr(0)
                    Numerator = CStr(0)
                Else
                    WholeNumber = CStr(0)
                    Numerator = CStr(1)
                End If
            Else
                'positive
                If Base < 0 Then
                    result = -1 * System.Math.Pow(System.Math.Abs(Base), Exponent)
                Else
                    result = System.Math.Pow(Base, Exponent)
                End If
                WholeNumber = result.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
                Denominator = CStr(0)
                Numerator = CStr(0)
            End If
        End If
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the stored digits independent of the user's locale, unlike
            ' the display formatting in CalculateSolution.
            writer.WriteAttributeString("base", Base.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("exponent", Exponent.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes by position, so it relies on base coming before exponent, as WriteXml
    ''' writes them. It does not recompute the solution strings.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            'read the base
            iterator.Current.MoveToFirstAttribute()
            Base = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            'read the exponent
            iterator.Current.MoveToNextAttribute()
            Exponent = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' Every field is an Integer or an immutable String, so a memberwise copy can change without
    ''' affecting the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'memberwise clone
        Return CType(Me.MemberwiseClone(), ExponentsValueSet)
    End Function

#End Region

End Class
