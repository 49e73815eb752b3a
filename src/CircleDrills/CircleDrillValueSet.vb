' Holds a circle drill's target, operation and per-position numbers, and computes each position's
' answer. CalculateSolution combines the target with each value; for division it works backwards,
' treating the entered numbers as the answers. WriteXml and ReadXml save and restore the target
' and one number per position, and Clone makes a copy that shares neither array.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports System.Xml.XPath
Imports System.Xml

Namespace CircleDrills
Public Class CircleDrillValueSet
    Implements ICloneable

    ''' <summary>
    ''' An upper bound of 10 gives 11 slots each. AddValues or ReadXml can replace _values with an
    ''' array of another length, while CalculateSolution indexes _solutions by _values' positions,
    ''' so _values must be no longer than _solutions.
    ''' </summary>
    Private _values(10) As Decimal
    Private _solutions(10) As Decimal
    ' Set once division has taken the values as its answers, so later calls keep those answers.
    Private _answersTaken As Boolean

    Public Property Target() As Decimal
        Get
            Return _Target
        End Get
        Set(ByVal Value As Decimal)
            _Target = Value
        End Set
    End Property
    Private _Target As Decimal

    Public Property Operation() As Integer
        Get
            Return _Operation
        End Get
        Set(ByVal Value As Integer)
            _Operation = Value
        End Set
    End Property
    Private _Operation As Integer

    ''' <summary>
    ''' Keeps the caller's array itself rather than a copy, so later writes to that array also
    ''' change this set.
    ''' </summary>
    Public Sub AddValues(ByVal values() As Decimal)
        Me._values = values
    End Sub

    Public Sub CalculateSolution()

        ' With Target 7 and value 3, addition stores 10, subtraction 4 and multiplication 21. An
        ' Operation outside the four cases leaves _solutions as they were.
        Select Case Operation
            Case Enums.OperationsEnumeration.Addition
                For i As Integer = 0 To _values.Length - 1
                    Me._solutions(i) = Target + _values(i)
                Next

            Case Enums.OperationsEnumeration.Subtraction
                For i As Integer = 0 To _values.Length - 1
                    Me._solutions(i) = Target - _values(i)
                Next

            Case Enums.OperationsEnumeration.Multiplication
                For i As Integer = 0 To _values.Length - 1
                    Me._solutions(i) = Target * _values(i)
                Next

            ' For division, each entered value becomes the answer on the first call, and the shown
            ' value becomes answer × Target. With Target 4 and value 3, the ring shows 12 and the
            ' answer is 3; after Target is edited to 5, the next call shows 15 and keeps 3.
            Case Enums.OperationsEnumeration.Division
                If Not _answersTaken Then
                    For i As Integer = 0 To _values.Length - 1
                        Me._solutions(i) = _values(i)
                    Next
                    _answersTaken = True
                End If

                For i As Integer = 0 To _values.Length - 1
                    Me._values(i) = Me._solutions(i) * Target
                Next

        End Select
    End Sub

    ''' <summary>
    ''' No bounds check is made, so an index past the end of the array throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function AcquireSolution(ByVal index As Integer) As Decimal
        Return _solutions(index)
    End Function

    Public Function AcquireValue(ByVal index As Integer) As Decimal
        Return _values(index)
    End Function

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("target", Target.ToString(CultureInfo.InvariantCulture))
            ' Division writes the answers, which are the numbers originally entered, not the
            ' derived ring values. ReadXml loads them into _values, and a fresh set's first
            ' CalculateSolution takes them as answers again, so a round trip rebuilds the same
            ' drill.
            If Me.Operation = Enums.OperationsEnumeration.Division Then
                For i As Integer = 0 To _values.Length - 1
                    writer.WriteElementString("value", _solutions(i).ToString(CultureInfo.InvariantCulture))
                Next
            Else
                For i As Integer = 0 To _values.Length - 1
                    writer.WriteElementString("value", _values(i).ToString(CultureInfo.InvariantCulture))
                Next
            End If
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If (Not iterator Is Nothing) Then
            ' Expects the iterator on a valueSet element whose first attribute is the target;
            ' moving to the parent returns from that attribute to the element before its children
            ' are read.
            iterator.Current.MoveToFirstAttribute()
            Me.Target = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToParent()

            Dim i As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

            Dim value As Decimal
            Dim index As Integer
            While i.MoveNext()
                value = Math.Utilities.DecimalStringToInvariantDecimal(i.Current.Value)

                ' Grows _values by one slot per child element, so it ends up exactly as long as
                ' the count read; with no child elements, _values keeps its previous contents.
                ' Operation is not stored in the XML, so the caller must set it.
                ReDim Preserve _values(index)
                _values(index) = value

                index += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Copies both arrays so that the clone's CalculateSolution cannot write into this set's
    ''' arrays; Target, Operation and _answersTaken are copied by MemberwiseClone.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Dim valueSet As CircleDrillValueSet
        valueSet = CType(Me.MemberwiseClone(), CircleDrillValueSet)
        If Me._values IsNot Nothing Then valueSet._values = CType(Me._values.Clone(), Decimal())
        If Me._solutions IsNot Nothing Then valueSet._solutions = CType(Me._solutions.Clone(), Decimal())
        Return valueSet
    End Function
End Class
End Namespace
