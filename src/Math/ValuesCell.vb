' One cell of a ValuesTable grid, placed by zero-based row and column indices. Value holds either
' a header number or a computed result. Remainder holds what integer division leaves over.
Namespace Math
    Public Class ValuesCell
        Implements ICloneable

#Region " Private Variables "
        Private _columnIndex As Integer ' Column Index (For Column 1, value = 0)
        Private _rowIndex As Integer ' Row Index (For Row 1, value = 0)
        Private _value As Integer ' The cell's value
        ''' <summary>
        ''' ValuesTable writes this through SetCellValue, whose remainder defaults to 0. As a
        ''' result, only DivideValues stores a nonzero remainder here.
        ''' </summary>
        Private _remainder As Integer
#End Region

#Region " Properties "
        Public Property ColumnIndex() As Integer
            Get
                Return Me._columnIndex
            End Get
            Set(ByVal Value As Integer)
                Me._columnIndex = Value
            End Set
        End Property

        Public Property RowIndex() As Integer
            Get
                Return Me._rowIndex
            End Get
            Set(ByVal Value As Integer)
                Me._rowIndex = Value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return Me._value
            End Get
            Set(ByVal Value As Integer)
                Me._value = Value
            End Set
        End Property

        Public Property Remainder() As Integer
            Get
                Return Me._remainder
            End Get
            Set(ByVal Value As Integer)
                Me._remainder = Value
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' MemberwiseClone is a full copy here because all four fields are integers.
        ''' ValuesTable.Clone depends on this to give a cloned table independent cells.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Return a copy of the ValuesCell instance
            Return Me.MemberwiseClone
        End Function
#End Region

    End Class
End Namespace
