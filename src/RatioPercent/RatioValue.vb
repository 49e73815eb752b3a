' Holds one entry of a ratio exercise: a source Fraction plus its text forms (letter index, ratio,
' fraction, decimal and percent) and a hidden flag for each form. CalculateConversions derives
' every text form from Fraction, so Fraction must be set before it is called, and HideValues then
' picks which single form stays visible. WriteXml and ReadXml save and restore only the text forms
' and flags, not Fraction, so a loaded entry keeps its stored text and is not recalculated.
' ReadXml reads the attributes by position, so it depends on WriteXml's attribute order.
Imports ZallaLor.MathResourceStudio.Fractions
Imports ZallaLor.MathResourceStudio.Math

Namespace RatioPercent

    Public Class RatioValue

        ''' <summary>
        ''' The source numbers. Denominator is treated as the second part of the ratio, not the
        ''' whole: part-to-whole conversions add it to Numerator to get the whole.
        ''' </summary>
        Private _fraction As Fraction
        ''' <summary>
        ''' Display text set by CalculateConversions or by ReadXml. It is not updated automatically
        ''' when Fraction changes.
        ''' </summary>
        Private _indexValue, _ratioValue, _percentValue, _decimalValue As String
        Private _fractionValue As String
        ''' <summary>
        ''' A True flag marks a form as not displayed in the finished exercise; HideValues sets all
        ''' four.
        ''' </summary>
        Private _ratioHidden, _percentHidden, _decimalHidden, _fractionHidden As Boolean

        Public Property Fraction() As Fraction
            Get
                Return _fraction
            End Get
            Set(ByVal Value As Fraction)
                _fraction = Value
            End Set
        End Property

        Public Property IndexValue() As String
            Get
                Return _indexValue
            End Get
            Set(ByVal Value As String)
                _indexValue = Value
            End Set
        End Property

        Public Property RatioValue() As String
            Get
                Return _ratioValue
            End Get
            Set(ByVal Value As String)
                _ratioValue = Value
            End Set
        End Property

        Public Property PercentValue() As String
            Get
                Return _percentValue
            End Get
            Set(ByVal Value As String)
                _percentValue = Value
            End Set
        End Property

        Public Property DecimalValue() As String
            Get
                Return _decimalValue
            End Get
            Set(ByVal Value As String)
                _decimalValue = Value
            End Set
        End Property

        Public Property FractionValue() As String
            Get
                Return _fractionValue
            End Get
            Set(ByVal Value As String)
                _fractionValue = Value
            End Set
        End Property

        Public Property RatioHidden() As Boolean
            Get
                Return _ratioHidden
            End Get
            Set(ByVal Value As Boolean)
                _ratioHidden = Value
            End Set
        End Property

        Public Property PercentHidden() As Boolean
            Get
                Return _percentHidden
            End Get
            Set(ByVal Value As Boolean)
                _percentHidden = Value
            End Set
        End Property

        Public Property DecimalHidden() As Boolean
            Get
                Return _decimalHidden
            End Get
            Set(ByVal Value As Boolean)
                _decimalHidden = Value
            End Set
        End Property

        Public Property FractionHidden() As Boolean
            Get
                Return _fractionHidden
            End Get
            Set(ByVal Value As Boolean)
                _fractionHidden = Value
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Calculates the various forms of the ratio using the supplied fraction. 
        ''' </summary>
        ''' <param name="index">The letter index of the ratio.</param>
        ''' <param name="ratioAs">Determines how the value is calculated as. This 
        ''' enumeration can be part to whole or part to part.</param>
        ''' -----------------------------------------------------------------------------
        Public Sub CalculateConversions(ByVal index As Integer, ByVal ratioAs As RatioConversionsRatioAsEnumeration)

            ' calculate the ratio number
            IndexValue = GetLetterForNumber(index).ToLower(Globalization.CultureInfo.CurrentCulture) & "."

            ' One numeric value feeds both DecimalValue and PercentValue, so the two forms always
            ' agree.
            Dim value As Decimal

            ' calculate the fraction
            If ratioAs = RatioConversionsRatioAsEnumeration.PartToWhole Then

                ' Part to whole, e.g. a 3:2 ratio gives "3/5" and a value of 0.6.
                FractionValue = Fraction.Numerator & "/" & (Fraction.Denominator + Fraction.Numerator)
                value = Fraction.Numerator / (Fraction.Denominator + Fraction.Numerator)

            Else

                ' Part to part, e.g. 3:2 gives "3/2" and a value of 1.5.
                FractionValue = Fraction.Numerator & "/" & Fraction.Denominator
                value = Fraction.Numerator / Fraction.Denominator

            End If

            ' always have a colon as the ratio
            RatioValue = Fraction.Numerator & ":" & Fraction.Denominator

            ' calculate the decimal
            DecimalValue = CStr(Decimal.Round(value, 3))

            ' calculate the percent
            Dim temp As Decimal = Decimal.Round(value, 3) * 100

            ' ToInt32 truncates, so any tenths left in temp show up as a nonzero difference.
            ' Example: 1/3 rounds to 0.333, temp is 33.3 and tempInteger is 33, so the percent is
            ' "33.3" plus the symbol. For 0.6, temp is 60.0 with no remainder, so it is "60" plus
            ' the symbol, with no trailing ".0".
            Dim tempInteger As Integer = Decimal.ToInt32(temp)
            If temp - tempInteger > 0 Then
                ' Because value was rounded to three places before multiplying by 100, temp has at
                ' most one decimal digit, so this rounding only sets the shown precision.
                PercentValue = CStr(Decimal.Round(temp, 1)) & My.Resources.Resources.SymbolPercent
            Else
                PercentValue = CStr(tempInteger) & My.Resources.Resources.SymbolPercent
            End If

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sets the visibility of each value in the ratio.
        ''' </summary>
        ''' <param name="displayedValues">Enumeration that determines which part is 
        ''' visible in the completed exercise.</param>
        ''' -----------------------------------------------------------------------------
        Public Sub HideValues(ByVal displayedValues As RatioConversionsDisplayedValuesEnumeration)

            ' All four forms start hidden so that the case chosen below reveals exactly one. An
            ' enumeration value not listed here leaves all four hidden.
            PercentHidden = True
            DecimalHidden = True
            FractionHidden = True
            RatioHidden = True

            Select Case displayedValues
                Case RatioConversionsDisplayedValuesEnumeration.Percent : PercentHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Decimals : DecimalHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Fraction : FractionHidden = False
                Case RatioConversionsDisplayedValuesEnumeration.Ratio : RatioHidden = False

                Case RatioConversionsDisplayedValuesEnumeration.Mixed

                    ' Mixed picks the visible form at random for each entry. The cases cover 0 to
                    ' 3, and any other returned number leaves every form hidden.
                    Select Case GetRandomInteger(0, 4)
                        Case 0 : PercentHidden = False
                        Case 1 : DecimalHidden = False
                        Case 2 : FractionHidden = False
                        Case 3 : RatioHidden = False
                    End Select

            End Select


        End Sub

        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            ' A null writer is returned unchanged and nothing is written.
            If writer Is Nothing Then Return writer

            ' The attributes are written in a fixed order that ReadXml replays positionally.
            ' Adding or reordering attributes here requires the same change in ReadXml. Flags are
            ' written with CStr, as "True" or "False".
            writer.WriteStartElement("ratioValues")
            writer.WriteAttributeString("decimalHidden", CStr(_decimalHidden))
            writer.WriteAttributeString("decimalValue", _decimalValue)
            writer.WriteAttributeString("fractionHidden", CStr(_fractionHidden))
            writer.WriteAttributeString("fractionValue", _fractionValue)
            writer.WriteAttributeString("indexValue", _indexValue)
            writer.WriteAttributeString("percentHidden", CStr(_percentHidden))
            writer.WriteAttributeString("percentValue", _percentValue)
            writer.WriteAttributeString("ratioHidden", CStr(_ratioHidden))
            writer.WriteAttributeString("ratioValue", _ratioValue)
            writer.WriteEndElement()

            Return writer

        End Function

        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            ' The iterator must be positioned on a ratioValues element written by WriteXml.
            If iterator Is Nothing Then Exit Sub

            ' Attributes are read by position, not by name, in the same order WriteXml writes
            ' them. CBool converts the "True" and "False" text back to flags. Fraction is not
            ' read, so it keeps whatever value it already had.
            iterator.Current.MoveToFirstAttribute()
            _decimalHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _decimalValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _fractionHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _fractionValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _indexValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _percentHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _percentValue = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            _ratioHidden = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _ratioValue = iterator.Current.Value

        End Sub


    End Class

End Namespace
