' Holds one parsed component as a plain mutable record: its own type, the types recorded for the
' components before and after it, a symbols flag, raw and display text, and two integers named
' Group and Level. Each property simply reads or writes its backing field without checks. Clone
' gives an independent copy because every field is a value type or an immutable string.
Namespace Algebra
Public Class ParseComponent
    Implements System.ICloneable

    ''' <summary>
    ''' Leaves every field at its default: the three type fields at the enum's zero value, Symbol
    ''' False, Group and Level 0, and both strings empty.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the type and raw text, so DisplayValue stays empty and the neighbour types,
    ''' Symbol, Group and Level keep their defaults until set separately.
    ''' </summary>
    Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
        ParseType = type
        ' Me is needed because VB names are case-insensitive, so the parameter value hides the
        ' Value property here.
        Me.Value = value
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(MemberwiseClone(), ParseComponent)
    End Function

    Private _parseType As AlgebraComponentTypeEnumeration
    Public Property ParseType() As AlgebraComponentTypeEnumeration
        Get
            Return _parseType
        End Get
        Set(ByVal value As AlgebraComponentTypeEnumeration)
            _parseType = value
        End Set
    End Property

    Private _leadingComponent As AlgebraComponentTypeEnumeration
    Public Property LeadingComponent() As AlgebraComponentTypeEnumeration
        Get
            Return _leadingComponent
        End Get
        Set(ByVal value As AlgebraComponentTypeEnumeration)
            _leadingComponent = value
        End Set
    End Property

    Private _followingComponent As AlgebraComponentTypeEnumeration
    Public Property FollowingComponent() As AlgebraComponentTypeEnumeration
        Get
            Return _followingComponent
        End Get
        Set(ByVal value As AlgebraComponentTypeEnumeration)
            _followingComponent = value
        End Set
    End Property

    Private _symbol As Boolean     'whether or not the component consists of symbols
    Public Property Symbol() As Boolean
        Get
            Return _symbol
        End Get
        Set(ByVal value As Boolean)
            _symbol = value
        End Set
    End Property

    Private _value As String = String.Empty
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Private _displayValue As String = String.Empty
    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Private _group As Integer
    Public Property Group() As Integer
        Get
            Return _group
        End Get
        Set(ByVal value As Integer)
            _group = value
        End Set
    End Property


    Private _level As Integer
    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

End Class
End Namespace
