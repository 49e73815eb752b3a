''' <summary>
''' Holds an integer decimal-place count together with a selection flag, and Clone returns a copy
''' whose Selected can change without touching the original.
''' </summary>
Public Class DecimalPlace
    Implements ICloneable

    Private _value As Integer

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Both fields are value types, so the member-wise copy is fully independent.
        Return DirectCast(Me.MemberwiseClone(), DecimalPlace)
    End Function

    Public Sub New()
        'for every object a default constructor is needed
    End Sub

    Public Sub New(ByVal value As Integer)
        Me.Value = value
    End Sub

    Private _selected As Boolean

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
        End Set
    End Property

End Class
