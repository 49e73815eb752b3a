' Holds one arithmetic item: two operands, an operation, its result, a display index, and the
' letter and position used for matching. The result is computed with integer arithmetic. WriteXml
' stores every field as an attribute of an operationValues element and ReadXml reads them back by
' position, so both must keep the same attribute order.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math

Namespace BasicNumberOperations
Public Class OperationValues
    Implements ICloneable

#Region "Private Variables"
    ''' <summary>
    ''' Display number, set from 1 upward by MatchUpValueSet.CalculateSolution.
    ''' </summary>
    Private _index As Integer
    Private _operation As OperationEnumeration
    Private _value1 As Integer
    Private _value2 As Integer
    Private _solution As Integer
    ''' <summary>
    ''' Upper-case letter assigned by MatchUpValueSet.SetMatchingIndexes.
    ''' </summary>
    Private _matchLetter As String
    ''' <summary>
    ''' Position of the question that this entry's answer is placed beside in
    ''' MatchUpExercise.SetLocationTop.
    ''' </summary>
    Private _matchIndex As Integer
#End Region

#Region "Properties"
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property
    Public Property Operation() As OperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As OperationEnumeration)
            _operation = value
        End Set
    End Property

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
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

    Public Property MatchLetter() As String
        Get
            Return _matchLetter
        End Get
        Set(ByVal value As String)
            _matchLetter = value
        End Set
    End Property

    Public Property MatchIndex() As Integer
        Get
            Return _matchIndex
        End Get
        Set(ByVal value As Integer)
            _matchIndex = value
        End Set
    End Property
#End Region

#Region "Constructors"
#End Region

    Public Sub CalculateSolution()
        ' An operation that matches none of the cases leaves Solution as it was; sums, differences
        ' and products beyond the Integer range raise OverflowException unless the project turns
        ' off integer overflow checks.
        Select Case Operation
            Case OperationEnumeration.Addition
                Solution = Value1 + Value2
            Case OperationEnumeration.Subtraction
                Solution = Value1 - Value2
            Case OperationEnumeration.Multiplication
                Solution = Value1 * Value2
            Case OperationEnumeration.Division
                ' A zero divisor gives 0 instead of raising DivideByZeroException; a zero dividend
                ' also gives 0, the same as the division would.
                If Value1 = 0 Or Value2 = 0 Then
                    Solution = 0
                Else
                    ' Integer division truncates toward zero: 7 \ 2 is 3 and -7 \ 2 is -3.
                    Solution = Value1 \ Value2
                End If
        End Select

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is a value type or an immutable String.
        Return CType(MyBase.MemberwiseClone, OperationValues)
    End Function

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        ' A null writer is returned unchanged, and nothing is written.
        If writer Is Nothing Then

        Else
            writer.WriteStartElement("operationValues")

            writer.WriteAttributeString("index", _index.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchIndex", _matchIndex.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchLetter", _matchLetter)
            ' Stored as the underlying integer of the enumeration and turned back into the
            ' enumeration in ReadXml.
            writer.WriteAttributeString("operation", CStr(CType(_operation, Integer)))
            writer.WriteAttributeString("solution", _solution.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value1", _value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", _value2.ToString(CultureInfo.InvariantCulture))

            writer.WriteEndElement()

        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then

        Else

            ' Attributes are read in the order WriteXml writes them, not by name, so an attribute
            ' that is reordered or added in the file puts later values into the wrong fields.
            iterator.Current.MoveToFirstAttribute()
            _index = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _matchIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _matchLetter = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ' Converted with a plain CType instead of the invariant-integer helper used for the
            ' other numbers.
            _operation = CType(CType(iterator.Current.Value, Integer), OperationEnumeration)
            iterator.Current.MoveToNextAttribute()
            _solution = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            _value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If
    End Sub

End Class
End Namespace
