' Pairs a text value with an on/off flag as a cloneable record; Clone uses MemberwiseClone, so the
' copy starts with the same text and flag, and later changes to either object do not affect the
' other.
Namespace Algebra
Public Class PatternItem
    Implements System.ICloneable

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), PatternItem)
    End Function

    Private _value As String
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

End Class
End Namespace
