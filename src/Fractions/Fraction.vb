Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio.Math.Utilities

Namespace Fractions
#Region " Fraction Class "
Public Class Fraction
	Implements ICloneable
	Private Const ModuleName As String = "Fraction"

	Private num, den, whl As Int32
#Region "Properties"
	Public Property Numerator() As Int32
		Get
			Return num
		End Get
		Set(ByVal Value As Int32)
			num = Value
		End Set
	End Property

	Public Property Denominator() As Int32
		Get
			Return den
		End Get
		Set(ByVal Value As Int32)
			den = Value
		End Set
	End Property

	Public Property WholeNumber() As Int32
		Get
			Return whl
		End Get
		Set(ByVal Value As Int32)
			whl = Value
		End Set
	End Property

	''' <summary>
	''' The hidden flags take no part in arithmetic or comparison. Operator results are new
	''' fractions with both flags False.
	''' </summary>
	Private _hiddenNumerator As Boolean
	Public Property HiddenNumerator() As Boolean
		Get
			Return _hiddenNumerator
		End Get
		Set(ByVal value As Boolean)
			_hiddenNumerator = value
		End Set
	End Property

	Private _hiddenDenominator As Boolean
	Public Property HiddenDenominator() As Boolean
		Get
			Return _hiddenDenominator
		End Get
		Set(ByVal value As Boolean)
			_hiddenDenominator = value
		End Set
	End Property
#End Region

	''' <summary>
	''' The parts are stored as given, with no reduction or checks. ToString, Add and Multiply treat
	''' a denominator of 0 as a whole-only value.
	''' </summary>
	Public Sub New(ByVal numerator As Int32, ByVal denominator As Int32, ByVal wholeNumber As Int32)
		num = numerator
		den = denominator
		whl = wholeNumber
	End Sub

	''' <summary>
	''' Normalizes a number
	''' </summary>
	''' <remarks>
	''' <para>
	''' Breaks down the fraction such that the denominator is a
	''' positive number and the numerator reduced to its
	''' smallest equivalent
	''' </para>
	''' </remarks>
	Public Sub Normalize(ByVal asMixedNumber As Boolean)
		Dim top As Int32 = num
		Dim bottom As Int32 = den
		Dim whole As Int32 = whl
		Dim divisor As Int32
		' if there is no numerator, there can be no 
		' denominator and thus no fraction
		If top = 0 Then
			' A zero value is stored with denominator 0 and keeps only its whole number, which
			' ToString then shows alone.
			num = 0
			den = 0
			whl = whole
			Exit Sub
		End If
		' if the denominator is negative, negate both parts
		If bottom < 0 Then
			' Moving the sign to the numerator keeps the denominator positive, which the
			' scaled-numerator comparisons in Compare and the relational operators depend on.
			top = 0 - top
			bottom = 0 - bottom
		End If
		' get the greatest common divisor
		divisor = GCD(top, bottom)
		' adjust the fraction to reflect the change
		top = top \ divisor
		bottom = bottom \ divisor
		' Only non-negative improper numerators are split. For 14/4, reduction by 2 gives 7/2, and
		' the split adds 3 to the whole number and leaves 1/2. A negative numerator stays
		' improper.
		If asMixedNumber = True AndAlso top >= bottom Then
			whole = whole + top \ bottom
			top = top Mod bottom
		End If
		' store the normalized fraction
		num = top
		den = bottom
		whl = whole
	End Sub

	Public Sub NormalizeNumerator()
		Dim LoopCounter As Int32
		If num > 1 Then
			' perform the reduction a number of times
			For LoopCounter = 0 To 4
				' decrement the numerator
				' while it and denominator can be divided by the same
				For Kx As Int32 = num To 2 Step -1
					If num Mod Kx = 0 AndAlso den Mod Kx = 0 Then
						num = num - 1
					End If
				Next
			Next
		End If
	End Sub


	''' <summary>
	''' Calculates the greatest common divisor of two numbers
	''' </summary>
	Private Shared Function GCD(ByVal den1 As Int32, ByVal den2 As Int32) As Int32
		Dim c As Int32

		' Math.Abs throws OverflowException for Int32.MinValue.
		den1 = System.Math.Abs(den1)
		den2 = System.Math.Abs(den2)

		' Euclid's algorithm. For GCD(6, 4), 6 Mod 4 = 2, the values swap to (4, 2), 4 Mod 2 = 0,
		' and the result is 2.
		Do
			If den1 < den2 Then
				c = den1
				den1 = den2
				den2 = c
			End If
			' Returns 1 rather than 0 when either value is zero, so a caller dividing by the
			' result never divides by zero.
			If den2 = 0 Then Return 1
			den1 = den1 Mod den2
		Loop While den1 <> 0

		Return den2
	End Function


	''' <summary>
	''' Converts a mixed number to improper fraction format
	''' </summary>
	''' <param name="frac">
	''' The mixed fraction to convert
	''' </param>
	''' <returns>
	''' The improper fraction representing the original
	''' </returns>
	Private Shared Function MixedNumberToImproperFraction(ByVal frac As Fraction) As Fraction
		Dim top As Int32

		' if there is a whole number component to the fraction
		If frac.WholeNumber <> 0 Then
			top = frac.WholeNumber * frac.Denominator + frac.Numerator
		Else
			top = frac.Numerator
		End If

		' create a new fraction object using the new top and denominator and
		' return the improper fraction representation
		Return New Fraction(top, frac.Denominator, 0)
	End Function

	''' <summary>
	''' Represents the fraction as a string
	''' </summary>
	Public Overrides Function ToString() As String
		Try
			' if this is a whole number
			If num = 0 Then
				Return String.Format(
				  CultureInfo.InvariantCulture, "{0}", NumberToCurrentCultureFormat(whl))
			End If

			' if there is no denominator, the fraction is an integer; over 1 the numerator is added to it
			If den = 0 Or den = 1 Then
				Return String.Format(
				  CultureInfo.InvariantCulture, "{0}", NumberToCurrentCultureFormat(If(den = 1, whl + num, whl)))
			End If

			' if the there is no whole number component, return only the fraction
			If whl = 0 Then
				Return String.Format(
				  CultureInfo.InvariantCulture, "{0}/{1}", num, den)
			End If

			' For whole 2 with 3/4 this gives "2 3/4". The whole part goes through
			' NumberToCurrentCultureFormat, while the numerator and denominator use invariant
			' culture.
			Return String.Format(CultureInfo.InvariantCulture, "{0} {1}/{2}",
			   NumberToCurrentCultureFormat(whl), num, den)

		Catch exFormat As FormatException
			Exceptions.Handle(exFormat)
			' A format failure is passed to Exceptions.Handle and yields an empty string instead
			' of propagating.
			Return String.Empty
		Catch exNull As ArgumentNullException
			Exceptions.Handle(exNull)
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Represents the fraction as a decimal
	''' </summary>
	Public Function ToDecimal() As Decimal
		Try
			Dim d As Decimal

			' A zero denominator marks a whole number alone, as in ToString and Add, so only the
			' whole number is counted then. For whole 2 with 3/4 the result is 0.75 + 2 = 2.75.
			If den <> 0 Then d = num / den
			d = d + whl
			Return d

		Catch exZero As DivideByZeroException
			Exceptions.Handle(exZero)
			Return 0
		Catch exArth As ArithmeticException
			Exceptions.Handle(exArth)
			Return 0
		End Try
	End Function

	''' <summary>
	''' Adds two numbers together to form their sum
	''' </summary>
	''' <param name="fraction1">The first fraction to add</param>
	''' <param name="fraction2">The second fraction to add</param>
	''' <returns>Returns the sum of fraction1 and fraction2</returns>
	Public Overloads Shared Operator +(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		Dim top, bottom As Int32

		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		' if one of the denominators is 0 add the other
		If fraction1.num = 0 Or fraction1.den = 0 Then
			Return New Fraction(fraction2.num, fraction2.den, fraction1.whl + fraction2.whl)
		ElseIf fraction2.num = 0 Or fraction2.den = 0 Then
			Return New Fraction(fraction1.num, fraction1.den, fraction1.whl + fraction2.whl)
		End If

		' The result is not reduced, and whole numbers are summed apart from the fraction. For
		' example, 1 3/4 + 1/2 gives whole 1 with 10/8. Call Normalize to reduce it.
		top = (fraction1.num * fraction2.den) + (fraction2.num * fraction1.den)
		bottom = fraction1.den * fraction2.den

		Return New Fraction(top, bottom, fraction1.whl + fraction2.whl)
	End Operator

	Public Overloads Shared Function Add(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		Dim top, bottom As Int32

		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		' if one of the denominators is 0 add the other
		If fraction1.num = 0 Or fraction1.den = 0 Then
			Return New Fraction(fraction2.num, fraction2.den, fraction1.whl + fraction2.whl)
		ElseIf fraction2.num = 0 Or fraction2.den = 0 Then
			Return New Fraction(fraction1.num, fraction1.den, fraction1.whl + fraction2.whl)
		End If

		top = (fraction1.num * fraction2.den) + (fraction2.num * fraction1.den)
		bottom = fraction1.den * fraction2.den

		Return New Fraction(top, bottom, fraction1.whl + fraction2.whl)
	End Function

	''' <summary>
	''' Returns the difference between two fractions
	''' </summary>
	''' <param name="fraction1">The first hand of the difference question</param>
	''' <param name="fraction2">The second hand of the difference question</param>
	''' <returns>Returns the difference between fraction 1 and fraction 2 as a fraction</returns>
	Public Overloads Shared Operator -(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim Number1 As Fraction = MixedNumberToImproperFraction(fraction1)
		Dim Number2 As Fraction = MixedNumberToImproperFraction(fraction2)

		' A zero denominator on either side makes denom 0, and the integer divisions below then
		' throw DivideByZeroException.
		Dim denom As Int32 = Number1.Denominator * Number2.Denominator

		' For 2 1/2 - 3/4 the operands become 5/2 and 3/4, denom is 8, and 20 - 6 gives 14/8 with
		' whole 0. A smaller left operand leaves a negative numerator.
		Dim LeftHand As Int32 = (denom \ Number1.Denominator) * Number1.Numerator
		Dim RightHand As Int32 = (denom \ Number2.Denominator) * Number2.Numerator

		Return New Fraction(LeftHand - RightHand, denom, 0)
	End Operator

	Public Overloads Shared Function Subtract(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim Number1 As Fraction = MixedNumberToImproperFraction(fraction1)
		Dim Number2 As Fraction = MixedNumberToImproperFraction(fraction2)

		Dim denom As Int32 = Number1.Denominator * Number2.Denominator

		Dim LeftNumerator As Int32 = (denom \ Number1.Denominator) * Number1.Numerator
		Dim RightNumerator As Int32 = (denom \ Number2.Denominator) * Number2.Numerator

		Return New Fraction(LeftNumerator - RightNumerator, denom, 0)
	End Function

	''' <summary>
	''' Returns the product of two fractions
	''' </summary>
	''' <param name="fraction1">The first fraction of the multiplication question</param>
	''' <param name="fraction2">The second fraction of the multiplication question</param>
	Public Overloads Shared Operator *(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim den1, den2 As Int32

		den1 = fraction1.den
		' A zero denominator is read as 1, so a whole-only value such as 3 with 0/0 becomes 3/1.
		If den1 = 0 Then den1 = 1
		den2 = fraction2.den
		If den2 = 0 Then den2 = 1

		Dim top1, top2 As Int32

		' Whole numbers are folded in before multiplying. For example, 1 1/2 * 2/3 becomes 3/2 *
		' 2/3 = 6/6, which is not reduced.
		top1 = fraction1.whl * den1 + fraction1.num
		top2 = fraction2.whl * den2 + fraction2.num

		Return New Fraction(top1 * top2, den1 * den2, 0)
	End Operator

	Public Overloads Shared Function Multiply(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim den1, den2 As Int32

		den1 = fraction1.den
		If den1 = 0 Then den1 = 1
		den2 = fraction2.den
		If den2 = 0 Then den2 = 1

		Dim top1, top2 As Int32

		top1 = fraction1.whl * den1 + fraction1.num
		top2 = fraction2.whl * den2 + fraction2.num

		Return New Fraction(top1 * top2, den1 * den2, 0)
	End Function

	''' <summary>
	''' Returns the quotient of two fractions
	''' </summary>
	''' <param name="fraction1">The dividend being divided in the division question</param>
	''' <param name="fraction2">The divisor of the division question</param>
	Public Overloads Shared Operator /(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim den1, den2 As Int32

		den1 = fraction1.den
		If den1 = 0 Then den1 = 1
		den2 = fraction2.den
		If den2 = 0 Then den2 = 1

		Dim top1, top2 As Int32

		top1 = fraction1.whl * den1 + fraction1.num
		top2 = fraction2.whl * den2 + fraction2.num

		' Multiplies by the reciprocal, so 1/2 divided by 3/4 gives 4/6. A divisor whose value is
		' zero yields denominator 0 without throwing.
		Return New Fraction(top1 * den2, den1 * top2, 0)
	End Operator

	Public Overloads Shared Function Divide(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Fraction
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim den1, den2 As Int32

		den1 = fraction1.den
		If den1 = 0 Then den1 = 1
		den2 = fraction2.den
		If den2 = 0 Then den2 = 1

		Dim top1, top2 As Int32

		top1 = fraction1.whl * den1 + fraction1.num
		top2 = fraction2.whl * den2 + fraction2.num

		Return New Fraction(top1 * den2, den1 * top2, 0)
	End Function

	''' <summary>
	''' Determines if two numbers are equivalent
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 equals fraction2</returns>
	Public Overloads Shared Operator =(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		' Compares stored parts, not value, so 1/2 and 2/4 are not equal. Normalize both first to
		' compare by value.
		If fraction1.whl = fraction2.whl And fraction1.num = fraction2.num And fraction1.den = fraction2.den Then
			Return True
		End If
	End Operator

	''' <summary>
	''' Compares stored parts, not value, in the same way as the = operator.
	''' </summary>
	Public Overloads Shared Function Equals(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		If fraction1.whl = fraction2.whl And fraction1.num = fraction2.num And fraction1.den = fraction2.den Then
			Return True
		End If
	End Function

	''' <summary>
	''' Determines if the value of one number is greater than another
	''' Requires number1 &gt; number2 if true
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 is greater than fraction2</returns>
	Public Overloads Shared Operator >(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim num1, num2, den As Int32
		Dim Number1 As New Fraction(fraction1.num, fraction1.den, fraction1.whl)
		Dim Number2 As New Fraction(fraction2.num, fraction2.den, fraction2.whl)

		' Works on copies so Normalize does not change the operands. Whole numbers are compared
		' first for the same reason as in Compare.
		Number1.Normalize(True)
		Number2.Normalize(True)

		If Number1.whl > Number2.whl Then Return True
		If Number1.whl < Number2.whl Then Return False

		If Number1.den <> Number2.den Then
			den = Number1.den * Number2.den
			num1 = (den \ Number1.den) * Number1.num
			num2 = (den \ Number2.den) * Number2.num
		Else
			num1 = Number1.num
			num2 = Number2.num
		End If

		If num1 > num2 Then Return True
	End Operator

	''' <summary>
	''' Compares two fractions for their relative value
	''' </summary>
	Public Overloads Shared Function Compare(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Int32
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim num1, num2, den As Int32
		Dim Number1 As New Fraction(fraction1.num, fraction1.den, fraction1.whl)
		Dim Number2 As New Fraction(fraction2.num, fraction2.den, fraction2.whl)

		' Normalize(True) moves every full unit into the whole number, so for non-negative
		' numerators the remaining parts are below one and whole numbers can be compared first.
		' Working on copies leaves the caller's fractions unchanged.
		Number1.Normalize(True)
		Number2.Normalize(True)

		' check for integers
		If Number1.whl > Number2.whl Then Return 1
		If Number1.whl < Number2.whl Then Return -1

		' check for fractions
		If Number1.den <> Number2.den Then
			' perform normalizations for fractions
			den = Number1.den * Number2.den
			' Both numerators are scaled to the product of the denominators. For 1/3 against 1/4,
			' den is 12, num1 is 4 and num2 is 3, so the result is 1.
			num1 = (den \ Number1.den) * Number1.num
			num2 = (den \ Number2.den) * Number2.num
		Else
			' if the denominators are the same, 
			' then numerators are easy to compare
			num1 = Number1.num
			num2 = Number2.num
		End If

		' perform the comparison
		If num1 > num2 Then
			Return 1
		ElseIf num1 = num2 Then
			Return 0
		Else
			Return -1
		End If
	End Function

	''' <summary>
	''' Determines if the value of one number is less than another
	''' Requires number1 &lt; number2 if true
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 is less than fraction2</returns>
	Public Overloads Shared Operator <(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		Dim num1, num2, den As Int32
		Dim Number1 As New Fraction(fraction1.num, fraction1.den, fraction1.whl)
		Dim Number2 As New Fraction(fraction2.num, fraction2.den, fraction2.whl)

		' Works on copies so Normalize does not change the operands. Whole numbers are compared
		' first for the same reason as in Compare.
		Number1.Normalize(True)
		Number2.Normalize(True)

		If Number1.whl < Number2.whl Then Return True
		If Number1.whl > Number2.whl Then Return False

		If Number1.den <> Number2.den Then
			den = Number1.den * Number2.den
			num1 = (den \ Number1.den) * Number1.num
			num2 = (den \ Number2.den) * Number2.num
		Else
			num1 = Number1.num
			num2 = Number2.num
		End If

		If num1 < num2 Then Return True
	End Operator

	''' <summary>
	''' Determines if the value of one number is less than or equal to another
	''' Requires number1 &lt;= number2 if true
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 is less than or equal to fraction2</returns>
	Public Overloads Shared Operator <=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		If fraction1 = fraction2 Or fraction1 < fraction2 Then Return True
	End Operator

	''' <summary>
	''' Determines if the value of one number is greater than or equal to another
	''' Requires number1 &gt;= number2 if true
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 is greater than or equal to fraction2</returns>
	Public Overloads Shared Operator >=(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1 Is Nothing Then
			Throw New ArgumentNullException("fraction1")
		ElseIf fraction2 Is Nothing Then
			Throw New ArgumentNullException("fraction2")
		End If

		If fraction1 = fraction2 Or fraction1 > fraction2 Then Return True
	End Operator

	''' <summary>
	''' Determines if two numbers are not equal
	''' </summary>
	''' <param name="fraction1">The first fraction to compare</param>
	''' <param name="fraction2">The second fraction to compare</param>
	''' <returns>Returns true if fraction1 does not equal fraction2</returns>
	''' <remarks>
	''' <para>
	''' Two fractions of equal value are not equal if their parts differ
	''' </para>
	''' </remarks>
	Public Overloads Shared Operator <>(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction) As Boolean
		If fraction1.whl <> fraction2.whl Or fraction1.num <> fraction2.num Or fraction1.den <> fraction2.den Then
			Return True
		End If
	End Operator

	''' <summary>
	''' Creates a copy of the fraction
	''' </summary>
	''' <returns>Returns a copy of the fraction</returns>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		' All fields are value types, so this shallow copy is independent of the original and
		' keeps the hidden flags.
		Return MemberwiseClone()
	End Function

	''' <summary>
	''' Writes Fraction properties to xml file structure.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		' A Nothing writer writes nothing and is returned as is. Returning the writer lets calls
		' be chained.
		If writer IsNot Nothing Then
			writer.WriteStartElement("fraction")
			' Invariant culture keeps the numbers in the same form on any locale.
			writer.WriteAttributeString("wholeNumber", Me.WholeNumber.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("numerator", Me.Numerator.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("denominator", Me.Denominator.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("hiddenNumerator", Me.HiddenNumerator)
			writer.WriteAttributeString("hiddenDenominator", Me.HiddenDenominator)
			writer.WriteEndElement()
		End If
		Return writer
	End Function

End Class
#End Region

End Namespace
