' Holds the number for a prime-number exercise and builds its display answer. CalculateSolution
' turns the number's prime factors into text and marks whether the number is prime. Only the
' number is written to and read from XML. Solution therefore has to be recalculated after ReadXml.
Imports ZallaLor.MathResourceStudio.Math
Imports System
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Public Class PrimeNumbersValueSet
  Implements ICloneable

#Region "Private Member Variables"
  Private _numericValue As Integer
  Private _solution As String
#End Region

#Region "Public Properties"
  Public Property NumericValue() As Integer
    Get
      Return _numericValue
    End Get
    Set(ByVal value As Integer)
      _numericValue = value
    End Set
  End Property

  Public Property Solution() As String
    Get
      Return _solution
    End Get
    Set(ByVal value As String)
      _solution = value
    End Set
  End Property
#End Region

  ''' <summary>
  ''' If PrimeFactors returns 2, 2 and 3 for 12, the result is "2", the multiplication symbol, "2",
  ''' the symbol again, "3", then " (No)". Each factor is formatted with "n0" in the current
  ''' culture, so large factors get group separators.
  ''' </summary>
  Public Sub CalculateSolution()
    Dim factors(0) As Long
    Dim solutionBuilder As New StringBuilder()
    factors = Utilities.PrimeFactors(NumericValue)

    For showVariable As Integer = 0 To factors.Length - 1
      If showVariable = factors.Length - 1 Then
        solutionBuilder.Append(factors(showVariable).ToString("n0", CultureInfo.CurrentCulture))
      Else
        solutionBuilder.Append(factors(showVariable).ToString("n0", CultureInfo.CurrentCulture) & My.Resources.SymbolMultiplication)
      End If
    Next

    Dim boolText As String = String.Empty
    If (Utilities.IsNumberPrime(NumericValue)) Then boolText = "Yes" Else boolText = "No"
    solutionBuilder.Append(" (" & boolText & ")")

    Me.Solution = solutionBuilder.ToString()

  End Sub

#Region "XML Reading & Writing"
  ''' <summary>
  ''' Writes a single valueSet element whose only attribute is numericValue, in invariant culture so
  ''' it reads back the same in any locale. A null writer is returned unchanged.
  ''' </summary>
  Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    If Not (writer Is Nothing) Then
      'Write start element.
      writer.WriteStartElement("valueSet")

      'Write exercise properties.
      writer.WriteAttributeString("numericValue", NumericValue.ToString(System.Globalization.CultureInfo.InvariantCulture))

      'Write end element.
      writer.WriteEndElement()
    End If

    Return writer
  End Function

  ''' <summary>
  ''' Reads the value of the first attribute, which matches WriteXml because it writes only
  ''' numericValue. The navigator is left on that attribute.
  ''' </summary>
  Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
    If Not (iterator Is Nothing) Then
      iterator.Current.MoveToFirstAttribute()
      Me.NumericValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
    End If
  End Sub
#End Region

#Region "ICloneable Members"
  ''' <summary>
  ''' A shallow copy is enough because both fields are an Integer and an immutable String.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return CType(MemberwiseClone(), PrimeNumbersValueSet)
  End Function
#End Region
End Class
