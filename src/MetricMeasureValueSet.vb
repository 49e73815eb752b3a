' Pairs an original and a converted metric unit and produces question and solution text for a
' conversion between them. CalculateSolution takes the difference of the two units' levels and
' turns it into a power of ten. It scales the original value into the converted unit, then calls
' FormatValues to build the strings. WriteXml and ReadXml store the two units in a fixed order
' inside one element.
Imports ZallaLor.MathResourceStudio.Math

Public Class MetricMeasureValueSet
    Implements ICloneable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Both units start as new instances, so CalculateSolution and FormatValues can read them
    ''' without a null check unless a caller assigns Nothing.
    ''' </summary>
    Private _originalUnit As New MetricMeasuresUnit
    Public Property OriginalUnit() As MetricMeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MetricMeasuresUnit
    Public Property ConvertedUnit() As MetricMeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MetricMeasuresUnit)
            _convertedUnit = value
        End Set
    End Property


    Private _formattedSolution As String
    Public Property FormattedSolution() As String
        Get
            Return _formattedSolution
        End Get
        Set(ByVal Value As String)
            _formattedSolution = Value
        End Set
    End Property

    Private _formattedQuestion As String
    Public Property FormattedQuestion() As String
        Get
            Return _formattedQuestion
        End Get
        Set(ByVal Value As String)
            _formattedQuestion = Value
        End Set
    End Property

    Public Sub CalculateSolution()
        ' With an empty original abbreviation both strings become the fixed text and no conversion
        ' takes place, leaving ConvertedUnit.Value as it was.
        If Me.OriginalUnit.Abbreviation = String.Empty Then
            Me.FormattedSolution = "No Unit"
            Me.FormattedQuestion = "No Unit"
            Exit Sub
        End If

        ' Example: original level 3 and converted level 0 give 3 steps and a multiplier of 1000,
        ' so an original value of 2.5 yields 2500; swapping the levels gives -3 and 0.0025.
        Dim selectedUnitWeight As Integer = Me.OriginalUnit.Level - Me.ConvertedUnit.Level
        Dim multiplier As Decimal

        multiplier = GetMultiplier(selectedUnitWeight)
        Me.ConvertedUnit.Value = Me.OriginalUnit.Value * multiplier
        Me.FormatValues()
    End Sub

    Public Sub FormatValues()
        FormattedQuestion = Math.Utilities.NumberToCurrentCultureFormat(Me.OriginalUnit.Value) & " " & OriginalUnit.Abbreviation
        ' Trailing zeros are stripped only from the solution, and unlike the question the solution
        ' carries no abbreviation.
        Dim convertedValue As Decimal = Math.Utilities.RemoveTrailingZerosInDecimal(ConvertedUnit.Value)
        Me.FormattedSolution = Math.Utilities.NumberToCurrentCultureFormat(convertedValue)
    End Sub

    ''' <summary>
    ''' Maps a step count to 10 raised to that count for -6 through 6 and for -9 and 9; any other
    ''' count falls through to Return Nothing, which as a Decimal is zero, so the converted value
    ''' becomes zero.
    ''' </summary>
    Private Shared Function GetMultiplier(ByVal steps As Integer) As Decimal
        Select Case steps
            Case -9
                Return 1 / 1000000000
            Case -6
                Return 1 / 1000000
            Case -5
                Return 1 / 100000
            Case -4
                Return 1 / 10000
            Case -3
                Return 1 / 1000
            Case -2
                Return 1 / 100
            Case -1
                Return 1 / 10
            Case 0
                Return 1
            Case 1
                Return 10
            Case 2
                Return 100
            Case 3
                Return 1000
            Case 4
                Return 10000
            Case 5
                Return 100000
            Case 6
                Return 1000000
            Case 9
                Return 1000000000
        End Select
        Return Nothing
    End Function

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer = Me.OriginalUnit.WriteXml(writer)
            writer = Me.ConvertedUnit.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Expects the iterator to sit before the two unit elements; each MoveNext advances to
            ' the next one, original first and converted second, matching WriteXml.
            iterator.MoveNext()
            Me.OriginalUnit.ReadXml(iterator)
            iterator.MoveNext()
            Me.ConvertedUnit.ReadXml(iterator)
        End If
    End Sub

    Public Function Clone() As Object _
      Implements ICloneable.Clone
        ' The copy gets its own units, so editing or calculating the copy leaves this instance's
        ' values unchanged.
        Dim clonedSet As MetricMeasureValueSet = CType(MemberwiseClone(), MetricMeasureValueSet)
        clonedSet.OriginalUnit = CType(OriginalUnit.Clone, MetricMeasuresUnit)
        clonedSet.ConvertedUnit = CType(ConvertedUnit.Clone, MetricMeasuresUnit)
        Return clonedSet
    End Function

End Class
