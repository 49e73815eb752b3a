Namespace Math
    ''' <summary>
    ''' The lowest and highest value of one band of equal digit count, for example 10 to 99.
    ''' Utilities.SetRanges builds them, and a balanced draw picks a band first.
    ''' </summary>
    Public Class DigitRange

        Private _min As Long
        Private _max As Long

        Public Property Min() As Long
            Get
                Return Me._min
            End Get
            Set(ByVal Value As Long)
                Me._min = Value
            End Set
        End Property

        Public Property Max() As Long
            Get
                Return Me._max
            End Get
            Set(ByVal Value As Long)
                Me._max = Value
            End Set
        End Property

    End Class
End Namespace
