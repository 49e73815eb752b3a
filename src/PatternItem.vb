''' <summary>
''' Pairs a string value with an on/off flag and can be cloned by a plain member copy.
''' </summary>
Public Class PatternItem
    Implements ICloneable

#Region "Instance Variables"
    Private _value As String
    Private _active As Boolean

#End Region

#Region "Accessors/Modifiers"
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property

#End Region

#Region "Clone"

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A member-wise copy is a full copy here, because the fields are an immutable String and a
        ' Boolean.
        Return DirectCast(MemberwiseClone(), PatternItem)
    End Function

#End Region

End Class
