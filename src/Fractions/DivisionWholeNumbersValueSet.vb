' Holds the two operands, their computed quotient and an integer task code for one division
' exercise, and writes them to or reads them from XML. CalculateSolution divides Fraction1 by
' Fraction2 through the Fraction division operator and normalizes the result. WriteXml emits a
' valueSet element with a task attribute, followed by three fraction elements. ReadXml reads these
' back purely by position, so the two methods must keep the same order.
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions

    Public Class DivisionWholeNumbersValueSet
        Implements ICloneable

#Region "Variables"

        Private _fraction1 As Fraction
        Private _fraction2 As Fraction
        Private _solution As Fraction
        ''' <summary>
        ''' Compared against TaskEnumeration values such as WholeNumbersByFractions to decide which
        ''' operand's whole number the editor receives.
        ''' </summary>
        Private _task As Integer

#End Region ' Variables

#Region "Properties"

        Public Property Fraction1() As Fraction
            Get
                Return _fraction1
            End Get
            Set(ByVal value As Fraction)
                _fraction1 = value
            End Set
        End Property

        Public Property Fraction2() As Fraction
            Get
                Return _fraction2
            End Get
            Set(ByVal value As Fraction)
                _fraction2 = value
            End Set
        End Property

        Public Property Solution() As Fraction
            Get
                Return _solution
            End Get
            Set(ByVal value As Fraction)
                _solution = value
            End Set
        End Property

        Public Property Task() As Integer
            Get
                Return _task
            End Get
            Set(ByVal value As Integer)
                _task = value
            End Set
        End Property

#End Region ' Properties

#Region "Modifiers (properties - stuff you might call 'attributes')"

        ''' <summary>
        ''' Overwrites Solution with the normalized quotient. It has to run again whenever either
        ''' operand changes, as Edit does after the dialog is confirmed.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim s As Fraction = Fraction1 / Fraction2
            s.Normalize(True)
            Solution = s

        End Sub

        Public Function AcquireFormattedSolution() As String
            Return Solution.ToString()

        End Function

#End Region ' Modifiers (properties - stuff you might call 'attributes')

#Region "Disposable, Cloning implementation, Equates (for collections)"

        ''' <summary>
        ''' Each fraction is cloned so that the copy can be changed without touching the original.
        ''' The task is a plain value and is already copied by MemberwiseClone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim cln As DivisionWholeNumbersValueSet = MyBase.MemberwiseClone
            cln._fraction1 = CType(_fraction1.Clone, Fraction)
            cln._fraction2 = CType(_fraction2.Clone, Fraction)
            cln._solution = CType(_solution.Clone, Fraction)
            Return cln

        End Function

#End Region ' Disposable/cloning, equates (for collections)

#Region "Schema sharing (XML Serialization)"

        ''' <summary>
        ''' A null writer is returned as it is, with nothing written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If Not (writer Is Nothing) Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("task", CStr(Task))
                writer = Fraction1.WriteXml(writer)
                writer = Fraction2.WriteXml(writer)
                writer = Solution.WriteXml(writer)
                writer.WriteEndElement()

            End If

            Return writer

        End Function

        ''' <summary>
        ''' Expects the iterator to sit on the valueSet element. Its first attribute is read as the
        ''' task, then MoveToParent returns to the element before its element children are read in
        ''' the order Fraction1, Fraction2, Solution, the same order WriteXml uses.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If Not (iterator Is Nothing) Then
                iterator.Current.MoveToFirstAttribute()
                Task = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToParent()
                Dim child As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                child.MoveNext()
                Fraction1 = ReadFraction(child)
                child.MoveNext()
                Fraction2 = ReadFraction(child)
                child.MoveNext()
                Solution = ReadFraction(child)
            End If

        End Sub

        ''' <summary>
        ''' Internal utility routine that reads an XPath of type Fraction.
        ''' </summary>
        ''' <param name="iterator">The iterator.</param>
        ''' <returns>The fraction.</returns>
        Private Shared Function ReadFraction(ByVal iterator As XPathNodeIterator) As Fraction
            ' Attributes are read by position as whole number, numerator and denominator, while
            ' the constructor takes numerator, denominator and whole. MoveToParent returns to the
            ' element so that the caller's next MoveNext continues from it.
            iterator.Current.MoveToFirstAttribute()
            Dim whole As Integer = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Dim num As Integer = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Dim denom As Integer = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent()
            Return New Fraction(num, denom, whole)

        End Function

#End Region ' Schema sharing (XML Serialization)

    End Class

End Namespace
