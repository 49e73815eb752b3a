' Holds one exercise of a number-notation drill: a decimal Number and a Task string naming the
' conversion being asked for. CalculateSolution must be called after Number and Task are set. It
' builds the standard, words, expanded and place-value forms through the private helpers, then
' copies one of them into Solution and ExpandedSolution according to Task. WriteXml and ReadXml
' store only Number and Task, so an instance loaded from XML needs CalculateSolution again before
' its derived properties hold values. Clone gives a field-by-field copy.
Option Strict On
Option Explicit On

Imports System.Text

Public Class ExpandedNotationValueSet

    Implements ICloneable

    ''' <summary>
    ''' Empty by default, which matches no case in CalculateSolution, so Solution, ExpandedSolution
    ''' and SolutionIsNumber keep their previous values until a known task is set.
    ''' </summary>
    Private _task As String = String.Empty
    Private _number As Decimal
    Private _standard As String
    Private _words As String
    Private _expanded As String
    Private _placeValue As String
    Private _solution As String
    Private _numberSolution As String
    Private _expandedSolution As String
    ''' <summary>
    ''' True when the answer for the task is the standard numeral (the tasks ending in Standard),
    ''' and false when the answer is words, expanded or place-value text.
    ''' </summary>
    Private _solutionIsNumber As Boolean

    ''' <summary>
    ''' Expected to be one of the six exact strings tested in CalculateSolution; any other value is
    ''' stored but produces no answer.
    ''' </summary>
    Public Property Task() As String
        Get
            Return Me._task
        End Get
        Set(ByVal Value As String)
            Me._task = Value
        End Set
    End Property

    Public Property Number() As Decimal
        Get
            Return Me._number
        End Get
        Set(ByVal Value As Decimal)
            Me._number = Value
        End Set
    End Property

    Public Property Standard() As String
        Get
            Return Me._standard
        End Get
        Set(ByVal Value As String)
            Me._standard = Value
        End Set
    End Property

    Public Property Words() As String
        Get
            Return Me._words
        End Get
        Set(ByVal Value As String)
            Me._words = Value
        End Set
    End Property

    Public Property Expanded() As String
        Get
            Return Me._expanded
        End Get
        Set(ByVal Value As String)
            Me._expanded = Value
        End Set
    End Property

    Public Property PlaceValue() As String
        Get
            Return Me._placeValue
        End Get
        Set(ByVal Value As String)
            Me._placeValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The answer for the current task: the standard numeral for the three tasks ending in
    ''' Standard, otherwise the same text as ExpandedSolution.
    ''' </summary>
    Public Property Solution() As String
        Get
            Return Me._solution
        End Get
        Set(ByVal Value As String)
            Me._solution = Value
        End Set
    End Property

    Public Property NumberSolution() As String
        Get
            Return Me._numberSolution
        End Get
        Set(ByVal Value As String)
            Me._numberSolution = Value
        End Set
    End Property

    ''' <summary>
    ''' For each of the six tasks this holds the non-standard representation involved, whichever
    ''' direction the task runs, so it can be shown alongside a numeric answer.
    ''' </summary>
    Public Property ExpandedSolution() As String
        Get
            Return Me._expandedSolution
        End Get
        Set(ByVal Value As String)
            Me._expandedSolution = Value
        End Set
    End Property

    Public Property SolutionIsNumber() As Boolean
        Get
            Return Me._solutionIsNumber
        End Get
        Set(ByVal Value As Boolean)
            Me._solutionIsNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes all four representations from Number on every call, so it must run again after
    ''' Number changes; the Select only chooses which of them become the answer. NumberSolution is
    ''' the standard form whatever the task.
    ''' </summary>
    Public Sub CalculateSolution()

        ' Standard is formatted for the current culture by a shared utility, so its separators can
        ' differ from the invariant text that WriteXml writes.
        Standard = Math.Utilities.NumberToCurrentCultureFormat(Me.Number)
        Words = NumberToWords(Me.Number)
        Expanded = AcquireExpanded(Me.Number)
        Me.PlaceValue = AcquirePlaceValue(Me.Number)
        NumberSolution = Standard

        ' Each pair of cases shares one representation. 'Standard to X' answers with X as text,
        ' while 'X to Standard' answers with the numeral and keeps X in ExpandedSolution as the
        ' prompt side. An unmatched Task leaves the three answer properties untouched.
        Select Case Me.Task

            Case "Standard to Words"
                Me.ExpandedSolution = Words
                Me.Solution = Words
                Me.SolutionIsNumber = False

            Case "Words to Standard"
                Me.ExpandedSolution = Words
                Me.Solution = Standard
                Me.SolutionIsNumber = True

            Case "Standard to Expanded"
                Me.ExpandedSolution = Expanded
                Me.Solution = Expanded
                Me.SolutionIsNumber = False

            Case "Expanded to Standard"
                Me.ExpandedSolution = Expanded
                Me.Solution = Standard
                Me.SolutionIsNumber = True

            Case "Standard to Place Value"
                Me.ExpandedSolution = Me.PlaceValue
                Me.Solution = Me.PlaceValue
                Me.SolutionIsNumber = False

            Case "Place Value to Standard"
                Me.ExpandedSolution = Me.PlaceValue
                Me.Solution = Standard
                Me.SolutionIsNumber = True

        End Select

    End Sub

    ''' <summary>
    ''' Splits the number into its whole part and its fraction, spells each with IntegerValueToWords
    ''' and joins them with 'and'. For example, 12.25 gives the whole part 12 and the fraction 0.25.
    ''' Its string '0.25' has length 4, so 25 is spelled as hundredths: 'twelve and twenty-five
    ''' hundredths'.
    ''' </summary>
    Private Function NumberToWords(ByVal number As Decimal) As String

        Dim integerPart As Long = CLng(Fix(number))
        Dim integerPartInWords As String = IntegerValueToWords(integerPart)
        Dim decimalPart As Decimal
        ' For a positive whole part, Mod leaves the fraction (12.25 Mod 12 = 0.25). When the whole
        ' part is zero, the number already is the fraction, and the Else branch avoids Mod by
        ' zero. Negative numbers also take the Else branch, so their fraction is never positive
        ' and no fraction words are added.
        If integerPart > 0 Then
            decimalPart = number Mod integerPart
        Else
            decimalPart = number
        End If
        Dim decimalPartInWords As String = String.Empty
        Dim decimalString As String

        If decimalPart > 0 Then
            ' The fraction's digit count is read from the length of its culture-formatted text:
            ' '0.5' is 3, '0.25' is 4 and '0.125' is 5. Longer fractions match no case and are
            ' dropped, and a trailing zero kept in the decimal's scale, as in 0.50, counts as a
            ' digit.
            decimalString = CStr(decimalPart)
            Select Case decimalString.Length
                Case 3
                    decimalPartInWords = decimalPartInWords & IntegerValueToWords(Convert.ToInt64(decimalPart * 10))
                    ' Words from IntegerValueToWords end with a space, so a numerator of 1 reads
                    ' 'one ' and takes the singular unit: 0.1 gives 'one tenth', while 0.3 gives
                    ' 'three tenths'.
                    If decimalPartInWords.Substring(0, 3) = "one" Then
                        decimalPartInWords = decimalPartInWords & "tenth"
                    Else
                        decimalPartInWords = decimalPartInWords & "tenths"
                    End If
                Case 4
                    decimalPartInWords = decimalPartInWords & IntegerValueToWords(Convert.ToInt64(decimalPart * 100))
                    If decimalPartInWords.Substring(0, 3) = "one" Then
                        decimalPartInWords = decimalPartInWords & "hundredth"
                    Else
                        decimalPartInWords = decimalPartInWords & "hundredths"
                    End If
                Case 5
                    decimalPartInWords = decimalPartInWords & IntegerValueToWords(Convert.ToInt64(decimalPart * 1000))
                    ' Here the comparison is exact rather than a prefix test, because numerators
                    ' 100 to 199 start with 'one hundred'. So 0.125 becomes 'one hundred
                    ' twenty-five thousandths', and only a numerator of exactly 1 is singular.
                    If decimalPartInWords = "one " Then
                        decimalPartInWords = decimalPartInWords & "thousandth"
                    Else
                        decimalPartInWords = decimalPartInWords & "thousandths"
                    End If
            End Select
        End If

        Dim value As String = String.Empty
        ' The integer words keep their trailing space, so 'and ' falls between the two parts
        ' correctly. Zero yields an empty string because both parts are empty.
        If integerPartInWords = String.Empty Then
            value = decimalPartInWords
        ElseIf decimalPartInWords = String.Empty Then
            value = integerPartInWords
        Else
            value = integerPartInWords & "and " & decimalPartInWords
        End If

        Return value

    End Function

    ''' <summary>
    ''' Spells a non-negative whole number recursively. It peels off the largest group (trillion,
    ''' billion, million, thousand, hundred) and spells the quotient and the remainder with this
    ''' same function. Every word is followed by a space, which the callers rely on when appending
    ''' units or 'and'. Zero gives an empty string, so a zero remainder adds nothing: 3000 becomes
    ''' 'three thousand '.
    ''' </summary>
    Private Function IntegerValueToWords(ByVal number As Long) As String
        '' the standard function to convert number to words
        Dim one_To_Nineteen() As String = {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", _
                                           "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", _
                                           "sixteen", "seventeen", "eighteen", "nineteen"}
        Dim multiple_Of_Ten() As String = {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", _
                                         "ninety"}
        Dim index As Integer
        Dim num As String
        Dim hyphen As String = String.Empty

        Select Case number
            Case 0 : Return String.Empty
            Case 1 To 19 : Return one_To_Nineteen(CType(number - 1, Integer)) & " "
            ' For 45 the index is 4 - 2 = 2, which selects 'forty', and the nonzero units digit
            ' selects a hyphen, giving 'forty-' plus 'five '. For 40 the remainder spells as empty
            ' and a space is used instead, giving 'forty '.
            Case 20 To 99
                ' Get the number to index the array
                index = CType(Fix(number / 10), Integer) - 2
                ' convert to string
                num = CStr(number)
                If num.Substring(1, 1) <> "0" Then
                    hyphen = "-"
                Else
                    hyphen = " "
                End If
                ' start searching in multiple_Of_Ten index 0 <-->twenty
                Return multiple_Of_Ten(index) & hyphen & IntegerValueToWords(number Mod 10)
            ' 345 becomes 'three ' + 'hundred ' + 'forty-five '.
            Case 100 To 999 : Return IntegerValueToWords(number \ 100) & "hundred " & _
            IntegerValueToWords(number Mod 100)
            Case 1000 To 999999 : Return IntegerValueToWords(number \ 1000) & "thousand " & _
                       IntegerValueToWords(number Mod 1000)
            Case 1000000 To 999999999 : Return IntegerValueToWords(number \ 1000000) & "million " & _
                 IntegerValueToWords(number Mod 1000000)
            Case 1000000000 To 999999999999 : Return IntegerValueToWords(number \ 1000000000L) & "billion " & _
                IntegerValueToWords(number Mod 1000000000L)
            Case 1000000000000 To 999999999999999 : Return IntegerValueToWords(number \ 1000000000000L) & "trillion " & _
                   IntegerValueToWords(number Mod 1000000000000L)
        End Select

        ' Reached only for negative values or values of a quadrillion and above, which come back
        ' as plain digits with no trailing space.
        Return CStr(number)

    End Function

    ''' <summary>
    ''' Each pass takes the largest place that the remaining value reaches, appends the digit times
    ''' that place and subtracts it. Zero digits therefore take no pass, and the pass count taken
    ''' from the digit count is an upper bound. For 305.2 the four passes give 300, 5, 0.2 and
    ''' nothing, producing '300 + 5 + 0.2'.
    ''' </summary>
    Private Shared Function AcquireExpanded(ByVal number As Decimal) As String
        'goes backwards from trillions to thousandths adding numbers to the string builder
        'then converts the string builder to a string

        Dim count As Integer
        Dim integerPart As Decimal
        Dim decimalPart As Decimal
        Dim decimalPartAsString As String = String.Empty
        Dim numberAsString As String = String.Empty
        Dim index As Integer
        Dim decimalIndex As Integer
        Dim expanded As New StringBuilder
        Dim expandedString As String

        ' The pass count is the text length less one for a '.' decimal point. CStr uses the
        ' current culture, so where the separator is not '.' the count is one higher, which only
        ' adds a pass that finds nothing.
        numberAsString = CStr(number)
        index = numberAsString.Length
        decimalIndex = numberAsString.IndexOf("."c)
        If decimalIndex <> -1 Then
            index -= 1
        End If

        For count = 0 To index - 1
            Select Case number
                ' This top bucket takes the whole count of trillions, so a number of ten trillion
                ' or more yields one leading term rather than one term per digit.
                Case Is >= 1000000000000
                    integerPart = CType(Fix(number / 1000000000000), Integer) : decimalPart = integerPart * 1000000000000

                Case Is >= 100000000000
                    integerPart = CType(Fix(number / 100000000000), Integer) : decimalPart = integerPart * 100000000000

                Case Is >= 10000000000
                    integerPart = CType(Fix(number / 10000000000), Integer) : decimalPart = integerPart * 10000000000

                Case Is >= 1000000000
                    integerPart = CType(Fix(number / 1000000000), Integer) : decimalPart = integerPart * 1000000000

                Case Is >= 100000000
                    integerPart = CType(Fix(number / 100000000), Integer) : decimalPart = integerPart * 100000000

                Case Is >= 10000000
                    integerPart = CType(Fix(number / 10000000), Integer) : decimalPart = integerPart * 10000000

                Case Is >= 1000000
                    integerPart = CType(Fix(number / 1000000), Integer) : decimalPart = integerPart * 1000000

                Case Is >= 100000
                    integerPart = CType(Fix(number / 100000), Integer) : decimalPart = integerPart * 100000

                Case Is >= 10000
                    integerPart = CType(Fix(number / 10000), Integer) : decimalPart = integerPart * 10000

                Case Is >= 1000
                    integerPart = CType(Fix(number / 1000), Integer) : decimalPart = integerPart * 1000

                Case Is >= 100
                    integerPart = CType(Fix(number / 100), Integer) : decimalPart = integerPart * 100

                Case Is >= 10
                    integerPart = CType(Fix(number / 10), Integer) : decimalPart = integerPart * 10

                Case Is >= 1
                    integerPart = CType(Fix(number), Integer) : decimalPart = integerPart * 1

                Case Is >= 0.1D
                    ' The 0.1 literal is a Double, so the product is converted back to Decimal.
                    ' For example, a remaining 0.27 gives temp 2.7, digit 2 and term 0.2, leaving
                    ' 0.07 for the hundredths case.
                    Dim temp As Decimal = number * 10 : integerPart = Fix(temp) : decimalPart = CType(integerPart * 0.1, Decimal)

                Case Is >= 0.01D
                    Dim temp As Decimal = number * 100 : integerPart = Fix(temp) : decimalPart = CType(integerPart * 0.01, Decimal)

                Case Is >= 0.001D
                    Dim temp As Decimal = number * 1000 : integerPart = Fix(temp) : decimalPart = CType(integerPart * 0.001, Decimal)

                ' Once the remainder is zero or below a thousandth, the remaining passes add nothing.
                Case Else
                    decimalPart = 0

            End Select

            ' Skipping zero terms keeps the passes that reach Case Else from adding ' + 0'.
            If decimalPart <> 0 Then
                decimalPartAsString = Math.Utilities.NumberToCurrentCultureFormat(decimalPart)
                expanded.Append(" + " & decimalPartAsString)
                number -= decimalPart
            End If
        Next

        expandedString = expanded.ToString()

        ' Every term starts with ' + ', so dropping the first three characters removes the leading
        ' separator. Zero or a negative number leaves the builder empty, and the empty string is
        ' returned.
        If expandedString.Length > 1 Then
            If expandedString.Substring(1, 1) = "+" Then
                expandedString = expandedString.Substring(3)
            End If
        End If
        Return expandedString

    End Function

    ''' <summary>
    ''' Uses the same largest-place-first walk as AcquireExpanded, but each term is the digit
    ''' followed by its place name, singular when the digit is 1. For example, 305.2 gives '3
    ''' hundreds + 5 ones + 2 tenths', and 1000 gives '1 thousand'.
    ''' </summary>
    Private Shared Function AcquirePlaceValue(ByVal number As Decimal) As String
        'goes backwards from trillions to thousandths adding numbers to the string builder
        'then converts the string builder to a string

        Dim count As Integer
        Dim integerPart As Decimal
        Dim numberAsString As String = String.Empty
        Dim decimalIndex As Integer
        Dim returnValue As String = String.Empty
        Dim placeValueName As String = String.Empty
        Dim index As Integer

        numberAsString = CStr(number)
        index = numberAsString.Length
        decimalIndex = numberAsString.IndexOf("."c)
        If decimalIndex <> -1 Then
            index -= 1
        End If

        For count = 0 To index - 1
            Select Case number
                ' As in AcquireExpanded, this bucket counts all the trillions, so the digit shown
                ' can exceed 9 for ten trillion or more.
                Case Is >= 1000000000000
                    integerPart = CType(Fix(number / 1000000000000), Integer)
                    number -= (integerPart * 1000000000000)
                    placeValueName = If(integerPart = 1, "trillion", "trillions")

                Case Is >= 100000000000
                    integerPart = CType(Fix(number / 100000000000), Integer)
                    number -= (integerPart * 100000000000)
                    placeValueName = If(integerPart = 1, "hundred " & "billion", "hundred " & "billions")

                Case Is >= 10000000000
                    integerPart = CType(Fix(number / 10000000000), Integer)
                    number -= (integerPart * 10000000000)
                    placeValueName = If(integerPart = 1, "ten " & "billion", "ten " & "billions")

                Case Is >= 1000000000
                    integerPart = CType(Fix(number / 1000000000), Integer)
                    number -= (integerPart * 1000000000)
                    placeValueName = If(integerPart = 1, "billion", "billions")

                Case Is >= 100000000
                    integerPart = CType(Fix(number / 100000000), Integer)
                    number -= (integerPart * 100000000)
                    placeValueName = If(integerPart = 1, "hundred " & "million", "hundred " & "millions")

                Case Is >= 10000000
                    integerPart = CType(Fix(number / 10000000), Integer)
                    number -= (integerPart * 10000000)
                    placeValueName = If(integerPart = 1, "ten " & "million", "ten " & "millions")

                Case Is >= 1000000
                    integerPart = CType(Fix(number / 1000000), Integer)
                    number -= (integerPart * 1000000)
                    placeValueName = If(integerPart = 1, "million", "millions")

                Case Is >= 100000
                    integerPart = CType(Fix(number / 100000), Integer)
                    number -= (integerPart * 100000)
                    placeValueName = If(integerPart = 1, "hundred " & "thousand", "hundred " & "thousands")

                Case Is >= 10000
                    integerPart = CType(Fix(number / 10000), Integer)
                    number -= (integerPart * 10000)
                    placeValueName = If(integerPart = 1, "ten " & "thousand", "ten " & "thousands")

                Case Is >= 1000
                    integerPart = CType(Fix(number / 1000), Integer)
                    number -= (integerPart * 1000)
                    placeValueName = If(integerPart = 1, "thousand", "thousands")

                Case Is >= 100
                    integerPart = CType(Fix(number / 100), Integer)
                    number -= (integerPart * 100)
                    placeValueName = If(integerPart = 1, "hundred", "hundreds")

                Case Is >= 10
                    integerPart = CType(Fix(number / 10), Integer)
                    number -= (integerPart * 10)
                    placeValueName = If(integerPart = 1, "ten", "tens")

                Case Is >= 1
                    integerPart = CType(Fix(number), Integer)
                    number -= integerPart
                    placeValueName = If(integerPart = 1, "one", "ones")

                Case Is >= 0.1D
                    Dim temp As Decimal = number * 10
                    integerPart = CType(Fix(temp), Integer)
                    ' Subtracting only the tenths just taken leaves the lower places for later
                    ' passes; digits below thousandths are never reached and are left out.
                    number -= CType(integerPart * 0.1, Decimal)
                    placeValueName = If(integerPart = 1, "tenth", "tenths")

                Case Is >= 0.01D
                    Dim temp As Decimal = number * 100
                    integerPart = CType(Fix(temp), Integer)
                    number -= CType(integerPart * 0.01, Decimal)
                    placeValueName = If(integerPart = 1, "hundredth", "hundredths")

                Case Is >= 0.001D
                    Dim temp As Decimal = number * 1000
                    integerPart = CType(Fix(temp), Integer)
                    number -= CType(integerPart * 0.001, Decimal)
                    placeValueName = If(integerPart = 1, "thousandth", "thousandths")

                ' Resetting the digit to zero keeps the last place from being appended again once
                ' nothing at or above a thousandth remains.
                Case Else
                    integerPart = 0

            End Select
            If integerPart <> 0 Then
                returnValue &= " + " & CType(integerPart, String) & " " & placeValueName
            End If
        Next

        ' Strips the leading ' + ' in the same way as AcquireExpanded; zero yields an empty
        ' string.
        If returnValue.Length > 1 Then
            If returnValue.Substring(1, 1) = "+" Then
                returnValue = returnValue.Substring(3)
            End If
        End If
        Return returnValue

    End Function

    ''' <summary>
    ''' Writes one empty valueSet element holding only Number, formatted in invariant culture so it
    ''' is locale-independent, and Task; the derived strings are not stored. The attributes are
    ''' written number first, then task, and ReadXml depends on that order. The same writer is
    ''' returned for chaining, or Nothing when given Nothing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            ' <valueSet task="Standard to Words" number="6541234581266.52" />
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("number", Me.Number.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("task", Me.Task)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name: the current node's first attribute is parsed as
    ''' Number and the next one is taken as Task, matching the order WriteXml uses. Derived
    ''' properties are not recomputed here, so CalculateSolution is needed afterwards.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Number = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Task = iterator.Current.Value
        End If
    End Sub

#Region " ICloneable "

    ''' <summary>
    ''' MemberwiseClone copies every field, and all of them are Decimal, Boolean or immutable
    ''' strings, so later changes to the original do not show in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone(), ExpandedNotationValueSet)
    End Function

#End Region

End Class
