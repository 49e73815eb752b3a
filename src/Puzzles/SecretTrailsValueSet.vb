' Holds one set of decimal values for a Secret Trails puzzle, along with a trail of positions into
' those values, an operation, a trail size and a solution. A caller fills Values, supplies the
' trail with AddTrail, then calls CalculateSolution, which derives the solution from the trail
' and, for subtraction, rewrites one value. WriteXml and ReadXml carry the same state as a
' valueSet element with attributes and values and trail children, so their order of attributes and
' elements must stay in step. Clone gives a shallow copy.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Puzzles
	Public Class SecretTrailsValueSet
        Implements ICloneable

#Region " Variable Declarations "

        ''' <summary>
        ''' Positions into _values; the final entry is left out of the sum in CalculateSolution.
        ''' </summary>
        Private _trail() As Int32
        Private _operation As SecretTrailsOperationEnumeration
        Private _trailSize As SecretTrailsTrailSizeEnumeration
        ''' <summary>
        ''' Created in the constructor and never replaced, so Values always returns this same
        ''' collection, which ReadXml clears and refills.
        ''' </summary>
        Private _values As TCollection(Of Decimal)
		Private _solution As Decimal

#End Region

#Region " Constructor "

		Public Sub New()
            _values = New TCollection(Of Decimal)
		End Sub

#End Region

#Region " Public Properties "

        Public Property Operation As SecretTrailsOperationEnumeration
            Get
                Return _operation
            End Get
            Set(value As SecretTrailsOperationEnumeration)
                _operation = value
            End Set
        End Property

        Public Property TrailSize As SecretTrailsTrailSizeEnumeration
            Get
                Return _trailSize
            End Get
            Set(value As SecretTrailsTrailSizeEnumeration)
                _trailSize = value
            End Set
        End Property

        Public ReadOnly Property Values As TCollection(Of Decimal)
            Get
                Return _values
            End Get
        End Property

        Public Property Solution As Decimal
            Get
                Return _solution
            End Get
            Set(value As Decimal)
                _solution = value
            End Set
        End Property

#End Region

#Region " Puzzlemaking Methods "

        ''' <summary>
        ''' Keeps the caller's array itself rather than a copy, so later edits to that array show
        ''' through AcquireTrail and CalculateSolution.
        ''' </summary>
        Public Sub AddTrail(ByVal trail() As Int32)
            _trail = trail
        End Sub

        Public Function AcquireTrail() As Int32()
            Return _trail
        End Function

		''' <summary>
		''' Needs the trail set by AddTrail or ReadXml first. Sums the values at every trail
		''' position except the last: with a three-entry trail whose first two values are 3 and 5,
		''' the solution is 8. For subtraction, the first trail value and the sum then trade places,
		''' so that value becomes 8 and the solution becomes 3, which is 8 minus 5.
		''' </summary>
		Public Sub CalculateSolution()
			Dim i As Int32
			Dim n As Decimal

			For i = 0 To _trail.Length - 2
				n += Values(_trail(i))
			Next

			Solution = n

			If Operation = SecretTrailsOperationEnumeration.Subtraction Then
				Dim x As Decimal = Values(_trail(0))
				Values(_trail(0)) = Solution
				Solution = x
			End If
		End Sub

        ''' <summary>
        ''' Writes the list of values to the XmlWriter object, which is passed in.
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter that is to receive this object's data.</param>
		Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

			' A null writer gets nothing written and is returned as is. Otherwise the enums are
			' written as their integers and the decimals with the invariant culture, so the text
			' does not depend on the current locale.
			If Not writer Is Nothing Then

				'Write the root
				writer.WriteStartElement("valueSet")
                ' ReadXml reads these three attributes by position, so this order must not change.
                writer.WriteAttributeString("operation", CStr(CInt(Operation)))
                writer.WriteAttributeString("trailSize", CStr(CInt(TrailSize)))
                writer.WriteAttributeString("solution", Solution.ToString(System.Globalization.CultureInfo.InvariantCulture))


                writer.WriteStartElement("values")

                For Each v As Decimal In Values
                    writer.WriteElementString("value", v.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Next
                writer.WriteEndElement()

                ' The trail must have been set before writing.
                writer.WriteStartElement("trail")

                Dim i As Int32
                For i = 0 To _trail.Length - 1
                    writer.WriteElementString("value", _trail(i).ToString(System.Globalization.CultureInfo.InvariantCulture))
                Next
                writer.WriteEndElement()

				writer.WriteEndElement()

			End If

			Return writer

		End Function

		''' <summary>
		''' Recreates a SecretTrailsValues object based on the Xml that's passed in.
		''' </summary>
		''' <param name="iterator"></param>
		''' <remarks></remarks>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            Dim iValue As Int32

            ' Expects the iterator to be on the valueSet element, with its next two nodes being
            ' the values and trail elements, because attributes are read by position and the
            ' element is stepped over with MoveNext rather than found by name.
            If Not iterator Is Nothing Then

                'Read the Xml attributes
                iterator.Current.MoveToFirstAttribute()
                Operation = CType(CInt(iterator.Current.Value), SecretTrailsOperationEnumeration)
                iterator.Current.MoveToNextAttribute()
                TrailSize = CType(CInt(iterator.Current.Value), SecretTrailsTrailSizeEnumeration)
                iterator.Current.MoveToNextAttribute()
				Solution = ZallaLor.MathResourceStudio.Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToParent()

                iterator.MoveNext()

                'Read the Values and Trail
                _values.Clear()
                Dim valueIterator As XPathNodeIterator
                valueIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If valueIterator.Count > 0 Then
                    Dim v As Decimal
                    While valueIterator.MoveNext()
                        v = ZallaLor.MathResourceStudio.Math.Utilities.DecimalStringToInvariantDecimal(valueIterator.Current.Value)
                        _values.Add(v)
                    End While
                End If

                iterator.MoveNext()

                Dim trailIterator As XPathNodeIterator
                trailIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If trailIterator.Count > 0 Then
                    Dim trailValue As Int32
                    While trailIterator.MoveNext()
                        trailValue = ZallaLor.MathResourceStudio.Math.Utilities.IntegerStringToInvariantInteger(trailIterator.Current.Value)
                        ' Grows the array one slot per entry, so afterwards its length equals the
                        ' number of entries read, which drops any longer earlier trail.
                        ReDim Preserve _trail(iValue)
                        _trail(iValue) = trailValue
                        iValue += 1
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone is shallow, so the copy shares the values collection and the trail array
        ''' with the original. A subtraction in CalculateSolution on either one changes the values
        ''' both see.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim n As SecretTrailsValueSet

            n = CType(MemberwiseClone(), SecretTrailsValueSet)
            Return n
        End Function
#End Region

	End Class
End Namespace
