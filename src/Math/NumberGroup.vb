Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Math
    ''' <summary>
    ''' The numbers of one exercise and its answer. The exercises read Numbers by position, so
    ''' the order they are added in is the order they are shown in.
    ''' </summary>
    Public Class NumberGroup
        Implements ICloneable

#Region " Private Variables "
        Private _numbers As New TCollection(Of Number)
        Private _solution As New Solution
        Private _verticalOrientation As Boolean
#End Region

#Region " Properties "
        Public ReadOnly Property Numbers() As TCollection(Of Number)
            Get
                Return Me._numbers
            End Get
        End Property

        Public ReadOnly Property Solution() As Solution
            Get
                Return Me._solution
            End Get
        End Property

        ''' <summary>
        ''' Set when the exercise is laid out stacked, so its answer is padded to the places of
        ''' the numbers above it.
        ''' </summary>
        Public Property VerticalOrientation() As Boolean
            Get
                Return Me._verticalOrientation
            End Get
            Set(ByVal Value As Boolean)
                Me._verticalOrientation = Value
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' The copy gets its own numbers and solution, so editing it leaves this group as it is.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedGroup As NumberGroup = CType(Me.MemberwiseClone(), NumberGroup)
            clonedGroup._numbers = CType(Me._numbers.Clone(), TCollection(Of Number))
            clonedGroup._solution = CType(Me._solution.Clone(), Solution)
            Return clonedGroup
        End Function
#End Region

    End Class
End Namespace
