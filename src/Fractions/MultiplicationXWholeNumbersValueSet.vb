' Holds the two operands, the answer and a task code for one exercise, and computes, formats,
' saves, loads and copies them. CalculateSolution multiplies the operands into Solution. WriteXml
' stores the three fractions as positional child elements of one valueSet element, and ReadXml
' reads them back by position, so the two must keep the same order.
Imports ZallaLor.MathResourceStudio.Math
Namespace Fractions
Public Class MultiplicationXWholeNumbersValueSet
    Implements ICloneable

    Public Sub New()
    End Sub

    Public Property Fraction1 As Fraction = Nothing
    Public Property Fraction2 As Fraction = Nothing
    Public Property Solution As Fraction = Nothing 'answer
    Public Property Task As Integer 'this results in the follow solution types:
    '0=? of whole number; 1=fraction X whole number

    Public Sub CalculateSolution()
        ' Both operands must be set. The product is normalized before it replaces Solution.
        Dim product As Fraction = Me.Fraction1 * Me.Fraction2
        product.Normalize(True)
        Me.Solution = product
    End Sub
    Public Function AcquireFormattedSolution() As String
        ' Solution must already be set, either by CalculateSolution or by ReadXml.
        Return Me.Solution.ToString()
    End Function

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        ' A Nothing writer is returned as is, and nothing is written.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("task", CType(Me.Task, String))
            ' Children are written as Fraction1, Fraction2, Solution; ReadXml relies on this
            ' order.
            writer = Me.Fraction1.WriteXml(writer)
            writer = Me.Fraction2.WriteXml(writer)
            writer = Me.Solution.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' The task is taken from the first attribute by position, not by name, so it must stay
            ' the element's first attribute.
            iterator.Current.MoveToFirstAttribute() 'iterator now points to first attribute, name="task"
            Me.Task = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent() 'iterator now points back to the element

            Dim childIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            ' Each MoveNext steps to the next child element. The three reads assume exactly three
            ' children in written order.
            childIterator.MoveNext()
            Me.Fraction1 = ReadFraction(childIterator)
            childIterator.MoveNext()
            Me.Fraction2 = ReadFraction(childIterator)
            childIterator.MoveNext()
            Me.Solution = ReadFraction(childIterator)
        End If
    End Sub
    Private Shared Function ReadFraction(ByVal iterator As Xml.XPath.XPathNodeIterator) As Fraction
        iterator.Current.MoveToFirstAttribute() 'iterator now points to first attribute, name="wholeNumber"
        ' Attributes are read by position as whole number, numerator, denominator, then passed to
        ' the constructor as numerator, denominator, whole number.
        Dim X As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute() 'iterator now points to attribute, name="numerator"
        Dim N As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute() 'iterator now points to attribute, name="denominator"
        Dim D As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent() 'iterator now points back to the element
        Return New Fraction(N, D, X)
    End Function


    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim valueSet As MultiplicationXWholeNumbersValueSet = CType(Me.MemberwiseClone(), _
          MultiplicationXWholeNumbersValueSet)
        ' Each fraction is cloned so the copy's operands can change without touching the original.
        ' All three must be non-Nothing.
        valueSet.Fraction1 = CType(Me.Fraction1.Clone, Fraction)
        valueSet.Fraction2 = CType(Me.Fraction2.Clone, Fraction)
        valueSet.Solution = CType(Me.Solution.Clone, Fraction)
        Return valueSet
    End Function
End Class
End Namespace
