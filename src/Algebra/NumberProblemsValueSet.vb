' Holds one algebra word problem and turns a problem number and two seed integers into the
' problem's sentence and its answer. CalculateSolution picks a generator routine by ProblemIndex.
' Most generators read GeneratedValue1 and often GeneratedValue2, draw extra factors from myRandom
' or the VB Rnd function, and work backwards from a chosen answer, so the stated totals always
' have that answer. The helpers at the end spell numbers and fractions in English for the
' sentences. WriteXml and ReadXml save and restore the five values as attributes of a valueSet
' element, and ReadXml relies on the attribute order that WriteXml uses.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

Namespace Algebra
''' <summary>
''' NumberProblemsValue Set
''' </summary>
Public Class NumberProblemsValueSet
    Implements System.ICloneable

    ''' <summary>
    ''' One System.Random per instance, seeded by its default constructor; it supplies the
    ''' multipliers, counts and offsets the generators add to the seed values. The Randomize calls
    ''' in the generators reseed only the VB Rnd function, not this object, and Clone's
    ''' MemberwiseClone leaves the original and the copy sharing this same instance.
    ''' </summary>
    Private myRandom As New Random

    ''' <summary>
    ''' Selects the generator in CalculateSolution; values from 1000 to 1045 each have their own
    ''' routine, and any other value falls back to Problem1000.
    ''' </summary>
    Private _problemIndex As Integer
    Private _problemText As String = String.Empty
    ''' <summary>
    ''' Most generators use this seed as the answer itself or as the base the answer is built from,
    ''' so it must be set before CalculateSolution runs.
    ''' </summary>
    Private _generatedValue1 As Integer
    Private _generatedValue2 As Integer
    ''' <summary>
    ''' Generators assign either a single integer, converted implicitly to text, or a
    ''' comma-separated list such as "7, 8, 9" when the problem asks for several numbers.
    ''' </summary>
    Private _problemSolution As String = String.Empty

    Public Property ProblemIndex() As Integer
        Get
            Return _problemIndex
        End Get
        Set(ByVal Value As Integer)
            _problemIndex = Value
        End Set
    End Property
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal Value As String)
            _problemText = Value
        End Set
    End Property
    Public Property GeneratedValue1() As Integer
        Get
            Return _generatedValue1
        End Get
        Set(ByVal Value As Integer)
            _generatedValue1 = Value
        End Set
    End Property
    Public Property GeneratedValue2() As Integer
        Get
            Return _generatedValue2
        End Get
        Set(ByVal Value As Integer)
            _generatedValue2 = Value
        End Set
    End Property
    Public Property ProblemSolution() As String
        Get
            Return _problemSolution
        End Get
        Set(ByVal Value As String)
            _problemSolution = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites ProblemText and ProblemSolution every time it runs. Set ProblemIndex,
    ''' GeneratedValue1 and GeneratedValue2 first. Calling it twice with the same seeds can give
    ''' different wording and numbers, because many generators also draw random factors.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case ProblemIndex
            Case 1000 : Problem1000()
            Case 1001 : Problem1001()
            Case 1002 : Problem1002()
            Case 1003 : Problem1003()
            Case 1004 : Problem1004()
            Case 1005 : Problem1005()
            Case 1006 : Problem1006()
            Case 1007 : Problem1007()
            Case 1008 : Problem1008()
            Case 1009 : Problem1009()
            Case 1010 : Problem1010()
            Case 1011 : Problem1011()
            Case 1012 : Problem1012()
            Case 1013 : Problem1013()
            Case 1014 : Problem1014()
            Case 1015 : Problem1015()
            Case 1016 : Problem1016()
            Case 1017 : Problem1017()
            Case 1018 : Problem1018()
            Case 1019 : Problem1019()
            Case 1020 : Problem1020()
            Case 1021 : Problem1021()
            Case 1022 : Problem1022()
            Case 1023 : Problem1023()
            Case 1024 : Problem1024()
            Case 1025 : Problem1025()
            Case 1026 : Problem1026()
            Case 1027 : Problem1027()
            Case 1028 : Problem1028()
            Case 1029 : Problem1029()
            Case 1030 : Problem1030()
            Case 1031 : Problem1031()
            Case 1032 : Problem1032()
            Case 1033 : Problem1033()
            Case 1034 : Problem1034()
            Case 1035 : Problem1035()
            Case 1036 : Problem1036()
            Case 1037 : Problem1037()
            Case 1038 : Problem1038()
            Case 1039 : Problem1039()
            Case 1040 : Problem1040()
            Case 1041 : Problem1041()
            Case 1042 : Problem1042()
            Case 1043 : Problem1043()
            Case 1044 : Problem1044()
            Case 1045 : Problem1045()
            ' Unknown indexes produce the simple "increased by" problem instead of raising an
            ' error, so a bad index in saved data still yields a usable problem.
            Case Else : Problem1000()
        End Select
    End Sub

    ''' <summary>
    ''' Writes this object's values to the Xml Text Writer
    ''' </summary>
    ''' <param name="writer">Xml Text Writer to write to</param>
    ''' <returns>Output Xml in Xml Text Writer </returns>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' When the writer is Nothing, nothing is written and Nothing is returned to the caller.
        If Not writer Is Nothing Then
            With writer
                .WriteStartElement("valueSet")

                ' ReadXml reads these attributes by position, not by name, so this order (index,
                ' text, solution, value1, value2) must stay in step with it. Numbers use the
                ' invariant culture so they read back the same under any locale.
                .WriteAttributeString("problemIndex", ProblemIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .WriteAttributeString("problemText", ProblemText)
                .WriteAttributeString("problemSolution", ProblemSolution)
                .WriteAttributeString("generatedValue1", GeneratedValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .WriteAttributeString("generatedValue2", GeneratedValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
                .WriteEndElement()
            End With
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Read values from iterator to object variables
    ''' </summary>
    ''' <param name="iterator">Point to Group Node</param>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Assumes the current node's attributes appear in the order WriteXml writes them. The
            ' navigator in iterator.Current is moved and left on the last attribute, so a caller
            ' that reuses it must move it back first.
            iterator.Current.MoveToFirstAttribute()
            Me.ProblemIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.ProblemSolution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.GeneratedValue1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.GeneratedValue2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    ''' <summary>
    ''' Implements the ICloneable method
    ''' </summary>
    ''' <returns>Shallow copy of NumberProblemValueSet object</returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is an Integer or a String except myRandom, so the copy is independent apart
        ' from the shared random generator.
        Return CType(Me.MemberwiseClone, NumberProblemsValueSet)
    End Function

    Private Sub Problem1000()
        Dim value1, value2, sumValues As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        ' The seeds are used directly: value1 is the answer and value2 the amount added. Example:
        ' seeds 8 and 5 give "A number increased by five is 13. Find the number." with solution 8.
        sumValues = value1 + value2
        ' Only -9 to 9 are spelled out, and 0 yields an empty string. Larger values appear as
        ' digits, e.g. 12 stays "12".
        numberText = SmallNumToWord(value2)

        Me.ProblemText = "A number increased by " & numberText & " is " & sumValues & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1001()
        Dim value1, value2, value3 As Integer
        Dim numberText As String = String.Empty

        Randomize()

        value1 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        ' The equation is x - value1 = value2, so x = value1 + value2. Example: seeds 4 and 9 give
        ' "A number decreased by 4 is 9" with answer 13.
        value3 = value1 + value2

        ' Rnd returns a value in [0, 1), so Int(2 * Rnd()) is 0 or 1 and picks one of two
        ' equivalent verbs. The Randomize call above reseeds Rnd from the system timer, so the
        ' choice varies between runs.
        Select Case Int((2 * Rnd()))
            Case 0
                numberText = "decreased"
            Case 1
                numberText = "diminished"
        End Select

        ' Construct strings
        Me.ProblemText = "A number " & numberText & " by " & value1 & " is " & value2 & ". Find the number."
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1002()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        ' value3 = value1 + value2 is the stated total. Example: seeds 11 and 6 give "Six more
        ' than a number is 17" with answer 11.
        value3 = value2 + value1
        leadText = Trim(NumberToWords(value2))
        leadText = CapFirstChar(leadText)

        Me.ProblemText = leadText & " more than a number is " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1003()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        ' The sentence reads x - value2 = value1, so the answer is value1 + value2. Example: seeds
        ' 3 and 7 give "Seven less than a number is 3" with answer 10.
        value3 = value2 + value1
        leadText = Trim(NumberToWords(value2))
        leadText = CapFirstChar(leadText)

        Me.ProblemText = leadText & " less than a number is " & value1 & ". Find the number."
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1004()
        Const maxIterations As Integer = 50
        Const minDenominator As Integer = 2
        Const maxDenominator As Integer = 6
        Const minNumerator As Integer = 1
        Dim value1, value2 As Integer
        Dim counter As Integer
        Dim denominator, numerator As Integer
        Dim leadText As String = String.Empty

        Randomize()
        ' value1 starts at 0, so the loop runs at least once. It repeats while rounding to the
        ' denominator leaves 0, which happens when GeneratedValue1 is closer to zero than the
        ' drawn denominator.
        Do While value1 = 0
            ' Next's upper bound is exclusive, so the denominator is 2 to 5 and the numerator is 1
            ' to one less than the denominator. This always gives a proper fraction that
            ' GetFraction can name.
            denominator = myRandom.Next(minDenominator, maxDenominator)
            numerator = myRandom.Next(minNumerator, denominator)

            value1 = Me.GeneratedValue1
            ' Integer division truncates, so value1 becomes a multiple of the denominator and
            ' value2, the fraction of it, is a whole number. Example: seed 37 with 3/4 gives
            ' value1 36 and value2 27, "Three-fourths of a number is 27".
            value1 = (value1 \ denominator) * denominator
            value2 = (value1 \ denominator) * numerator

            counter += 1
            ' Gives up after 51 passes; if no draw produced a nonzero multiple, value1 and value2
            ' remain 0.
            If counter > maxIterations Then
                Exit Do
            End If
        Loop

        leadText = GetFraction(numerator, denominator, True)

        Me.ProblemText = leadText & " of a number is " & value2 & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1005()
        Dim value1, value2, value3 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        value3 = value1 + value2

        numberText = SmallNumToWord(value2)

        Me.ProblemText = "The sum of a number and " & numberText & " is " & value3 & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1006()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        ' Next(2, 11) yields 2 to 10. Example: seed 6 and multiplier 4 give "The product of four
        ' and a number is 24" with answer 6.
        value2 = myRandom.Next(2, 11)

        ' The multiplier's sign follows the seed's sign through the Utilities calls, so the
        ' product's sign is decided by these two values together.
        If Utilities.IsNegative(value1) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        value3 = value2 * value1
        leadText = Trim(NumberToWords(value2))

        Me.ProblemText = "The product of " & leadText & " and a number is " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1007()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)

        If Utilities.IsNegative(value1) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        ' The number is built as value2 * value1, so dividing it by value2 comes out exactly to
        ' the stated value1. Example: 5 and 7 give "The quotient of a number and five is 7" with
        ' answer 35.
        value3 = value2 * value1
        leadText = Trim(NumberToWords(value2))

        Me.ProblemText = "The quotient of a number and " & leadText & " is " & value1 & ". Find the number."
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1008()
        Dim counter As Integer
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()

        ' value2 starts at 0, so the loop runs at least once. It retries while the answer would be
        ' 0, 1 or -1, which would make trivial problems, and stops after 51 passes.
        While value2 = 0 Or value2 = 1 Or value2 = -1
            value1 = Me.GeneratedValue1
            value3 = myRandom.Next(2, 11)

            ' Truncating division followed by multiplication makes value1 an exact multiple of
            ' value3. Example: seed 47 and value3 5 give value2 9 and value1 45, "Five times a
            ' number is 45".
            value2 = value1 \ value3
            value1 = value3 * value2

            counter += 1
            If counter > 50 Then
                Exit While
            End If
        End While

        ' A multiplier of 2 reads as "Twice"; every other multiplier is spelled out and
        ' capitalised, followed by "times".
        Select Case value3
            Case 2
                leadText = "Twice"

            Case Else
                leadText = CapFirstChar(Trim(NumberToWords(value3))) & " times"
        End Select

        Me.ProblemText = leadText & " a number is " & value1 & ". What is the number?"
        Me.ProblemSolution = value2
    End Sub

    Private Sub Problem1009()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        ' Next(2, 5) picks a run of 2, 3 or 4 numbers, and each Case adds that many consecutive
        ' integers starting at the seed. Example: seed 7 with 3 numbers gives sum 24 and solution
        ' "7, 8, 9".
        value3 = myRandom.Next(2, 5)

        Select Case value3
            Case 2
                value2 = value1 + (value1 + 1)
                Me.ProblemSolution = value1 & ", " & (value1 + 1)
            Case 3
                value2 = value1 + (value1 + 1) + (value1 + 2)
                Me.ProblemSolution = value1 & ", " & (value1 + 1) & ", " & (value1 + 2)
            Case 4
                value2 = value1 + (value1 + 1) + (value1 + 2) + (value1 + 3)
                Me.ProblemSolution = value1 & ", " & (value1 + 1) & ", " & (value1 + 2) & ", " & (value1 + 3)
        End Select

        variables = Trim(NumberToWords(value3))
        Me.ProblemText = "The sum of " & variables & " consecutive numbers is " & value2 & ". What are the numbers?"
    End Sub

    Private Sub Problem1010()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value3 = myRandom.Next(2, 5)

        ' Forces the start to be odd, so stepping by 2 keeps every term odd. Example: seed 10
        ' becomes 11, and 3 terms give 11 + 13 + 15 = 39.
        If Utilities.IsEven(value1) Then
            value1 = value1 + 1
        End If

        Select Case value3
            Case 2
                value2 = value1 + (value1 + 2)
                Me.ProblemSolution = value1 & ", " & (value1 + 2)
            Case 3
                value2 = value1 + (value1 + 2) + (value1 + 4)
                Me.ProblemSolution = value1 & ", " & (value1 + 2) & ", " & (value1 + 4)
            Case 4
                value2 = value1 + (value1 + 2) + (value1 + 4) + (value1 + 6)
                Me.ProblemSolution = value1 & ", " & (value1 + 2) & ", " & (value1 + 4) & ", " & (value1 + 6)
        End Select

        variables = Trim(NumberToWords(value3))
        Me.ProblemText = "The sum of " & variables & " consecutive odd numbers is " & value2 & ". Find the numbers."
    End Sub

    Private Sub Problem1011()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value3 = myRandom.Next(2, 5)

        ' Forces the start to be even, so stepping by 2 keeps every term even. Example: seed 5
        ' becomes 6, and 2 terms give 6 + 8 = 14.
        If Not Utilities.IsEven(value1) Then
            value1 = value1 + 1
        End If

        Select Case value3
            Case 2
                value2 = value1 + (value1 + 2)
                Me.ProblemSolution = value1 & ", " & (value1 + 2)
            Case 3
                value2 = value1 + (value1 + 2) + (value1 + 4)
                Me.ProblemSolution = value1 & ", " & (value1 + 2) & ", " & (value1 + 4)
            Case 4
                value2 = value1 + (value1 + 2) + (value1 + 4) + (value1 + 6)
                Me.ProblemSolution = value1 & ", " & (value1 + 2) & ", " & (value1 + 4) & ", " & (value1 + 6)
        End Select

        variables = Trim(NumberToWords(value3))
        Me.ProblemText = "The sum of " & variables & " consecutive even numbers is " & value2 & ". What are the numbers?"
    End Sub

    Private Sub Problem1012()
        Const maxIterations As Integer = 50
        Const minDenominator As Integer = 2
        Const maxDenominator As Integer = 6
        Const minNumerator As Integer = 1

        Dim counter, valueX As Integer
        Dim value1, value2, value3 As Integer
        Dim denominator, numerator As Integer
        Dim aryText As String = String.Empty
        Dim leadText As String = String.Empty

        Randomize()
        Do While value1 = 0
            denominator = myRandom.Next(minDenominator, maxDenominator)
            numerator = myRandom.Next(minNumerator, denominator)

            value1 = Me.GeneratedValue1
            ' Doubling the seed before rounding to the denominator gives a larger answer, which
            ' leaves room for the subtracted amount drawn below.
            value1 = (value1 * 2)
            value1 = (value1 \ denominator) * denominator
            value2 = (value1 \ denominator) * numerator

            valueX = value1 \ 2
            ' Next(n) returns 0 to n-1, so valueX is 1 to half the answer. Example: seed 10 with
            ' 2/3 gives answer 18 and part 12; valueX 5 then gives 7, "Two-thirds of a number
            ' decreased by 5 is 7".
            valueX = myRandom.Next(valueX) + 1
            value3 = value2 - valueX

            counter += 1
            If counter > maxIterations Then
                Exit Do
            End If
        Loop

        Select Case Int((2 * Rnd()))
            Case 0
                leadText = "decreased"
            Case 1
                leadText = "diminished"
        End Select

        aryText = GetFraction(numerator, denominator, True)

        Me.ProblemText = aryText & " of a number " & leadText & " by " & valueX & " is " & value3 & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1013()
        Const maxIterations As Integer = 50
        Const minDenominator As Integer = 2
        Const maxDenominator As Integer = 6
        Const minNumerator As Integer = 1

        Dim counter As Integer
        Dim value1, value2, value3, valueX As Integer
        Dim denominator, numerator As Integer
        Dim aryText As String = String.Empty

        Randomize()
        Do While value1 = 0
            denominator = myRandom.Next(minDenominator, maxDenominator)
            numerator = myRandom.Next(minNumerator, denominator)

            value1 = Me.GeneratedValue1
            value1 = (value1 * 2)
            value1 = (value1 \ denominator) * denominator
            value2 = (value1 \ denominator) * numerator

            valueX = value1 \ 2
            valueX = myRandom.Next(valueX) + 1
            ' Same construction as the decreased form, but valueX is added to the fraction.
            ' Example: answer 20 with 1/4 gives part 5; valueX 3 gives "One-fourth of a number
            ' increased by 3 is 8".
            value3 = value2 + valueX

            counter += 1
            If counter > maxIterations Then
                Exit Do
            End If
        Loop

        aryText = GetFraction(numerator, denominator, True)

        Me.ProblemText = aryText & " of a number increased by " & valueX & " is " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1014()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText As String = String.Empty

        Randomize()

        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        value3 = myRandom.Next(2, 13)
        ' The answer value3 is drawn from 2 to 12, and the seed is the added amount. Example:
        ' multiplier 3, answer 7 and seed 4 give "Three times a number increased by 4 is 25".
        value4 = (value2 * value3) + value1

        Select Case value2
            Case 2
                leadText = "Twice"

            Case Else
                leadText = CapFirstChar(Trim(NumberToWords(value2))) & " times"
        End Select

        ' Construct strings
        Me.ProblemText = leadText & " a number increased by " & value1 & " is " & value4 & ". Find the number."
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1015()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText1 As String = String.Empty
        Dim leadText2 As String = String.Empty

        Randomize()
        value1 = myRandom.Next(2, 11)
        value2 = myRandom.Next(2, 13)
        ' The amount subtracted is 1 to value1 * value2, so the stated result value4 is never
        ' negative. Example: 4 and 6 with 10 subtracted give "Four times a number decreased by 10
        ' is 14", answer 6.
        value3 = myRandom.Next(value1 * value2) + 1
        value4 = (value1 * value2) - value3

        Select Case value1
            Case 2
                leadText1 = "Twice"

            Case Else
                leadText1 = CapFirstChar(Trim(NumberToWords(value1))) & " times"
        End Select

        Select Case Int((2 * Rnd()))
            Case 0
                leadText2 = "decreased"
            Case 1
                leadText2 = "diminished"
        End Select

        ' Construct strings
        Me.ProblemText = leadText1 & " a number " & leadText2 & " by " & value3 & " is " & value4 & ". Find the number."
        Me.ProblemSolution = value2
    End Sub

    Private Sub Problem1016()
        Dim value1, value2, value3, value4 As Integer
        Dim variables1 As String = String.Empty
        Dim variables2 As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        value3 = myRandom.Next(2, 13)
        ' value4 = value2 * value3 + value1, with the seed spelled out in front. Example: seed 5,
        ' multiplier 3 and answer 8 give "Five more than three times a number is 29".
        value4 = value2 * value3 + value1

        variables1 = CapFirstChar(Trim(NumberToWords(value1)))

        Select Case value2
            Case 2
                variables2 = "twice"
            Case Else
                variables2 = Trim(NumberToWords(value2)) & " times"
        End Select

        Me.ProblemText = variables1 & " more than " & variables2 & " a number is " & value4 & ". What is the number?"
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1017()
        Dim value1, value2, value3, value4 As Integer
        Dim variables1 As String = String.Empty
        Dim variables2 As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 9)
        value3 = myRandom.Next(2, 13)
        ' The subtracted amount value1 is 1 to value2 * value3, which keeps value4 at zero or
        ' above. Example: 3 and 9 with 7 subtracted give "Seven less than three times a number is
        ' 20", answer 9.
        value1 = myRandom.Next(value2 * value3) + 1
        value4 = value2 * value3 - value1

        variables1 = CapFirstChar(Trim(NumberToWords(value1)))

        Select Case value2
            Case 2
                variables2 = "twice"
            Case Else
                variables2 = Trim(NumberToWords(value2)) & " times"
        End Select

        Me.ProblemText = variables1 & " less than " & variables2 & " a number is " & value4 & ". Find the number."
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1018()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value4 = Me.GeneratedValue2
        value2 = myRandom.Next(2, 11)
        ' The answer is value2 times the second seed, so dividing it by value2 gives back that
        ' seed, and value4 then adds the first seed. Example: seeds 4 and 6 with divisor 3 give
        ' answer 18 and total 10.
        value3 = value2 * value4
        value4 = value4 + value1
        leadText = Trim(NumberToWords(value2))

        ' Construct strings
        Me.ProblemText = "The quotient of a number and " & leadText & " increased by " & value1 & " is " & value4 & ". What is the number?"
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1019()
        Dim value1, value2, value3, value4 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        ' The smaller number is the seed, the larger is value2 times it, and the text states their
        ' sum. Example: seed 5 with factor 3 gives sum 20 and solution "5, 15".
        value3 = value1 * value2
        value4 = value1 + value3

        numberText = Trim(NumberToWords(value2))

        Me.ProblemText = "One number is " & numberText & " times another. Their sum is " & value4 & ". Find the numbers."
        Me.ProblemSolution = value1 & ", " & value3
    End Sub

    Private Sub Problem1020()
        Dim value1, value2, value3, value4 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1
        ' value3 keeps the seed as the smaller number and value1 becomes the larger, value2 above
        ' it. Example: seed 12 and gap 5 give sum 29 and solution "17, 12".
        value3 = value1
        value1 = value1 + value2
        value4 = value1 + value3
        numberText = Trim(NumberToWords(value2))

        Me.ProblemText = "The sum of two numbers is " & value4 & ". One number is " & numberText & " less than the other. Find the numbers."
        Me.ProblemSolution = value1 & ", " & value3
    End Sub

    Private Sub Problem1021()
        Dim value1, value2, value3, value4 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1
        value3 = value1
        value1 = value1 + value2
        ' Same pair as the sum version, but the product is stated. Example: seed 4 and gap 3 give
        ' 7 * 4 = 28 and solution "7, 4".
        value4 = value1 * value3
        numberText = Trim(NumberToWords(value2))

        Me.ProblemText = "The product of two numbers is " & value4 & ". One number is " & numberText & " less than the other. What are the numbers?"
        Me.ProblemSolution = value1 & ", " & value3
    End Sub

    Private Sub Problem1022()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        ' The smaller number is the seed and the other is value2 more. Example: seed 9 and gap 4
        ' give sum 22 and solution "9, 13".
        value3 = value1 + value2
        value4 = value1 + value3
        leadText = Trim(NumberToWords(value2))

        Me.ProblemText = "One of two numbers is " & leadText & " more than the other. The sum of the numbers is " & value4 & ". Find the numbers."
        Me.ProblemSolution = value1 & ", " & value3
    End Sub

    Private Sub Problem1023()
        Dim value1, value2, value3, value4 As Integer
        Dim variables1 As String = String.Empty
        Dim variables2 As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        value3 = myRandom.Next(2, 11)
        ' value4 = value2 * (x + value3 * x). Example: seed 2, outer 3 and inner 4 give 3 * (2 +
        ' 8) = 30, answer 2.
        value4 = value2 * (value1 + value3 * value1)

        variables1 = Trim(NumberToWords(value2))
        variables1 = CapFirstChar(variables1)
        variables2 = Trim(NumberToWords(value3))

        Me.ProblemText = variables1 & " times the sum of a number and " & variables2 & " times the number is " & value4 & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1024()
        Dim value1, value2, value3, value4 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1
        value3 = value1 * value2
        value4 = value1 + value3
        numberText = Trim(NumberToWords(value2))

        Me.ProblemText = "The sum of two numbers is " & value4 & ". The larger number is " & numberText & " times the smaller number. What are the numbers?"
        Me.ProblemSolution = value1 & ", " & value3
    End Sub

    Private Sub Problem1025()
        Const maxIterations As Integer = 50
        Const minDenominator As Integer = 2
        Const maxDenominator As Integer = 6
        Const minNumerator As Integer = 1

        Dim counter As Integer
        Dim value1, value2, value3 As Integer
        Dim denominator, numerator As Integer
        Dim leadText1 As String = String.Empty

        Randomize()
        ' Both values start at 0, so the loop runs at least once; it retries while either part
        ' rounds to 0, and stops after 51 passes.
        Do While value3 = 0 Or value2 = 0
            denominator = myRandom.Next(minDenominator, maxDenominator)
            numerator = myRandom.Next(minNumerator, denominator)

            value2 = Me.GeneratedValue1
            value2 = (value2 \ denominator) * denominator
            value3 = (value2 \ denominator) * numerator

            counter += 1
            If counter > maxIterations Then
                Exit Do
            End If
        Loop

        ' The stated sum adds the whole and its fraction. Example: seed 20 with 2/5 gives 20 and
        ' 8, a sum of 28 and the lowercase words "two-fifths".
        value1 = value2 + value3

        leadText1 = GetFraction(numerator, denominator, False)

        Me.ProblemText = "One of two numbers is " & leadText1 & " of the other number. The sum of the numbers is " & value1 & ". Find the numbers."
        Me.ProblemSolution = value2 & ", " & value3
    End Sub

    Private Sub Problem1026()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value3 = myRandom.Next(2, 11)
        ' The answer value3 is added to the seed to make the stated minuend, so (value1 - value3)
        ' is the seed again. Example: seed 6, answer 4 and factor 3 give "Three times the
        ' difference of 10 minus a number is 18".
        value1 = Me.GeneratedValue1 + value3
        value4 = (value1 - value3) * value2
        leadText = Trim(NumberToWords(value2))
        leadText = CapFirstChar(leadText)

        Me.ProblemText = leadText & " times the difference of " & value1 & " minus a number is " & value4 & ". What is the number?"
        Me.ProblemSolution = value3
    End Sub

    Private Sub Problem1027()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value4 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1

        If Utilities.IsNegative(value1) Then
            value4 = Utilities.MakeNegative(value4)
        End If

        ' The larger number is the seed plus a gap whose sign follows the seed through the
        ' Utilities calls. The sum and the difference are stated, and a negative gap is printed as
        ' digits because NumberToWords returns digits for negatives. Example: seed 7 and gap 3
        ' give sum 17, difference "three" and solution "10, 7".
        value2 = value1 + value4
        value3 = value1 + value2
        leadText = Trim(NumberToWords(value4))

        Me.ProblemText = "The sum of two numbers is " & value3 & ". The difference of the same two numbers is " & leadText & ". Find the numbers."
        Me.ProblemSolution = value2 & ", " & value1
    End Sub

    Private Sub Problem1028()
        Dim value1, value2, value3, value4, value5, value6, value7 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value2 = Me.GeneratedValue1
        value5 = myRandom.Next(2, 11)
        value6 = myRandom.Next(2, 11)

        If value2 < 0 Then
            value6 = -(value6)
        End If

        ' The larger number is value6 times the smaller (the seed) plus value5, and the multiplier
        ' is negated when the seed is negative. Example: seed 4, multiplier 3 and addend 2 give
        ' larger 14, difference 10 and solution "4, 14".
        value1 = value2 * value6 + value5

        value7 = value2
        value3 = value1
        value4 = value3 - value7

        variables = Trim(NumberToWords(value6))
        Me.ProblemText = "The difference of two numbers is " & value4 & ". The larger number is " & _
                         value5 & " more than " & variables & " times the smaller number. What are the numbers?"
        Me.ProblemSolution = value7 & ", " & value3
    End Sub

    Private Sub Problem1029()
        Dim value1, value2, value3, value4, value5 As Integer
        Dim numberText As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value3 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1
        ' The greater number is value3 times the seed minus value2. Example: seed 5, factor 4 and
        ' offset 3 give greater 17, sum 22 and solution "17, 5".
        value4 = (value1 * value3) - value2
        value5 = value4 + value1

        numberText = Trim(NumberToWords(value3))

        Me.ProblemText = "The greater of two numbers is " & value2 & " less than " & numberText & " times the smaller number. " & _
                        "Their sum is " & value5 & ". Find the numbers."
        Me.ProblemSolution = value4 & ", " & value1
    End Sub

    Private Sub Problem1030()
        Dim value1, value2, value3, value4, value5 As Integer
        Dim variables1 As String = String.Empty
        Dim variables2 As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 7)
        value3 = myRandom.Next(2, 5)
        value5 = value3 + value2
        value1 = Me.GeneratedValue1
        ' value4 simplifies to value1 * value3, the gap between value5 and value2 times the
        ' number. Example: seed 6, value2 4 and value3 2 give "Four times a number equals 12 less
        ' than six times the number".
        value4 = (value1 * value5) - (value1 * value2)

        variables1 = Trim(NumberToWords(value2))
        variables1 = CapFirstChar(variables1)
        variables2 = Trim(NumberToWords(value5))

        Me.ProblemText = variables1 & " times a number equals " & value4 & " less than " & variables2 & " times the number. What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1031()
        Dim value1, value2, value3 As Integer
        Dim variables1 As String = String.Empty
        Dim variables2 As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)

        If Utilities.IsNegative(value1) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        ' The product is printed as digits at the front of the sentence; only the multiplier is
        ' spelled out. Example: seed 5 and factor 3 give "15 is equal to the product of three and
        ' some number".
        value3 = value2 * value1

        variables1 = Trim(NumberToWords(value2))
        variables2 = Trim(NumberToWords(value3))
        variables2 = CapFirstChar(variables2)

        Me.ProblemText = value3 & " is equal to the product of " & variables1 & " and some number. Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1032()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value3 = Me.GeneratedValue1
        value2 = Me.GeneratedValue2
        ' number - value2 = value3, so the answer is the sum of both seeds. Example: seeds 8 and 5
        ' give "The difference of a number and five is equal to 8" with answer 13.
        value1 = value2 + value3
        variables = Trim(NumberToWords(value2))

        Me.ProblemText = "The difference of a number and " & variables & " is equal to " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1033()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value3 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)

        If Utilities.IsNegative(value3) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        ' The answer is built as the product, so dividing it by the seed gives back the
        ' spelled-out value2. Example: seed 4 and factor 6 give "Six is equal to the quotient of a
        ' number and 4" with answer 24.
        value1 = value2 * value3
        variables = Trim(NumberToWords(value2))
        variables = CapFirstChar(variables)

        Me.ProblemText = variables & " is equal to the quotient of a number and " & value3 & ". Find the number."
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1034()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)
        ' value2 * x = x + value3 holds when value3 = (value2 - 1) * x. Example: seed 5 and factor
        ' 4 give value3 15 and answer 5.
        value3 = (value2 - 1) * value1

        variables = Trim(NumberToWords(value2))
        Me.ProblemText = "The product of " & variables & " and some number is equal to the sum of that number and " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1035()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value1 = Me.GeneratedValue1
        ' The larger number is the seed plus value2, and the text adds it to twice the seed.
        ' Example: seed 6 and gap 3 give 9 + 12 = 21 and solution "9, 6".
        value3 = (2 * value1) + (value1 + value2)
        variables = Trim(NumberToWords(value2))

        Me.ProblemText = "One number is " & variables & " more than another number. The sum of the larger number and twice the smaller number is " & value3 & ". Find the numbers?"
        Me.ProblemSolution = (value1 + value2) & ", " & value1
    End Sub

    Private Sub Problem1036()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value3 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 11)

        If Utilities.IsNegative(value3) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        ' Same construction as the quotient form above, worded as a division. Example: seed 7 and
        ' divisor 3 give "When a number is divided by three, the result is 7" with answer 21.
        value1 = value2 * value3

        variables = Trim(NumberToWords(value2))
        Me.ProblemText = "When a number is divided by " & variables & ", the result is " & value3 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1037()
        Dim value1, value2, value3, value4 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value2 = myRandom.Next(2, 11)
        value3 = Me.GeneratedValue1
        value1 = myRandom.Next(2, 13)
        ' The answer value1 is drawn from 2 to 12 and the seed is the added amount. Example:
        ' factor 4, answer 5 and seed 3 give "If the product of four and a number is increased by
        ' 3, the result is 23".
        value4 = (value2 * value1) + value3

        variables = Trim(NumberToWords(value2))
        Me.ProblemText = "If the product of " & variables & " and a number is increased by " & value3 & ", " & "the result is " & value4 & ". " & "Find the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1038()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText1 As String = String.Empty
        Dim leadText2 As String = String.Empty

        Randomize()
        value2 = Me.GeneratedValue1
        value3 = myRandom.Next(2, 11)
        value1 = myRandom.Next(2, 13)
        ' value3 * x + value2 = x + value4, so value4 is that left side minus x. Example: seed 6,
        ' factor 3 and answer 4 give value4 14.
        value4 = value3 * value1 + value2 - value1
        leadText1 = Trim(NumberToWords(value2))
        leadText1 = CapFirstChar(leadText1)

        Select Case value3
            Case 2
                leadText2 = "twice"
            Case Else
                leadText2 = Trim(NumberToWords(value3)) & " times"
        End Select

        Me.ProblemText = leadText1 & " more than " & leadText2 & " a number is equal to the number increased by " & value4 & ". What is the number?"
        Me.ProblemSolution = value1
    End Sub

    Private Sub Problem1039()
        Dim value1, value2 As Integer

        Randomize()
        value1 = Me.GeneratedValue1
        ' First plus third of x, x+1, x+2 is 2x + 2. Example: seed 10 gives 22 and solution "10,
        ' 11, 12".
        value2 = value1 + (value1 + 2)

        Me.ProblemText = "The sum of the first and third of three consecutive numbers is " & value2 & ". Find the numbers."
        Me.ProblemSolution = value1 & ", " & (value1 + 1) & ", " & (value1 + 2)
    End Sub

    Private Sub Problem1040()
        Dim value1, value2, value3 As Integer
        Dim variables As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value3 = myRandom.Next(2, 11)
        ' The largest, x + 2, plus value3 times the smallest x. Example: seed 5 and factor 3 give
        ' 7 + 15 = 22.
        value2 = value1 + 2 + (value1 * value3)

        Select Case value3
            Case 2
                variables = "twice"
            Case Else
                variables = Trim(NumberToWords(value3)) & " times"
        End Select

        Me.ProblemText = "The sum of the largest and " & variables & " the smallest of three consecutive numbers is equal to " & value2 & ". Find the numbers."
        Me.ProblemSolution = value1 & ", " & (value1 + 1) & ", " & (value1 + 2)
    End Sub

    Private Sub Problem1041()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1

        If Not Utilities.IsEven(value1) Then
            value1 = value1 + 1
        End If

        value3 = myRandom.Next(2, 11)
        ' The smaller even integer x and the larger x + 2 satisfy value3 * x - (x + 2) = value2.
        ' Example: seed 8 and factor 3 give 24 - 10 = 14 and solution "8, 10".
        value2 = value1 * value3 - (value1 + 2)

        Select Case value3
            Case 2
                leadText = "twice"
            Case Else
                leadText = Trim(NumberToWords(value3)) & " times"
        End Select

        Me.ProblemText = "Find two consecutive even integers such that " & leadText & " the smaller decreased by the larger is " & value2 & "."
        Me.ProblemSolution = value1 & ", " & (value1 + 2)
    End Sub

    Private Sub Problem1042()
        Dim value1, value2, value3 As Integer
        Dim leadText As String = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1

        If Utilities.IsEven(value1) Then
            value1 = value1 + 1
        End If

        value3 = myRandom.Next(2, 11)
        ' For odd x and x + 2, value3 * (x + 2) - x = value2. Example: seed 7 and factor 2 give 18
        ' - 7 = 11 and solution "7, 9".
        value2 = (value1 + 2) * value3 - value1

        Select Case value3
            Case 2
                leadText = "twice"
            Case Else
                leadText = Trim(NumberToWords(value3)) & " times"
        End Select

        Me.ProblemText = "Find two consecutive odd integers such that " & leadText & " the larger decreased by the smaller is " & value2 & "."
        Me.ProblemSolution = value1 & ", " & (value1 + 2)
    End Sub

    Private Sub Problem1043()
        Dim value1, value2, value3, value4 As Integer
        Dim leadText1, leadText2 As String
        leadText1 = String.Empty
        leadText2 = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1

        If Not Utilities.IsEven(value1) Then
            value1 = value1 + 1
        End If

        value4 = myRandom.Next(2, 11)
        ' With evens x, x+2, x+4, value2 is value4 * x - (x + 4), and value3 is chosen so value3 +
        ' (x + 2) = value2. Example: seed 6 and factor 4 give value2 14 and value3 6.
        value2 = value4 * value1 - (value1 + 4)
        value3 = value2 - (value1 + 2)

        leadText1 = CapFirstChar(Trim(NumberToWords(value3)))

        Select Case value4
            Case 2
                leadText2 = "twice"
            Case Else
                leadText2 = Trim(NumberToWords(value4)) & " times"
        End Select

        Me.ProblemText = leadText1 & " more than the second of three consecutive even integers is the " & _
                         "same as the difference between the third and " & leadText2 & " the first. " & _
                         "Find the numbers."
        Me.ProblemSolution = value1 & ", " & (value1 + 2) & ", " & (value1 + 4)
    End Sub

    Private Sub Problem1044()
        Dim value1, value2, value3, value4, value5 As Integer
        Dim leadText1, leadText2 As String
        leadText1 = String.Empty
        leadText2 = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        value2 = myRandom.Next(2, 13)
        value3 = myRandom.Next(2, 11)
        value4 = myRandom.Next(2, 11)
        ' The smaller number is the seed and the larger is value2 more. Example: seed 5, gap 4 and
        ' factors 2 and 3 give 2 * 9 + 3 * 5 = 33 and solution "5, 9".
        value5 = value3 * (value1 + value2) + value4 * (value1)

        Select Case value3
            Case 2 : leadText1 = "twice"
            Case Else : leadText1 = Trim(NumberToWords(value3)) & " times"
        End Select

        Select Case value4
            Case 2 : leadText2 = "twice"
            Case Else : leadText2 = Trim(NumberToWords(value4)) & " times"
        End Select

        Me.ProblemText = "One number is " & value2 & " more than another number. The sum of " & _
                         leadText1 & " the larger number and " & _
                         leadText2 & " the smaller is " & _
                         value5 & ". What are the numbers?"
        Me.ProblemSolution = value1 & ", " & (value1 + value2)

    End Sub

    Private Sub Problem1045()
        Dim value1, value2, value3, value4, value5, value6 As Integer
        Dim leadText1, leadText2 As String
        leadText1 = String.Empty
        leadText2 = String.Empty

        Randomize()
        value1 = Me.GeneratedValue1
        If value1 = 0 Then value1 = 2   ' ... Zero would mean duplicate values

        ' Next(5, 11) makes the multiplier 5 to 10, so the largest number is well apart from the
        ' middle one, which is only 6 or 7 above the smallest.
        value2 = myRandom.Next(5, 11)
        value3 = myRandom.Next(6, 8)

        If Utilities.IsNegative(value1) Then
            value2 = Utilities.MakeNegative(value2)
        End If

        value4 = value2 * value1
        value5 = value1 + value3
        ' The smallest is the seed, the middle is the seed plus value3, and the largest is value2
        ' times the seed. Example: seed 3, multiplier 5 and gap 6 give 3 + 9 + 15 = 27 and
        ' solution "3, 9, 15".
        value6 = value1 + value5 + value4

        Select Case value2
            Case 2
                leadText1 = "twice"
            Case Else
                leadText1 = Trim(NumberToWords(value2)) & " times"
        End Select

        leadText2 = Trim(NumberToWords(value3))

        Me.ProblemText = "The sum of three numbers is " & value6 & ". " & _
                         "The largest number is " & leadText1 & " the smallest, " & _
                         "and the smallest is " & leadText2 & " less than the middle number. " & _
                         "Find the numbers."
        Me.ProblemSolution = value1 & ", " & value5 & ", " & value4

    End Sub

    ' *************************************************
    ' *                Utility Functions              *
    ' *************************************************

    Private Function SmallNumToWord(ByVal number As Integer) As String
        ' Numbers from -9 to 9 go through NumberToWords. That returns an empty string for 0 and
        ' digits for negatives, so only 1 to 9 actually become words.
        Select Case number
            Case -9 To 9
                SmallNumToWord = Trim(NumberToWords(number))
            Case Else
                SmallNumToWord = CStr(number)
        End Select
    End Function

    Public Shared Function CapFirstChar(ByVal text As String) As String
        Dim returnText As String
        Dim remainderText As String

        ' Nothing and the empty string are returned unchanged, which guards the Substring calls
        ' below.
        If text Is Nothing Then Return text
        If text = String.Empty Then Return text

        returnText = String.Empty
        remainderText = String.Empty

        ' Only the first character is upper-cased, using the current culture; the rest is kept as
        ' it is. For example, "forty-two" becomes "Forty-two".
        returnText = text.Substring(0, 1).ToUpper(System.Globalization.CultureInfo.CurrentCulture)
        remainderText = text.Substring(1)
        CapFirstChar = returnText & remainderText
    End Function

    Private Function NumberToWords(ByVal number As Integer) As String
        Dim aryNumbers() As String
        Dim aryTenths() As String
        Dim valueX As Integer
        Dim space As String

        ' Words are built recursively by place value, and each word ends with a trailing space
        ' that callers remove with Trim. For example, 305 becomes "three hundred five ".
        Select Case (number)
            Case 0
                ' 0 yields nothing, so a zero remainder such as 40 Mod 10 or 300 Mod 100 adds no
                ' word.
                Return String.Empty                     ' ... Stop running if there is nothing to output
            Case 1 To 19
                aryNumbers = New String(18) {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", _
                                            "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                Return (aryNumbers(number - 1) & " ")   ' ... Do string calcs for 1 to 19

            Case 20 To 99
                aryTenths = New String(7) {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
                ' Fix drops the fraction of number / 10, and subtracting 2 indexes the tens array
                ' from "twenty". For example, 45 gives Fix(4.5) - 2 = 2, which is "forty".
                valueX = Fix(number / 10) - 2
                ' ... Selects the tenths digit in the array
                space = CStr(number)

                ' The second digit decides the joiner: a hyphen before a units word, as in
                ' "forty-five ", and a space when the units digit is 0, as in "forty ".
                If space.Substring(1, 1) <> "0" Then
                    space = "-"
                Else
                    space = " "
                End If

                Return aryTenths(valueX) & space & NumberToWords(number Mod 10) ' ... Do obvious with an array of tenths words

            ' The hundreds digit and the remainder are spelled recursively. For example, 250
            ' becomes "two " & "hundred " & "fifty ".
            Case 100 To 999
                ' ... Select hundreds digit and words for it
                Return NumberToWords((number \ 100)) & "hundred " & NumberToWords((number Mod 100)) ' ... Again column method

            ' For example, 21000 becomes "twenty-one " & "thousand " plus nothing for the zero
            ' remainder.
            Case 1000 To 999999
                ' ... Select thousands and words for it
                Return NumberToWords((number \ 1000)) & "thousand " & NumberToWords((number Mod 1000)) ' ... Again column method

        End Select

        ' Negative numbers and values of a million or more fall through to plain digits.
        Return CStr(number)
    End Function

    Private Function GetFraction(ByVal numerator As Integer, ByVal denominator As Integer, _
                                     Optional ByVal blnLeadUpperCase As Boolean = False) As String
        Dim denomText, numerText As String
        denomText = String.Empty
        numerText = String.Empty

        ' Only denominators 2 to 5 have names; any other denominator leaves denomText empty, so
        ' only the numerator's word is returned.
        Select Case denominator
            Case 2 : denomText = "-half"
            Case 3 : denomText = "-third"
            Case 4 : denomText = "-fourth"
            Case 5 : denomText = "-fifth"
        End Select

        ' A numerator above 1 makes the ending plural. For example, 3 and 4 give "three-fourths",
        ' while 1 and 2 give "one-half".
        If numerator > 1 Then denomText = denomText & "s"
        numerText = Trim(NumberToWords(numerator))

        ' The upper-case form starts a sentence; for example, (2, 3, True) returns "Two-thirds".
        If blnLeadUpperCase Then
            Return CapFirstChar(numerText) & denomText
        Else
            Return numerText & denomText
        End If

    End Function

End Class

End Namespace
