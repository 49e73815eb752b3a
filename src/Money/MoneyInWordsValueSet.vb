' Holds one money-in-words exercise: an amount, a currency, a task and two phrasing flags. From
' these it derives a formatted currency string and an English wording. CalculateSolution fills
' Standard and Words from Number and Currency. NumberToWords splits the amount into whole units
' and hundredths, and IntegerValueToWords spells each part recursively; the two Conjunction flags
' only change the wording. WriteXml and ReadXml persist just Number and Task and rely on attribute
' order, so ReadXml does not restore Currency, the flags or the outputs.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace Money
    Public Class MoneyInWordsValueSet
        Implements ICloneable

        Public Sub New()

        End Sub

#Region " Properties "

        ''' <summary>
        ''' Stored as an Integer, but CalculateSolution compares it against
        ''' MoneyInWordsTaskEnumeration values; it is also written to the XML.
        ''' </summary>
        Private _task As Integer
        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(ByVal value As Integer)
                _task = value
            End Set
        End Property

        Private _number As Decimal
        Public Property Number() As Decimal
            Get
                Return _number
            End Get
            Set(ByVal value As Decimal)
                _number = value
            End Set
        End Property

        ''' <summary>
        ''' Standard and Words are outputs written by CalculateSolution, so any value set directly
        ''' is replaced on the next calculation.
        ''' </summary>
        Private _standard As String
        Public Property Standard() As String
            Get
                Return _standard
            End Get
            Set(ByVal value As String)
                _standard = value
            End Set
        End Property

        Private _words As String
        Public Property Words() As String
            Get
                Return _words
            End Get
            Set(ByVal value As String)
                _words = value
            End Set
        End Property

        ''' <summary>
        ''' When True, IntegerValueToWords puts "and" after "hundred" if the part below a hundred is
        ''' non-zero, so 305 gives "three hundred and five".
        ''' </summary>
        Private _conjunctionHundreds As Boolean
        Public Property ConjunctionHundreds() As Boolean
            Get
                Return _conjunctionHundreds
            End Get
            Set(ByVal value As Boolean)
                _conjunctionHundreds = value
            End Set
        End Property

        ''' <summary>
        ''' When True, NumberToWords joins the whole and fractional wordings with "and" instead of a
        ''' single space.
        ''' </summary>
        Private _conjunctionDecimals As Boolean
        Public Property ConjunctionDecimals() As Boolean
            Get
                Return _conjunctionDecimals
            End Get
            Set(ByVal value As Boolean)
                _conjunctionDecimals = value
            End Set
        End Property

        ''' <summary>
        ''' Set by CalculateSolution from Task: True for WordsToStandard and False for
        ''' StandardToWords; any other Task value leaves it as it was.
        ''' </summary>
        Private _solutionIsNumber As Boolean
        Public Property SolutionIsNumber() As Boolean
            Get
                Return _solutionIsNumber
            End Get
            Set(ByVal value As Boolean)
                _solutionIsNumber = value
            End Set
        End Property

        Private _currency As MoneyInWordsCurrencyEnumeration
        Public Property Currency() As MoneyInWordsCurrencyEnumeration
            Get
                Return _currency
            End Get
            Set(ByVal value As MoneyInWordsCurrencyEnumeration)
                _currency = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Rebuilds both outputs from the current Number, Currency and Task, so call it again after
        ''' changing any of them. Dollar and pound symbols go before the formatted number and the
        ''' euro symbol goes after it. A Currency outside the three cases leaves Standard unchanged.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim currencysymbol As String = String.Empty
            Select Case Me.Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    currencysymbol = My.Resources.SymbolCurrencyDollar
                    Me.Standard = currencysymbol & Math.Utilities.NumberToCurrencyFormat(Me.Number)
                Case MoneyInWordsCurrencyEnumeration.Euro
                    currencysymbol = My.Resources.SymbolCurrencyEuro
                    Me.Standard = Math.Utilities.NumberToCurrencyFormat(Me.Number) & currencysymbol
                Case MoneyInWordsCurrencyEnumeration.Pound
                    currencysymbol = My.Resources.SymbolCurrencyPound
                    Me.Standard = currencysymbol & Math.Utilities.NumberToCurrencyFormat(Me.Number)
            End Select

            Me.Words = NumberToWords(Me.Number)

            Select Case Me.Task
                Case MoneyInWordsTaskEnumeration.StandardToWords
                    Me.SolutionIsNumber = False
                Case MoneyInWordsTaskEnumeration.WordsToStandard
                    Me.SolutionIsNumber = True
            End Select
        End Sub

        ''' <summary>
        ''' Splits the amount into whole units (Fix truncates toward zero) and a fraction, then
        ''' spells each with its singular or plural unit word. For example, 1.01 in dollars gives 1
        ''' and 1 cent, producing "one dollar and one cent" when ConjunctionDecimals is True.
        ''' IntegerValueToWords ends its phrase with a space, which is why the unit word is appended
        ''' directly. Zero is spelled out here because IntegerValueToWords returns an empty string
        ''' for it.
        ''' </summary>
        Private Function NumberToWords(ByVal amount As Decimal) As String
            Dim decimals As Decimal
            Dim cents As Integer
            Dim dollars As Long
            Dim dollarPart As String
            Dim centPart As String
            Dim result As String = String.Empty

            dollars = CLng(Fix(amount))

            If (dollars = 0) Then
                dollarPart = "zero " & GetDollarsWord(False)
            ElseIf (dollars = 1) Then
                dollarPart = IntegerValueToWords(dollars) & GetDollarsWord(True)
            Else
                dollarPart = IntegerValueToWords(dollars) & GetDollarsWord(False)
            End If

            ' For a positive whole part, the fraction is below 1 and therefore below the divisor,
            ' so the remainder is exactly the fraction: 12.34 mod 12 is 0.34.
            If (dollars > 0) Then
                decimals = Decimal.Remainder(amount, dollars)
            Else
                decimals = amount
            End If

            ' CInt rounds to the nearest integer, with halves going to the even value, so a
            ' fraction of 0.345 becomes 34 cents.
            cents = CInt(decimals * 100)

            If (cents = 0) Then
                centPart = "zero " & GetCentsWord(False)
            ElseIf (cents = 1) Then
                centPart = IntegerValueToWords(cents) & GetCentsWord(True)
            Else
                centPart = IntegerValueToWords(cents) & GetCentsWord(False)
            End If

            If (Me.ConjunctionDecimals = True) Then
                result = dollarPart & " and " & centPart
            Else
                result = dollarPart & " " & centPart
            End If

            Return result
        End Function

        Private Function GetDollarsWord(ByVal singular As Boolean) As String
            Dim result As String = String.Empty

            Select Case Me.Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    If (singular = True) Then
                        result = "dollar"
                    Else
                        result = "dollars"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Euro
                    If (singular = True) Then
                        result = "euro"
                    Else
                        result = "euros"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Pound
                    If (singular = True) Then
                        result = "pound"
                    Else
                        result = "pounds"
                    End If
            End Select

            Return result
        End Function

        Private Function GetCentsWord(ByVal singular As Boolean) As String
            Dim result As String = String.Empty

            Select Case Me.Currency
                Case MoneyInWordsCurrencyEnumeration.Dollar
                    If (singular = True) Then
                        result = "cent"
                    Else
                        result = "cents"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Euro
                    If (singular = True) Then
                        result = "cent"
                    Else
                        result = "cents"
                    End If
                Case MoneyInWordsCurrencyEnumeration.Pound
                    If (singular = True) Then
                        result = "penny"
                    Else
                        result = "pence"
                    End If
            End Select

            Return result
        End Function

        ''' <summary>
        ''' Spells a whole number in English by choosing its magnitude band and recursing on the
        ''' quotient and remainder for that band, with a space after every word. For example, 1234
        ''' becomes "one " &amp; "thousand " &amp; the wording of 234. Zero yields an empty string,
        ''' so zero remainders add nothing. Values above the trillions band come back as plain
        ''' digits.
        ''' </summary>
        Private Function IntegerValueToWords(ByVal amount As Long) As String
            Dim ones As String()
            Dim tens As String()
            Dim divisor As Integer
            Dim divider As String
            Dim numberstring As String

            Const MIN_ONES As Long = 1
            Const MAX_ONES As Long = 19

            Const MIN_TENS As Long = 20
            Const MAX_TENS As Long = 99

            Const MIN_HUNDREDS As Long = 100
            Const MAX_HUNDREDS As Long = 999

            Const MIN_THOUSANDS As Long = 1000
            Const MAX_THOUSANDS As Long = 999999

            Const MIN_MILLIONS As Long = 1000000
            Const MAX_MILLIONS As Long = 999999999

            Const MIN_BILLIONS As Long = 1000000000
            Const MAX_BILLIONS As Long = 999999999999

            Const MIN_TRILLIONS As Long = 1000000000000
            Const MAX_TRILLIONS As Long = 999999999999999

            Select Case amount
                Case 0
                    Return String.Empty

                Case (MIN_ONES) To (MAX_ONES)
                    ones = New String() {"one", "two", "three", "four", "five", "six", "seven", "eight", _
                                      "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", _
                                      "sixteen", "seventeen", "eighteen", "nineteen"}
                    ' The array is zero-based, so 1 maps to index 0 and 19 to index 18.
                    Return ones(CInt(amount - 1)) + " "

                Case MIN_TENS To (MAX_TENS)
                    tens = New String() {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
                    ' Index into tens: for 47, 47 / 10 is 4.7, truncated to 4, minus 2 gives 2,
                    ' which is "forty".
                    divisor = (CInt(Fix(amount / 10)) - 2)
                    numberstring = CStr(amount)

                    divider = String.Empty
                    ' The second digit decides the joiner. 47 gets a hyphen followed by "seven ",
                    ' while 40 gets a space and the recursive call on 0 adds nothing, giving
                    ' "forty ".
                    If (numberstring.Substring(1, 1) <> "0") Then
                        divider = "-"
                    Else
                        divider = " "
                    End If

                    Return tens(divisor) & divider & IntegerValueToWords(amount Mod 10)

                Case MIN_HUNDREDS To (MAX_HUNDREDS)
                    ' The "and" is added only when something follows the hundreds, so 300 stays
                    ' "three hundred " whatever the flag is.
                    If (Me.ConjunctionHundreds = True) AndAlso (amount Mod MIN_HUNDREDS <> 0) Then
                        Return IntegerValueToWords(amount \ MIN_HUNDREDS) & "hundred and " & _
                                                   IntegerValueToWords(amount Mod MIN_HUNDREDS)
                    Else
                        Return IntegerValueToWords(amount \ MIN_HUNDREDS) & "hundred " & _
                                                   IntegerValueToWords(amount Mod MIN_HUNDREDS)
                    End If

                Case (MIN_THOUSANDS) To (MAX_THOUSANDS)
                    Return IntegerValueToWords(amount \ MIN_THOUSANDS) & "thousand " & _
                                               IntegerValueToWords(amount Mod MIN_THOUSANDS)

                Case (MIN_MILLIONS) To (MAX_MILLIONS)
                    Return IntegerValueToWords(amount \ MIN_MILLIONS) & "million " & _
                                               IntegerValueToWords(amount Mod MIN_MILLIONS)

                Case (MIN_BILLIONS) To (MAX_BILLIONS)
                    Return IntegerValueToWords(amount \ MIN_BILLIONS) & "billion " & _
                                               IntegerValueToWords(amount Mod MIN_BILLIONS)

                Case (MIN_TRILLIONS) To (MAX_TRILLIONS)
                    Return IntegerValueToWords(amount \ MIN_TRILLIONS) & "trillion " & _
                                               IntegerValueToWords(amount Mod MIN_TRILLIONS)

                Case Else
                    Return CStr(amount)
            End Select
        End Function

        ''' <summary>
        ''' Writes a single valueSet element with number and task as invariant-culture attributes.
        ''' Nothing is written for a null writer, and the same writer is returned to the caller.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If (writer IsNot Nothing) Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("number", Me.Number.ToString(CultureInfo.InvariantCulture()))
                writer.WriteAttributeString("task", Me.Task.ToString(CultureInfo.InvariantCulture()))
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name: the first must be the number and the second
        ''' the task, matching the order WriteXml writes them. The iterator's current navigator is
        ''' left moved onto the attributes.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If (iterator IsNot Nothing) Then
                iterator.Current.MoveToFirstAttribute()
                Me.Number = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Task = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

#End Region

#Region " IClonable "

        ''' <summary>
        ''' A shallow copy is independent of the source because every field is a value type or an
        ''' immutable string.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MoneyInWordsValueSet)
        End Function

#End Region

    End Class
End Namespace
