' Holds two fraction operands, an operation name and the computed result for one mixed-operations
' exercise. CalculateSolution chooses the arithmetic from the operation string and stores the
' normalized result in Solution, which AcquireFormattedSolution turns into text. WriteXml and
' ReadXml round-trip the set as a valueSet element with an operation attribute and three child
' fraction elements in the order Fraction1, Fraction2, Solution, and reading relies on that order.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math.Utilities

Namespace Fractions
	Public Class MixedOperationsValueSet
		Implements ICloneable

#Region "Variables and Properties"

		Private _fraction1 As Fraction
		Public Property Fraction1() As Fraction
			Get
				Return Me._fraction1
			End Get
			Set(ByVal value As Fraction)
				Me._fraction1 = value
			End Set
		End Property

		Private _fraction2 As Fraction
		Public Property Fraction2() As Fraction
			Get
				Return Me._fraction2
			End Get
			Set(ByVal value As Fraction)
				Me._fraction2 = value
			End Set
		End Property

		Private _solution As Fraction
		Public Property Solution() As Fraction
			Get
				Return Me._solution
			End Get
			Set(ByVal value As Fraction)
				Me._solution = value
			End Set
		End Property

		Private _operation As String
		Public Property Operation() As String
			Get
				Return Me._operation
			End Get
			Set(ByVal value As String)
				Me._operation = value
			End Set
		End Property

#End Region

		Public Sub CalculateSolution()
			' Starts as Nothing, so an operation string other than the four listed, which are
			' matched case-sensitively, leaves Solution as Nothing.
			Dim solution As Fraction = Nothing
			Select Case Me.Operation
				Case "addition"
					solution = Me.Fraction1 + Me.Fraction2
					solution.Normalize(True)
				Case "subtraction"
					solution = Me.Fraction1 - Me.Fraction2
					solution.Normalize(True)
				Case "multiplication"
					solution = Me.Fraction1 * Me.Fraction2
					solution.Normalize(True)
				Case "division"
					solution = Me.Fraction1 / Me.Fraction2
					solution.Normalize(True)
			End Select
			Me.Solution = solution
		End Sub

		Public Function AcquireFormattedSolution() As String
			Return Me.Solution.ToString()
		End Function

#Region "Xml"

		''' <summary>
		''' Returns the same writer so calls can be chained; a Nothing writer is returned as is and
		''' nothing is written. Each fraction writes its own child element inside valueSet.
		''' </summary>
		Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
			If Not writer Is Nothing Then
				writer.WriteStartElement("valueSet")
				writer.WriteAttributeString("operation", Me.Operation)
				writer = Me.Fraction1.WriteXml(writer)
				writer = Me.Fraction2.WriteXml(writer)
				writer = Me.Solution.WriteXml(writer)
				writer.WriteEndElement()
			End If
			Return writer
		End Function

		Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
			If Not iterator Is Nothing Then
				' Expects iterator.Current to sit on the valueSet element: its first attribute is
				' read as the operation, then the navigator goes back to the element before its
				' children are selected.
				iterator.Current.MoveToFirstAttribute()
				Me.Operation = iterator.Current.Value
				iterator.Current.MoveToParent()
				Dim numberIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
				' Each MoveNext steps to the next child element, so the three reads take the first
				' operand, the second operand and the solution in written order.
				numberIterator.MoveNext()
				Me.Fraction1 = ReadFraction(numberIterator)
				numberIterator.MoveNext()
				Me.Fraction2 = ReadFraction(numberIterator)
				numberIterator.MoveNext()
				Me.Solution = ReadFraction(numberIterator)
			End If
		End Sub

		''' <summary>
		''' Reads the first three attributes by position as whole part, numerator and denominator,
		''' parsed as invariant-culture integers, then moves back to the element so the caller's
		''' iterator can advance.
		''' </summary>
		Private Shared Function ReadFraction(ByVal iterator As XPathNodeIterator) As Fraction
			iterator.Current.MoveToFirstAttribute()
			Dim integer1 As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Dim numerator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Dim denominator As Integer = IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToParent()
			Return New Fraction(numerator, denominator, integer1)
		End Function

#End Region

		Public Function Clone() As Object Implements ICloneable.Clone
			' MemberwiseClone shares the operation string, while the three fractions are cloned so
			' changes to the copy leave this set untouched.
			Dim mixedOperationsValueSet As MixedOperationsValueSet = CType(Me.MemberwiseClone(), MixedOperationsValueSet)
			mixedOperationsValueSet.Fraction1 = CType(Me.Fraction1.Clone(), Fraction)
			mixedOperationsValueSet.Fraction2 = CType(Me.Fraction2.Clone(), Fraction)
			mixedOperationsValueSet.Solution = CType(Me.Solution.Clone(), Fraction)
			Return mixedOperationsValueSet
		End Function

	End Class
End Namespace
