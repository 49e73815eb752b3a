' Holds one roots problem: the number, the root index, a rounding setting and the solution as
' text. CalculateSolution derives the solution from the other values. WriteXml and ReadXml store
' all four values as attributes of a valueSet element, and every value except the solution text is
' written with invariant culture.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math

Public Class RootsValueSet
    Implements ICloneable

#Region " Private Members "

    Private _numericValue As Integer
    Private _solution As String
    Private _root As Integer
    Private _roundSolutionTo As Integer

#End Region

#Region " Public Properties "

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

    Public Property Root() As Integer
        Get
            Return _root
        End Get
        Set(ByVal value As Integer)
            _root = value
        End Set
    End Property

    Public Property RoundSolutionTo() As Integer
        Get
            Return _roundSolutionTo
        End Get
        Set(ByVal value As Integer)
            _roundSolutionTo = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

#End Region

#Region " Public Methods "

    Public Sub CalculateSolution()
        ' In VB, / always divides in floating point, so 1 / 3 gives 0.333... rather than 0.
        ' Example: NumericValue 10 and Root 2 give Pow(10, 0.5), about 3.16227766.
        Dim d As Decimal = System.Math.Pow(NumericValue, 1 / Root)

        ' A RoundSolutionTo of zero or less leaves the value unrounded.
        If RoundSolutionTo > 0 Then
            d = Math.Utilities.RoundMidPointAwayFromZero(d, RoundSolutionTo)
        End If

        ' The Decimal is turned into text using the current culture, unlike the
        ' invariant-formatted attributes that WriteXml writes.
        Solution = d
    End Sub

    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numericValue", NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution)
            writer.WriteAttributeString("root", Root.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("roundSolutionTo", RoundSolutionTo.ToString(CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, not by name, so they must arrive in the order
            ' WriteXml writes them: numericValue, solution, root, roundSolutionTo.
            iterator.Current.MoveToFirstAttribute()
            NumericValue = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Root = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            RoundSolutionTo = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type or a string, so the copy is independent of the original.
        Return MemberwiseClone()
    End Function

#End Region

End Class
