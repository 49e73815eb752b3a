''' <summary>
''' Holds one percent problem, made up of a whole-number percent and a whole-number base value, and
''' computes their product as the solution. It formats all three values with the current culture and
''' saves or loads them as attributes of a valueSet XML element. HiddenValue selects which of the
''' three an exercise conceals, and Currency switches the base value and solution to currency text.
''' </summary>
Public Class PercentBasicValueSet
    Implements System.ICloneable
    Private _numericValue As Integer
    Private _percent As Integer
    ''' <summary>
    ''' Double because the product can be fractional: 15% of 30 is 4.5.
    ''' </summary>
    Private _solution As Double
    Private _currency As Boolean
    Private _hiddenValueStyle As Integer
    ''' <summary>
    ''' 0 hides the percent, 1 the number, 2 the solution.
    ''' </summary>
    Private _hiddenValue As Integer
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer

#Region "Public Properties"
    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property

    Public Property Percent() As Integer
        Get
            Return _percent
        End Get
        Set(ByVal value As Integer)
            _percent = value
        End Set
    End Property

    Public Property Solution() As Double
        Get
            Return _solution
        End Get
        Set(ByVal value As Double)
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
        ' Multiplying by 0.01 turns the percent into a fraction: Percent 25 and NumericValue 80
        ' give 0.25 * 80 = 20.
        Dim asPercent As Double = Me.Percent * 0.01
        Dim calculatedSolution As Double = asPercent * Me.NumericValue
        Me.Solution = calculatedSolution
    End Sub

    Public Function FormattedNumericValue() As String
        If Currency Then
            ' C2 is the culture's currency format with two decimals; n0 below adds group
            ' separators and no decimals, so 1234 shows as "1,234" in en-US.
            Return NumericValue.ToString("C2", System.Globalization.CultureInfo.CurrentCulture)
        Else
            Return NumericValue.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
        End If

    End Function

    Public Function FormattedPercent() As String
        ' The percent sign is appended after culture grouping: 1500 gives "1,500%" in en-US.
        Return Percent.ToString("n0", System.Globalization.CultureInfo.CurrentCulture) + "%"
    End Function

    Public Function FormattedSolution() As String
        If Currency Then
            Return Solution.ToString("C2", System.Globalization.CultureInfo.CurrentCulture)
        Else
            ' The pattern drops trailing zeros and an unneeded decimal point: 20 shows as "20",
            ' 4.5 as "4.5".
            Return Solution.ToString("0.#############################", System.Globalization.CultureInfo.CurrentCulture)
        End If

    End Function

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A null writer is returned as is with nothing written.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numericValue", NumericValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Percent.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' The Boolean becomes "True" or "False", which the CType in ReadXml converts back.
            writer.WriteAttributeString("currency", Currency)
            writer.WriteAttributeString("hiddenValue", HiddenValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so they must come in the order
            ' WriteXml writes them.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = ZallaLor.MathResourceStudio.Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Percent = ZallaLor.MathResourceStudio.Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Solution is restored as saved, not recomputed from the other two values.
            Me.Solution = System.Double.Parse(iterator.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
            iterator.Current.MoveToNextAttribute()
            Me.Currency = CType(iterator.Current.Value, Boolean)
            iterator.Current.MoveToNextAttribute()
            Me.HiddenValue = ZallaLor.MathResourceStudio.Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type, so the shallow copy is fully independent.
        Return Me.MemberwiseClone()
    End Function

End Class
