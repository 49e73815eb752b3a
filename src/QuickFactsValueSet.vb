' Holds the two operands, the operation and a stored solution for one quick-facts problem, and
' saves and loads them as XML. Solution isn't updated when the values or operation change;
' CalculateSolution has to be called afterwards, and ReadXml doesn't call it either.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Public Class QuickFactsValueSet
    Implements ICloneable

#Region "Declarations"
    Private _operation As QuickFactsOperationEnumeration
    Private _firstValue As Integer
    Private _secondValue As Integer
    ''' <summary>
    ''' Set only by CalculateSolution or the Solution setter, and never written to XML.
    ''' </summary>
    Private _solution As Integer
#End Region

#Region "Properties"
    Public Property Operation() As QuickFactsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As QuickFactsOperationEnumeration)
            _operation = value
        End Set
    End Property
    Public Property FirstValue() As Integer
        Get
            Return _firstValue
        End Get
        Set(ByVal value As Integer)
            _firstValue = value
        End Set
    End Property
    Public Property SecondValue() As Integer
        Get
            Return _secondValue
        End Get
        Set(ByVal value As Integer)
            _secondValue = value
        End Set
    End Property

    Public Property Solution() As Integer
        Get
            Return _solution
        End Get
        Set(ByVal value As Integer)
            _solution = value
        End Set
    End Property
#End Region

#Region "Solution"
    ''' <summary>
    ''' Any other operation value leaves Solution as it was. Division uses integer \, which drops
    ''' the remainder toward zero: 7 and 2 give 3, -7 and 2 give -3.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case Operation
            Case QuickFactsOperationEnumeration.Addition
                Solution = FirstValue + SecondValue
            Case QuickFactsOperationEnumeration.Subtraction
                Solution = FirstValue - SecondValue
            Case QuickFactsOperationEnumeration.Multiplication
                Solution = FirstValue * SecondValue
            Case QuickFactsOperationEnumeration.Division
                ' A zero on either side yields 0, since Nothing is an Integer's default.
                If FirstValue = 0 Or SecondValue = 0 Then
                    Solution = Nothing
                Else
                    Solution = FirstValue \ SecondValue
                End If
        End Select
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Writes one valueSet element with firstValue, secondValue and the operation as its integer
    ''' value; Solution is left out. A Nothing writer is returned as is.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            'ValueSet node
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("firstValue", FirstValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("secondValue", SecondValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("operation", CInt(Operation))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not name, so they must appear in the order WriteXml writes
    ''' them; the iterator must already sit on the element. Operation converts the stored number
    ''' back through CType.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Get the attributes
            iterator.Current.MoveToFirstAttribute()
            FirstValue = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            SecondValue = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Operation = CType(iterator.Current.Value, QuickFactsOperationEnumeration)
        End If
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' All fields are value types, so the copy is fully independent.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone, QuickFactsValueSet)
    End Function
#End Region
End Class
