' Holds the numbers for one percent exercise: the percent, the base number and the solution worked
' out from them. It also stores whether values show as currency, which value is hidden and in what
' style, and the widest label widths for multi-column layout. CalculateSolution sets Solution from
' the other two. The Acquire methods format each value for display in the current culture.
' WriteXml and ReadXml store the values as attributes of a valueSet element in invariant culture.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

Public Class PercentAdvancedValueSet
    Implements ICloneable

#Region "Widths for multi-column layout calculations"
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer
#End Region

#Region "Exercise values"
    Private _number As Decimal
    Private _percent As Decimal
    Private _solution As Decimal
    Private _currency As Boolean
#End Region

#Region "Value Set Properties"

    ''' <summary>
    ''' Draw passes HiddenValueStyle to DrawHiddenValue; HiddenValue picks the hidden value by the
    ''' 0, 1, 2 scheme used in PercentAdvancedExercise.
    ''' </summary>
    Private _hiddenValueStyle, _hiddenValue As Integer

    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property


    Public Property Percent() As Decimal
        Get
            Return _percent
        End Get
        Set(ByVal value As Decimal)
            _percent = value
        End Set
    End Property

    Public Property Solution() As Decimal
        Get
            Return _solution
        End Get
        Set(ByVal value As Decimal)
            _solution = value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            _hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As Integer)
            _hiddenValue = value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return _widestPercent
        End Get
        Set(ByVal value As Integer)
            _widestPercent = value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return _widestNumber
        End Get
        Set(ByVal value As Integer)
            _widestNumber = value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return _widestAnswer
        End Get
        Set(ByVal value As Integer)
            _widestAnswer = value
        End Set
    End Property

#End Region

    Public Sub CalculateSolution()
        ' Because 0.01 is a Double literal, the product is worked out in Double and then turned
        ' back into Decimal by CDec; for example, Percent 15 and Number 80 give 0.15, and Solution
        ' 12.
        Dim pct As Decimal = CDec(Me.Percent * 0.01)
        Me.Solution = pct * Me.Number
    End Sub

    Public Function AcquireFormattedNumericValue() As String
        If Me.Currency Then
            ' The C2 format shows the current culture's currency symbol and rounds to two
            ' decimals.
            Return Me.Number.ToString("C2", CultureInfo.CurrentCulture)
        Else
            ' This custom format keeps up to 29 decimal places and drops trailing zeros; for
            ' example, 12.50 becomes "12.5" and 80 becomes "80".
            Return Me.Number.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function AcquireFormattedPercent() As String
        Dim f As String
        ' Percent is always formatted with no currency
        f = Utilities.NumberToCurrentCultureFormat(Me.Percent) & "%"
        Return f
    End Function

    Public Function AcquireFormattedSolution() As String
        If Me.Currency Then
            Return Me.Solution.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Me.Solution.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

    ' export to XML
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture makes the stored numbers read back the same whatever the machine's
            ' regional settings are.
            writer.WriteAttributeString("number", Me.Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Me.Percent.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution.ToString(CultureInfo.InvariantCulture))
            ' CStr on a Boolean writes "True" or "False", which CBool in ReadXml accepts.
            writer.WriteAttributeString("currency", CStr(Me.Currency))
            writer.WriteAttributeString("hiddenValue", Me.HiddenValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ' read from XML
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' The attributes are read by position, not by name, so they must stay in the order
            ' WriteXml writes them: number, percent, solution, currency, hiddenValue. The
            ' iterator's current node must already be the valueSet element.
            iterator.Current.MoveToFirstAttribute()
            Me.Number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Percent = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Solution = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Currency = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.HiddenValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is a Decimal, Integer or Boolean value.
        Return CType(Me.MemberwiseClone, PercentAdvancedValueSet)
    End Function
End Class
