' Shared helpers for building random math-problem operands and for parsing and formatting the
' numbers shown to the user. One Random, seeded once from the clock, feeds the random helpers.
' SetRanges splits a min–max span into one DigitRange bucket per digit count, using GetDigits and
' ChangePositiveNegative. When the distribution is Balanced, GetDistributedRandomInteger,
' GetNonFractionalRootValue and GetRandomLong pick one of those buckets uniformly and narrow their
' bounds to it, so short and long numbers come up about equally often. The parsing helpers return
' 1 when the text cannot be read, and a few counters keep Static state between calls.
Option Strict On
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Math
Friend Module Utilities

    ''' <summary>
    ''' Ticks modulo Integer.MaxValue always fits an Integer, so CInt cannot overflow here. Random
    ''' holds no lock, so every caller in the module shares one unsynchronized generator.
    ''' </summary>
    Private MyRandom As New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))

#Region " GetRandomInteger "

    Public Function GetRandomInteger(ByVal min As Integer, ByVal max As Integer) As Integer
        ' Random.Next includes min and excludes max, returns min when the two are equal, and
        ' throws ArgumentOutOfRangeException when min > max.
        Return MyRandom.Next(min, max)
    End Function

#End Region

#Region " GetHorizontalDivisionFormat "

    Public Function GetHorizontalDivisionFormat() As String

        ' Any setting value not matched below falls back to the division symbol, the same result
        ' as Dividing.
        Select Case ApplicationSettings.HorizontalDivisionFormat

            Case Constants.DivisionEnumeration.ColonSymbol
                Return My.Resources.SymbolColon
            Case Constants.DivisionEnumeration.Dividing
                Return My.Resources.SymbolDivision
            Case Constants.DivisionEnumeration.Fraction
                Return My.Resources.SymbolSolidus

            Case Else
                Return My.Resources.SymbolDivision

        End Select

    End Function

#End Region


    ''' <summary>
    ''' Returns a value from bottomRange through topRange inclusive. With Balanced, one bucket is
    ''' chosen, and a bound moves to the bucket's limit only if that limit lies strictly inside the
    ''' current range. Example with range 1..1000 and buckets [1-9], [10-99], [100-999],
    ''' [1000-1000]: bucket [10-99] gives 10..99, bucket [1-9] gives 1..9 because min 1 is not
    ''' greater than 1, and bucket [1000-1000] leaves 1..1000 untouched.
    ''' </summary>
    Public Function GetDistributedRandomInteger(ByVal bottomRange As Integer, ByVal topRange As Integer, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange)) As Integer

        Dim min As Integer
        Dim max As Integer

        If distribution = DistributionEnumeration.Balanced Then

            ' Balanced callers must pass a non-empty collection, because the chosen index is used
            ' directly. CInt below throws OverflowException if a bucket limit lies outside the
            ' Integer range.
            Dim n As Integer = MyRandom.Next(digitRanges.Count)

            min = CInt(digitRanges(n).Min)
            If min > bottomRange And min < topRange Then
                bottomRange = min
            End If

            max = CInt(digitRanges(n).Max)
            If max < topRange And max > bottomRange Then
                topRange = max
            End If

        End If

        ' The +1 makes topRange reachable, because Next excludes its upper bound.
        Return MyRandom.Next(bottomRange, topRange + 1)

    End Function


    ''' <summary>
    ''' Returns randomNumber^root, a perfect power. The range is narrowed the same way as in
    ''' GetDistributedRandomInteger, and the result is then built from the integer roots of the
    ''' bounds.
    ''' </summary>
    Public Function GetNonFractionalRootValue(ByVal bottomRange As Integer, ByVal topRange As Integer, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange), ByVal root As Integer) As Integer

        Dim min As Integer
        Dim max As Integer

        If distribution = DistributionEnumeration.Balanced Then

            Dim n As Integer = MyRandom.Next(digitRanges.Count)

            min = CInt(digitRanges(n).Min)
            If min > bottomRange And min < topRange Then
                bottomRange = min
            End If

            max = CInt(digitRanges(n).Max)
            If max < topRange And max > bottomRange Then
                topRange = max
            End If

        End If

        ' 1 / root is floating-point division in VB, so root 2 takes a square root. CInt rounds to
        ' nearest. For range 10..50 with root 2, the roots 3.16 and 7.07 become 3 and 7, and the
        ' results span 3²=9 through 7²=49.
        Dim bottomRoot As Integer = CInt(System.Math.Pow(bottomRange, 1 / root))
        Dim topRoot As Integer = CInt(System.Math.Pow(topRange, 1 / root))

        Dim randomNumber As Integer = GetRandomInteger(bottomRoot, topRoot + 1)
        Return CInt(System.Math.Pow(randomNumber, root))

    End Function


    Public Function IsEven(ByVal number As Integer) As Boolean
        ' Mod keeps the sign of the dividend, so -3 Mod 2 is -1. That is still non-zero, so odd
        ' negatives correctly report False.
        Return ((number Mod 2) = 0)
    End Function


    ''' <summary>
    ''' Long counterpart of GetDistributedRandomInteger. It skips narrowing when digitRanges is
    ''' empty, and it draws from NextDouble instead of Next.
    ''' </summary>
    Public Function GetRandomLong(ByVal bottomRange As Long, ByVal topRange As Long, ByVal distribution As DistributionEnumeration, ByVal digitRanges As TCollection(Of DigitRange)) As Long

        Dim min As Long
        Dim max As Long

        If distribution = DistributionEnumeration.Balanced AndAlso digitRanges.Count > 0 Then

            Dim n As Integer = MyRandom.Next(digitRanges.Count)

            min = digitRanges(n).Min
            If min > bottomRange And min < topRange Then
                bottomRange = min
            End If

            max = digitRanges(n).Max
            If max < topRange And max > bottomRange Then
                topRange = max
            End If

        End If

        ' NextDouble is in [0,1), but CLng rounds to nearest. For 0..10, a draw of 0.97 gives 9.7,
        ' which becomes 10. Both endpoints can therefore appear, each with about half the weight
        ' of an interior value.
        Return CLng((topRange - bottomRange) * MyRandom.NextDouble() + bottomRange)

    End Function


    Public Function SetRanges(ByVal min As Long, ByVal max As Long) As TCollection(Of DigitRange)

        'this function will return a collection of DigitRange Class objects
        'Min is the least number with n digits
        'Max is the largest number with n digits
        Dim arr As TCollection(Of DigitRange) = New TCollection(Of DigitRange)
        ' GetDigits returns a negative count for negative values, so low..high can run from
        ' negative through positive digit counts.
        Dim high As Integer = GetDigits(max)
        Dim low As Integer = GetDigits(min)

        Dim n As Integer

        ' Example with min -50 and max 20: low -2, high 2. This yields buckets [-50,-10], [-9,-1],
        ' [0,9] and [10,20]. n = 0 matches neither Case and adds nothing.
        For n = low To high

            Select Case n

                Case Is > 0
                    Dim dr As DigitRange = New DigitRange
                    Dim i As Integer = n
                    ' 10^(i-1) is the smallest i-digit number; it and the largest, 10^i - 1, are
                    ' clamped to min and max.
                    dr.Min = CLng(System.Math.Pow(10, i - 1))

                    If dr.Min < min Then
                        dr.Min = min
                    End If

                    dr.Max = CLng(System.Math.Pow(10, i)) - 1

                    If dr.Max > max Then
                        dr.Max = max
                    End If

                    ' The one-digit bucket is widened to start at 0 so that zero can be drawn
                    ' whenever min allows it.
                    If (i = 1) AndAlso (min <= 0) Then
                        dr.Min = 0
                    End If

                    arr.Add(dr)

                Case Is < 0
                    Dim dr As DigitRange = New DigitRange
                    ' For negatives the magnitudes are built positive and then flipped, so the
                    ' bucket's Min is the larger magnitude, -(10^i - 1), and its Max is
                    ' -(10^(i-1)).
                    Dim i As Integer = ChangePositiveNegative(n)

                    dr.Min = CLng(System.Math.Pow(10, i)) - 1
                    dr.Min = ChangePositiveNegative(dr.Min)

                    If dr.Min < min Then
                        dr.Min = min
                    End If

                    dr.Max = CLng(System.Math.Pow(10, i - 1))
                    dr.Max = ChangePositiveNegative(dr.Max)

                    If dr.Max > max Then
                        dr.Max = max
                    End If

                    arr.Add(dr)

            End Select

        Next

        Return arr
    End Function

    ''' <summary>
    ''' Returns the divisors as a ", "-joined list: 12 gives "2, 3, 4, 6", or "1, 2, 3, 4, 6, 12"
    ''' when includeOneAndOriginal is True. Zero and negatives run neither loop and give "None".
    ''' </summary>
    Public Function GetFactors(ByVal number As Integer, ByVal includeOneAndOriginal As Boolean) As String

        Dim sef As New Text.StringBuilder
        Dim i As Integer
        Dim n As Integer
        Dim s As String
        If includeOneAndOriginal Then

            For i = 1 To number
                If number Mod i = 0 Then sef.Append(", " & i)
            Next

        Else

            For n = 2 To number - 1
                If number Mod n = 0 Then sef.Append(", " & n)
            Next

        End If

        s = sef.ToString

        ' Drops the leading ", " that the first Append added. An empty builder is left as is.
        If sef.Length > 1 Then s = s.Substring(2)

        ' A prime with includeOneAndOriginal False lands here, as does any number below 1.
        If s = String.Empty Then s = "None"

        Return s

    End Function

    ''' <summary>
    ''' Returns prime factors in ascending order with repeats: 12 gives {2, 2, 3}. Any value below 2
    ''' comes back as a one-element array holding the value itself. Exactly 2 matches neither Case
    ''' and is appended by the final remainder check.
    ''' </summary>
    Public Function PrimeFactors(ByVal lngNumber As Long) As Long()

        'get prime factors from a smallest to largest sequence
        'Numbers like 1, 0, and negative numbers don't factor

        Dim PFa() As Long
        Dim ArrayCount As Integer
        Dim lngFactor As Long
        Dim n As Integer
        Dim counter As Long
        Dim lngTempNumber As Long = lngNumber

        Select Case lngTempNumber

            Case Is < 2

                ReDim Preserve PFa(ArrayCount)
                PFa(ArrayCount) = lngTempNumber
                ArrayCount = ArrayCount + 1

            Case Is > 2

                lngFactor = 2
                n = 0

                ' Divides out every factor of 2 first, so the odd-only loop that follows cannot
                ' miss any of them.
                Do While lngTempNumber Mod lngFactor = 0

                    lngTempNumber = CLng(lngTempNumber / lngFactor)
                    n = n + 1

                Loop

                If n > 0 Then

                    For counter = 0 To n - 1

                        ReDim Preserve PFa(ArrayCount)
                        PFa(ArrayCount) = lngFactor
                        ArrayCount = ArrayCount + 1

                    Next

                End If

                'Only test odd integers for more than two 
                lngFactor = 3
                ' The loop stops once the factor exceeds half of what remains. Any composite
                ' remainder would have a prime factor no larger than its square root, and that
                ' factor would already have been divided out. The leftover is therefore 1 or a
                ' prime.
                Do While lngFactor * 2 <= lngTempNumber

                    n = 0

                    Do While lngTempNumber Mod lngFactor = 0

                        lngTempNumber = CLng(lngTempNumber / lngFactor)
                        n = n + 1

                    Loop

                    If n > 0 Then

                        For counter = 0 To n - 1

                            ReDim Preserve PFa(ArrayCount)
                            PFa(ArrayCount) = lngFactor
                            ArrayCount = ArrayCount + 1

                        Next

                    End If

                    lngFactor = lngFactor + 2

                Loop

        End Select

        ' Appends the last prime left after trial division, such as the 3 in 12 = 2·2·3. No
        ' ArrayCount increment is needed because nothing is added after it.
        If lngTempNumber > 1 Then

            ReDim Preserve PFa(ArrayCount)
            PFa(ArrayCount) = lngTempNumber

        End If

        Return PFa

    End Function

    ''' <summary>
    ''' Tests the absolute value, so -7 reports True. Divisibility is checked with odd trial
    ''' divisors up to half the number.
    ''' </summary>
    Public Function IsNumberPrime(ByVal lngNumber As Long) As Boolean

        Dim lngFactor As Long
        Dim absNumber As Long = System.Math.Abs(lngNumber)

        'return true if its prime, false if not

        Select Case absNumber

            Case 0, 1
                IsNumberPrime = False
            Case 2
                IsNumberPrime = True

            Case Else
                'Only test odd integers for more than two 
                If absNumber Mod 2 = 0 Then

                    IsNumberPrime = False

                Else
                    IsNumberPrime = True

                    ' For 3 the upper bound is Int(1.5) = 1, so the loop never runs and the preset
                    ' True stands. For 9, the divisor 3 is tried first and gives False.
                    For lngFactor = 3 To CLng(Int(absNumber / 2)) Step 2

                        If absNumber Mod lngFactor = 0 Then

                            IsNumberPrime = False
                            Exit For

                        End If

                    Next

                End If

        End Select

    End Function

    ''' <summary>
    ''' Value 3 with 4 multiples gives "3, 6, 9, 12", with group separators from the current
    ''' culture. A count of zero or less gives an empty string.
    ''' </summary>
    Public Function GetMultiples(ByVal value As Integer, ByVal numberOfMultiples As Integer) As String

        Dim sef As New Text.StringBuilder
        Dim n As Integer

        For n = 1 To numberOfMultiples

            If n = 1 Then
                ' value * n is an Integer, so the "n0" Integer overload is chosen and no decimals
                ' are shown.
                sef.Append(NumberToCurrentCultureFormat(value * n))
            Else
                sef.Append(", " & NumberToCurrentCultureFormat(value * n))
            End If

        Next

        Return sef.ToString

    End Function


    ''' <summary>
    ''' First tries invariant parsing with NumberStyles.Any. Failing that, it keeps only the digit
    ''' characters and parses again, and finally falls back to 1. The stripping also drops signs and
    ''' points, so "-4.5x" becomes 45.
    ''' </summary>
    Public Function IntegerStringToInvariantInteger(ByVal value As String) As Integer

        Dim returnValue As Integer

        If Not Integer.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, returnValue) Then
            Dim strippedString As String = StripNonNumericCharacters(value)
            If Not Integer.TryParse(strippedString, NumberStyles.Any, CultureInfo.InvariantCulture, returnValue) Then
                ' The stripped string is never empty, so this fallback is reached only on overflow
                ' or on non-ASCII numeric characters that Char.IsNumber accepts but TryParse
                ' rejects.
                returnValue = 1
            End If
        End If
        Return returnValue

    End Function

    Public Function DecimalStringToInvariantDecimal(ByVal value As String) As Decimal

        Dim returnValue As Decimal

        ' AllowDecimalPoint alone rejects signs, whitespace and thousands separators, so "-1.5"
        ' fails both attempts and yields 1.
        If Not Decimal.TryParse(value, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, returnValue) Then
            'For those countries that use commas instead of periods for decimal separators
            Dim invariantCultureDecimalString As String = EnsureInvariantDecimalString(value)
            If Not Decimal.TryParse(invariantCultureDecimalString, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, returnValue) Then returnValue = 1
        End If
        Return returnValue

    End Function


    ''' <summary>
    ''' Collects each character that Char.IsNumber accepts. The "1" substitute guarantees that
    ''' callers never receive an empty string.
    ''' </summary>
    Private Function StripNonNumericCharacters(ByVal value As String) As String

        Dim tempValue As String = String.Empty

        Dim n As Integer

        For n = 0 To value.Length - 1
            If Char.IsNumber(value, n) Then
                tempValue &= value.Substring(n, 1)
            End If
        Next

        If tempValue.Length < 1 Then tempValue = "1"

        Return tempValue

    End Function

    Public Function GetCurrentNumberDecimalSeparator() As Char

        ' CChar keeps only the first character of the culture's separator string.
        Return CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

    End Function

    Public Function EnsureInvariantDecimalString(ByVal value As String) As String

        If value.Contains(",") Then
            ' The two indexes are equal only when exactly one comma is present. "1,5" becomes
            ' "1.5", while "1,000,5" is returned unchanged.
            If value.LastIndexOf(",", StringComparison.Ordinal) <= value.IndexOf(",", StringComparison.Ordinal) Then 'only a single comma is treated as the decimal separator
                value = value.Replace(",", ".")
            End If
        End If
        Return value

    End Function

    Public Function RoundMidPointAwayFromZero(ByVal number As Decimal, ByVal decimalPlaces As Integer) As Decimal

        Select Case decimalPlaces

            Case Is > 0
                RoundMidPointAwayFromZero = System.Math.Round(number, decimalPlaces, MidpointRounding.AwayFromZero)

            Case Else
                ' decimalPlaces - decimalPlaces - decimalPlaces is -decimalPlaces, so d =
                ' 10^(-decimalPlaces). With 0, d is 1 and the number rounds to a whole number.
                ' With -2, d is 100: 1250 → 12.5 → 13 → 1300.
                Dim d As Decimal = CDec(System.Math.Pow(10, decimalPlaces - decimalPlaces - decimalPlaces))
                Dim e As Decimal = number / d
                RoundMidPointAwayFromZero = System.Math.Round(e, 0, MidpointRounding.AwayFromZero) * d

        End Select

    End Function

    Public Function RoundMidPointToEven(ByVal number As Decimal, ByVal decimalPlaces As Integer) As Decimal

        Select Case decimalPlaces

            Case Is > 0
                Return System.Math.Round(number, decimalPlaces, MidpointRounding.ToEven)

            Case Else
                ' Same scaling as RoundMidPointAwayFromZero, but a midpoint goes to even: with -2,
                ' 1250 → 12.5 → 12 → 1200.
                Dim d As Decimal = CDec(System.Math.Pow(10, decimalPlaces - decimalPlaces - decimalPlaces))
                Dim e As Decimal = number / d
                Return System.Math.Round(e, 0, MidpointRounding.ToEven) * d

        End Select

    End Function


    ''' <summary>
    ''' Builds the numeral from counts of 1000, 500, 100, 50, 10, 5 and 1. Zero gives an empty
    ''' string. A negative number yields negative counts, which New String rejects.
    ''' </summary>
    Public Function ConvertToRoman(ByVal number As Integer) As String
        Dim thousands As Long
        Dim fivehundreds As Long
        Dim hundreds As Long
        Dim fifties As Long
        Dim tens As Long
        Dim fives As Long
        Dim ones As Long

        Dim remainder As Long = number

        thousands = remainder \ 1000
        remainder = remainder - (thousands * 1000)

        fivehundreds = remainder \ 500
        remainder = remainder - (fivehundreds * 500)

        hundreds = remainder \ 100
        remainder = remainder - (hundreds * 100)

        fifties = remainder \ 50
        remainder = remainder - (fifties * 50)

        tens = remainder \ 10
        remainder = remainder - (tens * 10)

        fives = remainder \ 5
        remainder = remainder - (fives * 5)

        ones = remainder

        Dim s As String = New String("M"c, CInt(thousands))

        ' When four hundreds remain, subtractive notation is used: with a 500 as well this is 900
        ' (CM), otherwise 400 (CD). 1994 traces to M, CM, XC, IV and gives "MCMXCIV".
        If hundreds = 4 Then 'the short way
            If fivehundreds = 1 Then
                s &= "CM"
            Else
                s &= "CD"
            End If
        Else
            s &= New String("D"c, CInt(fivehundreds)) & New String("C"c, CInt(hundreds))
        End If

        If tens = 4 Then
            If fifties = 1 Then
                s &= "XC"
            Else
                s &= "XL"
            End If
        Else
            s &= New String("L"c, CInt(fifties)) & New String("X"c, CInt(tens))
        End If

        If ones = 4 Then
            If fives = 1 Then
                s &= "IX"
            Else
                s &= "IV"
            End If
        Else
            s &= New String("V"c, CInt(fives)) & New String("I"c, CInt(ones))
        End If

        Return s

    End Function

    Public Function GetDigits(ByVal value As Long) As Integer

        'return positive digits for negative num
        If value < 0 Then
            ' Subtracting 1 removes the minus sign from the length, and the next line negates the
            ' count: -123 gives 3, then 3 - 6 = -3. Zero gives 1, so 0 is never returned.
            GetDigits = value.ToString(CultureInfo.CurrentCulture).Length - 1
            GetDigits = GetDigits - (GetDigits * 2)
        Else
            GetDigits = value.ToString(CultureInfo.CurrentCulture).Length
        End If

    End Function


    Public Function ChangePositiveNegative(ByVal value As Integer) As Integer

        ' value - value - value equals -value.
        value = value - value - value
        Return value

    End Function

    Public Function ChangePositiveNegative(ByVal value As Long) As Long

        value = value - value - value
        Return value

    End Function

    ''' <summary>
    ''' The Static counter persists across calls. Successive calls return 0, 1, … 98 and then 0
    ''' again: at 100 the counter resets to 1, so the returned value repeats every 99 calls.
    ''' </summary>
    Public Function GetDecimalCounter() As Integer

        Static decimalCounter As Integer

        decimalCounter += 1

        If decimalCounter = 100 Then
            decimalCounter = 1
        End If

        Return decimalCounter - 1

    End Function

    Public Function GetRandomCounter100() As Integer

        Static RandomCounter100 As Integer

        RandomCounter100 += 1

        If RandomCounter100 = 100 Then
            RandomCounter100 = 1
        End If

        ' Same cycle as GetDecimalCounter, with its own separate Static state.
        Return RandomCounter100 - 1

    End Function

    Public Function GetRandomCounter200() As Integer

        Static RandomCounter200 As Integer

        RandomCounter200 += 1

        If RandomCounter200 = 200 Then
            RandomCounter200 = 1
        End If

        ' Returns 0 through 198 and then wraps to 0, a cycle of 199 values.
        Return RandomCounter200 - 1

    End Function

    Public Function CheckMinValue(ByVal min As Long, ByVal max As Long) As Long

        'min value cannot be greater than max value
        If min > max Then min = max
        Return min

    End Function

    Public Function FormatNumber(ByVal number As Decimal, ByVal decimalPlaces As Integer, ByVal padding As Boolean) As String

        'remove trailing zeroes
        Try

            If Not padding Then
                ' Without padding, the precision comes from the Decimal's own scale, as counted by
                ' GetNumberOfDecimalPlaces. The stored value 1.50D therefore still prints with two
                ' decimals.
                Dim numberDecimalPlaces As Integer = GetNumberOfDecimalPlaces(number)
                Return number.ToString("N" & numberDecimalPlaces, CultureInfo.CurrentCulture)
            End If

            Return number.ToString("N" & decimalPlaces, CultureInfo.CurrentCulture)

        Catch ex As FormatException

            ' If the format string is rejected with FormatException, the culture's default number
            ' of "N" decimals is used instead.
            Return number.ToString("N", CultureInfo.CurrentCulture)

        End Try

    End Function

    ''' <summary>
    ''' "n2" always shows two decimals with group separators and no currency symbol.
    ''' </summary>
    Public Function NumberToCurrencyFormat(ByVal value As Decimal) As String

        'format to two decimals
        Return value.ToString("n2", CultureInfo.CurrentCulture)

    End Function

    Public Function NumberToCurrentCurrency(ByVal value As Decimal) As String

        ' "C" adds the current culture's currency symbol and its default number of currency
        ' decimals.
        Return value.ToString("C", CultureInfo.CurrentCulture)

    End Function

    Public Function NumberToCurrentCultureFormat(ByVal value As Decimal) As String

        ' Keeps every decimal held in the value's scale: 1234.50D prints as "1,234.50" under a
        ' culture that uses comma grouping.
        Dim format As String = "n" & GetNumberOfDecimalPlaces(value)
        Return value.ToString(format, CultureInfo.CurrentCulture)

    End Function

    Public Function NumberToCurrentCultureFormat(ByVal value As Integer) As String

        Return value.ToString("n0", CultureInfo.CurrentCulture)

    End Function

    Public Function IsNegative(ByVal value As Integer) As Boolean

        Return value < 0

    End Function

    Public Function MakeNegative(ByVal value As Integer) As Integer

        ' Zero stays zero; positive values are flipped to negative.
        If Not IsNegative(value) Then Return value - value - value
        Return value

    End Function

    Public Function GetLetterForNumber(ByVal number As Integer) As String

        'if the given number is less than 1, return a question mark

        If number < 1 Then Return "?"

        'loop counter for how many times number reset to 1
        Dim counter As Integer
        Dim letters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        ' Each pass over 26 adds one repeat, so the loop leaves number in 1..26. Thus 1 → "A", 26
        ' → "Z", 27 → "AA", 28 → "BB" and 53 → "AAA".
        Do While number > 26
            number -= 26
            counter += 1
        Loop

        Dim sef As New Text.StringBuilder

        Dim n As Integer
        For n = 0 To counter
            Try
                sef.Append(letters.Substring(number - 1, 1))
            Catch ex As ArgumentOutOfRangeException
            End Try
        Next

        Return sef.ToString

    End Function


    ''' <summary>
    ''' decimalPlaces is a "|"-separated list such as "0|2|3". Each slot picks one entry uniformly
    ''' and maps a count n to 10^-n. Duplicate entries weight the pick, so "2|2|0" yields 0.01 two
    ''' times in three. Entries outside 0..6 give 1.
    ''' </summary>
    Public Function AcquireDecimalMultipliers(ByVal decimalPlaces As String, ByVal numberOfMultipliers As Integer) As Decimal()

        Const separator As Char = "|"c

        Dim arrRange() As String = decimalPlaces.Split(separator)
        Dim rangeCount As Integer = arrRange.Length
        Dim randomNumber As Random = MyRandom
        Dim number As Integer
        Dim counter As Integer

        ' A count of zero gives arrDecimal(-1), an empty array, so the loop does not run.
        Dim arrDecimal(numberOfMultipliers - 1) As Decimal

        For counter = 0 To arrDecimal.Length - 1

            number = randomNumber.Next(rangeCount)

            Select Case arrRange(number)

                Case "0"
                    arrDecimal(counter) = 1
                Case "1"
                    arrDecimal(counter) = 0.1D
                Case "2"
                    arrDecimal(counter) = 0.01D
                Case "3"
                    arrDecimal(counter) = 0.001D
                Case "4"
                    arrDecimal(counter) = 0.0001D
                Case "5"
                    arrDecimal(counter) = 0.00001D
                Case "6"
                    arrDecimal(counter) = 0.000001D
                Case Else
                    arrDecimal(counter) = 1

            End Select

        Next

        Return arrDecimal

    End Function

    ''' <summary>
    ''' Same selection as AcquireDecimalMultipliers, but returns the place count itself; entries
    ''' outside "0".."6" give 0.
    ''' </summary>
    Public Function GetDecimalPlaces(ByVal range As String, ByVal number As Integer) As Integer()

        If range Is Nothing Then Throw New ArgumentNullException(NameOf(range))

        Const Separator As Char = "|"c

        Dim arrRange() As String = range.Split(Separator)
        Dim rangeCount As Integer = arrRange.Length
        Dim randomNumber As Integer

        Dim arrInteger() As Integer = New Integer(number - 1) {}
        Dim n As Integer

        For n = 0 To arrInteger.Length - 1

            randomNumber = GetRandomInteger(0, rangeCount)

            Select Case arrRange(randomNumber)

                Case "0"
                    arrInteger(n) = 0
                Case "1"
                    arrInteger(n) = 1
                Case "2"
                    arrInteger(n) = 2
                Case "3"
                    arrInteger(n) = 3
                Case "4"
                    arrInteger(n) = 4
                Case "5"
                    arrInteger(n) = 5
                Case "6"
                    arrInteger(n) = 6
                Case Else
                    arrInteger(n) = 0

            End Select

        Next

        Return arrInteger

    End Function

    Public Function GetExponents(ByVal range As String, ByVal number As Integer) As Integer()

        If range Is Nothing Then Throw New ArgumentNullException(NameOf(range))

        Const Separator As Char = "|"c

        Dim arrRange() As String = range.Split(Separator)
        Dim rangeCount As Integer = arrRange.Length
        Dim randomNumber As Integer

        Dim arrInteger() As Integer = New Integer(number - 1) {}

        Dim n As Integer
        For n = 0 To arrInteger.Length - 1

            randomNumber = GetRandomInteger(0, rangeCount)
            ' Each entry must convert to Integer; otherwise CType throws instead of returning a
            ' default.
            arrInteger(n) = CType(arrRange(randomNumber), Integer)

        Next

        Return arrInteger

    End Function

    ''' <summary>
    ''' Picks entries uniformly from a "|"-separated list, with the same conversion rule as
    ''' GetExponents.
    ''' </summary>
    Public Function GetRandomIntegerArray(ByVal range As String, ByVal number As Integer) As Integer()

        If range Is Nothing Then Throw New ArgumentNullException(NameOf(range))

        Const Separator As Char = "|"c

        Dim arrRange() As String = range.Split(Separator)
        Dim rangeCount As Integer = arrRange.Length
        Dim randomNumber As Integer

        Dim arrInteger() As Integer = New Integer(number - 1) {}
        Dim n As Integer

        For n = 0 To arrInteger.Length - 1

            randomNumber = GetRandomInteger(0, rangeCount)
            arrInteger(n) = CType(arrRange(randomNumber), Integer)

        Next

        Return arrInteger

    End Function

    ''' <summary>
    ''' Returns a random permutation of 0..number-1 by drawing indexes without replacement. Each
    ''' value appears once, and a number of zero or less gives an empty collection.
    ''' </summary>
    Public Function GetScrambledIntegers(ByVal number As Integer) As TCollection(Of Integer)

        Dim randomNumber As Integer
        Dim arrInt As New TCollection(Of Integer)
        Dim arrFill As New TCollection(Of Integer)

        Dim n As Integer
        Dim loopCounter As Integer
        'fill up source array
        For n = 0 To number - 1
            arrInt.Add(n)
        Next

        For loopCounter = 0 To number - 1

            'pick random 
            randomNumber = MyRandom.Next(0, arrInt.Count)
            arrFill.Add(arrInt(randomNumber))
            ' Removing the chosen item shrinks the pool, so later picks can never repeat it.
            arrInt.RemoveAt(randomNumber)

        Next

        Return arrFill

    End Function

    Public Function RemoveTrailingZerosInDecimal(ByVal dec As Decimal) As Decimal
        ' The round trip through Double drops the stored scale, so 1.500D becomes 1.5D. A value
        ' with more significant digits than a Double holds comes back rounded.
        Return CDec(Convert.ToDouble(dec))
    End Function

    ''' <summary>
    ''' Given a number expresses as a string remove it's trailing zeros
    ''' </summary>
    ''' <param name="value">A numeric string</param>
    ''' <returns>A string</returns>
    ''' <remarks>See http://www.developerstutors.com/posting-discussions/2505/developer-discussions/vbnet/removing-trailing-zeros-from-a-number</remarks>
    Public Function RemoveTrailingDecimalZerosInString(ByVal value As String) As String

        ' Uses the current culture's separator. Text without one is returned unchanged, so "1200"
        ' keeps its zeros.
        Dim cds As Char = GetCurrentNumberDecimalSeparator()

        Dim result As String = String.Empty

        Dim indexOfPoint As Integer = value.LastIndexOf(cds)
        If indexOfPoint = -1 Then
            result = value
        Else
            ' Each pass recomputes the same trim from value, so the result is value with its
            ' trailing zeros removed: "12.500" becomes "12.5".
            For i As Integer = value.Length - 1 To indexOfPoint Step -1
                result = value
                If result.LastIndexOf("0", StringComparison.Ordinal) <> -1 Then
                    result = result.TrimEnd("0"c)
                End If
            Next

            ' "12.000" trims to "12.", and the dangling separator is then removed, giving "12".
            If result.Substring(result.Length - 1, 1) = cds.ToString Then
                result = result.TrimEnd(cds)
            End If
        End If

        Return result

    End Function


    Public Function GetNumberOfDecimalPlaces(ByVal number As Decimal) As Integer

        Dim n As Decimal = number
        ' The invariant string always uses ".", so this counts the Decimal's scale including
        ' trailing zeros: 1.50D gives 2 and 3D gives 0.
        Dim s As String = n.ToString(CultureInfo.InvariantCulture)
        Dim pc As Char = "."c
        Dim loc As Integer = s.LastIndexOf(pc)
        If loc = -1 Then Return 0

        Dim length As Integer = s.Length
        Dim placeAfter As Integer = loc + 1
        Return (length - placeAfter)

    End Function

    Public Function StripTrailingDecimalZeros(ByVal number As String) As String

        If number Is Nothing Then Throw New ArgumentNullException(NameOf(number))

        Dim doTest As Boolean
        Dim separator As Char = CChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        ' Only strings containing the current separator are trimmed, so whole numbers such as
        ' "100" keep their zeros.
        If number.LastIndexOf(separator) <> -1 Then doTest = True

        If Not doTest Then Return number

        ' The separator itself is left in place: "12.00" becomes "12.".
        Do While number.EndsWith("0", StringComparison.Ordinal)
            number = number.Substring(0, number.Length - 1)
        Loop

        Return number


    End Function

    ''' <summary>
    ''' Keeps the leading digit and zeroes every other digit, truncating toward zero: 4567 → 4000
    ''' and -4567 → -4000. The extra 1 subtracted for negatives skips the minus sign.
    ''' </summary>
    Public Function RoundToHighestValue(ByVal value As Long) As Long

        Dim digits As Integer
        Dim iNew As Integer
        Dim negative As Boolean

        If value < 0 Then
            digits = value.ToString(CultureInfo.CurrentCulture).Length - 2
            negative = True
        Else
            digits = value.ToString(CultureInfo.CurrentCulture).Length - 1
        End If

        If value < 0 Then
            iNew = CInt(value.ToString(CultureInfo.CurrentCulture).Substring(1, 1))
        Else
            iNew = CInt(value.ToString(CultureInfo.CurrentCulture).Substring(0, 1))
        End If

        RoundToHighestValue = CLng(System.Math.Pow(10, digits) * iNew)
        If negative Then RoundToHighestValue = RoundToHighestValue * -1

    End Function


    ''' <summary>
    ''' Keeps a randomly sized leading group of digits and zeroes the rest, truncating rather than
    ''' rounding.
    ''' </summary>
    Public Function RoundToRandomValue(ByVal value As Long) As Long

        'rounds to random value with specified sig figs for long # of digits
        'ignore negative sign if necessary
        Dim digits As Integer
        Dim keepDigits As Integer
        Dim iNew As Long
        Dim negative As Boolean

        If value < 0 Then
            digits = value.ToString(CultureInfo.CurrentCulture).Length - 1
            negative = True
        Else
            digits = value.ToString(CultureInfo.CurrentCulture).Length
        End If

        Select Case digits

            Case Is < 1
                Return value
            Case Else

                ' CInt rounds half to even, so 3 digits keep up to 2, 5 digits keep up to 2, and 6
                ' digits keep up to 3.
                keepDigits = CInt(digits * 0.5)

                Dim whatToKeep As Integer
                If digits = 1 Then
                    ' One digit gives keepDigits 0, and Next(1, 1) returns 1. Two digits give
                    ' Next(2, 2), which returns 2 and so keeps the whole number.
                    whatToKeep = MyRandom.Next(1, keepDigits + 1)
                Else
                    whatToKeep = MyRandom.Next(2, keepDigits + 1)
                End If

                If value < 0 Then
                    iNew = CLng(value.ToString(CultureInfo.CurrentCulture).Substring(1, whatToKeep))
                Else
                    iNew = CLng(value.ToString(CultureInfo.CurrentCulture).Substring(0, whatToKeep))
                End If

                ' Example: 123456 with whatToKeep 3 gives 123 × 10^3 = 123000.
                RoundToRandomValue = CLng(System.Math.Pow(10, digits - whatToKeep) * iNew)
                If negative Then RoundToRandomValue = RoundToRandomValue * -1

        End Select

    End Function

    Public Function IsDecimalSeparator(ByVal myChar As Char) As Boolean

        Dim cds As Char = GetCurrentNumberDecimalSeparator()
        ' When the character does not match, the function falls through and returns the Boolean
        ' default, False.
        If myChar = cds Then Return True

    End Function

    ''' <summary>
    ''' The first box whose text is neither blank nor an Integer, which CInt would throw on; Nothing
    ''' when every box can be read.
    ''' </summary>
    Public Function FindNonIntegerBox(ByVal ParamArray boxes() As TextBox) As TextBox
        For Each box As TextBox In boxes
            ' TryParse here uses the current culture and the Integer style, which allows a sign
            ' and surrounding whitespace but not group separators, so "1,000" is returned as
            ' unreadable.
            If box.Text <> "" AndAlso Not Integer.TryParse(box.Text, Nothing) Then Return box
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Given a numeric value, return true if the value is fractional
    ''' </summary>
    Public Function IsFractional(ByVal value As Decimal) As Boolean

        ' Convert.ToInt32 rounds to nearest with ties to even, and throws OverflowException
        ' outside the Int32 range.
        Dim wholeNumber As Integer = Convert.ToInt32(value)
        ' Values in -0.5..0.5 round to 0. Here positive values such as 0.3 report True, while 0
        ' and negatives such as -0.3 report False.
        If wholeNumber = 0 Then Return value > 0
        ' A whole value divides evenly by itself: 4 Mod 4 is 0 (False), while 2.5 rounds to 2 and
        ' 2.5 Mod 2 is 0.5 (True).
        Dim modi As Decimal = value Mod wholeNumber
        Return modi <> 0

    End Function

    ''' <summary>
    ''' Given a string, determine if it can be parsed as an integer
    ''' </summary>
    Public Function IsInteger(ByVal value As String) As Boolean

        Dim i As Integer
        ' Parses with the current culture and default Integer style.
        If Not Integer.TryParse(value, i) Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Given a char, determine if it can be parsed as an integer
    ''' </summary>
    Public Function IsInteger(ByVal value As Char) As Boolean

        Dim i As Integer
        ' The Char widens to a one-character String, so only the digits 0–9 return True.
        If Not Integer.TryParse(value, i) Then
            Return False
        End If
        Return True

    End Function


    Public Function RemoveDecimals(ByVal number As Decimal) As Long

        Dim cds As Char = GetCurrentNumberDecimalSeparator()
        ' CStr formats with the current culture. Removing the separator concatenates the digits
        ' instead of truncating: 12.34 becomes 1234.
        Dim doubleString As String = CStr(number)
        Dim longString As String = doubleString.Replace(cds, "")
        Return CLng(longString)

    End Function

    ''' <summary>
    ''' Integer overload of the Long CheckMinValue, with the same clamping.
    ''' </summary>
    Public Function CheckMinValue(ByVal min As Integer, ByVal max As Integer) As Integer

        'min value cannot be greater than max value
        If min > max Then min = max
        Return min

    End Function


End Module
End Namespace
