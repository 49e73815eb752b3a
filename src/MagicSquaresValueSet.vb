' Holds one magic square's size, numbers and magic number, and saves and loads them as XML.
' Numbers are filled through AddNumbers or ReadXml. After that, CalculateSolution derives the
' magic number and SetHints marks random cells as hints. Only the size and the values are written
' to XML.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math

Public Class MagicSquaresValueSet
    Implements ICloneable

    Private _numbers As TCollection(Of MagicSquaresNumber) = New TCollection(Of MagicSquaresNumber)

    Public Property SquareSize() As MagicSquaresSizeEnumeration

    Public ReadOnly Property Numbers() As TCollection(Of MagicSquaresNumber)
        Get
            Return _numbers
        End Get
    End Property

    Public Property MagicNumber() As Integer

#Region "Methods"

    ''' <summary>
    ''' Keeps the caller's collection itself rather than a copy.
    ''' </summary>
    Public Sub AddNumbers(ByVal numbers As TCollection(Of MagicSquaresNumber))
        _numbers = numbers
    End Sub

    ''' <summary>
    ''' Three by three gives three times the value at index 4: 5 gives 15. Four by four sums indexes
    ''' 0 to 3: 16+3+2+13 gives 34. Other sizes leave MagicNumber unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case Me.SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                Me.MagicNumber = (Me.Numbers(4).Value * 3)

            Case MagicSquaresSizeEnumeration.FourXFour
                Me.MagicNumber = Me.Numbers(0).Value + Me.Numbers(1).Value + Me.Numbers(2).Value + Me.Numbers(3).Value

        End Select
    End Sub

    ''' <summary>
    ''' Clears every hint, then marks the positions named by the first numberOfHints entries of a
    ''' scrambled list of 9 or 16 integers. numberOfHints must not exceed that count; 0 gives no
    ''' hints.
    ''' </summary>
    Public Sub SetHints(ByVal numberOfHints As Integer)
        Dim scrambledIndexes As TCollection(Of Integer) = New TCollection(Of Integer)
        Dim index As Integer

        For i As Integer = 0 To Me.Numbers.Count - 1
            Me.Numbers(i).IsHint = False
        Next

        Select Case Me.SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                scrambledIndexes = Math.Utilities.GetScrambledIntegers(9)
                For i As Integer = 0 To numberOfHints - 1
                    index = scrambledIndexes(i)
                    Me.Numbers(index).IsHint = True
                Next

            Case MagicSquaresSizeEnumeration.FourXFour
                scrambledIndexes = Math.Utilities.GetScrambledIntegers(16)
                For i As Integer = 0 To numberOfHints - 1
                    index = scrambledIndexes(i)
                    Me.Numbers(index).IsHint = True
                Next

        End Select
    End Sub

#End Region

#Region "IsEqual"

    ''' <summary>
    ''' Compares values by position and ignores IsHint, so the same numbers in another order are
    ''' unequal.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of MagicSquaresNumber)) As Boolean
        If target.Count <> Me.Numbers.Count Then Return False

        For i As Integer = 0 To target.Count - 1
            If Me.Numbers(i).Value <> target(i).Value Then Return False
        Next
        Return True
    End Function

#End Region

#Region "WriteXml"
    ''' <summary>
    ''' Stores the size as the enum's integer and uses invariant-culture values so the text reads
    ''' back the same anywhere.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("squareSize", CStr(CInt(Me.SquareSize)))

            For index As Integer = 0 To Me.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.Numbers(index).Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function
#End Region

#Region "ReadXml"
    ''' <summary>
    ''' The current node's first attribute gives the size, and each later node's first attribute
    ''' gives a value, which is appended to any existing Numbers.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.SquareSize = CType(CInt(iterator.Current.Value), MagicSquaresSizeEnumeration)
            iterator.Current.MoveToParent()
            While iterator.MoveNext
                iterator.Current.MoveToFirstAttribute()
                Dim number As New MagicSquaresNumber
                number.Value = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                Me.Numbers.Add(number)
                iterator.Current.MoveToParent()
            End While
        End If
    End Sub
#End Region

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the Numbers collection.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone, MagicSquaresValueSet)
    End Function

End Class

''' <summary>
''' IsHint cells become non-answer cells in the exercise grid.
''' </summary>
Public Class MagicSquaresNumber
    Public Property Value() As Integer
    Public Property IsHint() As Boolean
End Class
