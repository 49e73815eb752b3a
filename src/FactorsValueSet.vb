' Holds the number for one factors exercise, its computed factor string, and the flag passed to
' the factor calculation. CalculateSolution fills Solution from NumericValue and
' IncludeOneAndNumber, so it must be rerun after either changes. Only NumericValue goes to XML, so
' after ReadXml, Solution keeps its prior value until CalculateSolution is called.
#Region " Imports "

Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

#End Region

Public Class FactorsValueSet
    Implements ICloneable

#Region " Local Variables "
    Private _numericValue As Integer
    Private _solution As String
    Private _includeOneAndNumber As Boolean
#End Region

#Region " Properties "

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

    Public Property IncludeOneAndNumber As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(ByVal value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property

#End Region

#Region " Functions - Calculations "

    Public Sub CalculateSolution()
        ' Solution is a single string built by Utilities.GetFactors, with the flag handed to it
        ' unchanged.
        Me.Solution = Utilities.GetFactors(Me.NumericValue, Me.IncludeOneAndNumber)
    End Sub

#End Region

#Region " Functions - XML (Implementation) "

    Public Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the stored number free of culture-specific separators for
            ' ReadXml to parse.
            writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Reads whichever attribute comes first on the current node, relying on numericValue
            ' being the only attribute WriteXml emits.
            iterator.Current.MoveToFirstAttribute()
            Me.NumericValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#End Region

#Region " Fuctions - Interfaces - ICloneable "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because the fields are an Integer, a Boolean and an immutable
        ' String.
        Return DirectCast(MemberwiseClone, FactorsValueSet)
    End Function

#End Region

End Class
