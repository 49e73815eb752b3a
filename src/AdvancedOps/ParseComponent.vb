' Defines two cloneable data holders. ParseComponent pairs a component type with a value string, a
' display string, a symbol flag, and group and level numbers. PatternItem holds a pattern string
' and an active flag. Neither class does anything beyond storing properties and copying itself.
Namespace AdvancedOps

#Region " Parsing Items "

    Public Class ParseComponent
        Implements ICloneable

        Private _parseType As AdvancedOpsComponentTypeEnumeration
        Public Property ParseType() As AdvancedOpsComponentTypeEnumeration
            Get
                Return _parseType
            End Get
            Set(value As AdvancedOpsComponentTypeEnumeration)
                _parseType = value
            End Set
        End Property

        Private _symbol As Boolean
        Public Property Symbol() As Boolean
            Get
                Return _symbol
            End Get
            Set(value As Boolean)
                _symbol = value
            End Set
        End Property

        ''' <summary>
        ''' Value and DisplayValue start as String.Empty rather than Nothing. Group and Level start
        ''' at 0, and Symbol starts as False.
        ''' </summary>
        Private _value As String = String.Empty
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property

        Private _displayValue As String = String.Empty
        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get
            Set(value As String)
                _displayValue = value
            End Set
        End Property

        Private _group As Integer
        Public Property Group() As Integer
            Get
                Return _group
            End Get
            Set(value As Integer)
                _group = value
            End Set
        End Property

        Private _level As Integer
        Public Property Level() As Integer
            Get
                Return _level
            End Get
            Set(value As Integer)
                _level = value
            End Set
        End Property

        Public Sub New()
            ' default constructor
        End Sub

        ''' <summary>
        ''' Sets only the type and the value, through the properties. DisplayValue stays empty,
        ''' Symbol stays False, and Group and Level stay 0.
        ''' </summary>
        Public Sub New(type As AdvancedOpsComponentTypeEnumeration, value As String)
            Me.ParseType = type
            Me.Value = value
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, which here is fully independent because every
        ''' field is an enum, Boolean, Integer or immutable String. Changing the clone therefore
        ''' never changes the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), ParseComponent)
        End Function

    End Class

#End Region

#Region " Patterns "

    Public Class PatternItem
        Implements ICloneable

        ''' <summary>
        ''' Unlike ParseComponent's strings, this starts as Nothing, so an item created without
        ''' setting Value has no pattern text.
        ''' </summary>
        Private _value As String
        ''' <summary>
        ''' Value of the item.
        ''' </summary>
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property

        Private _active As Boolean
        ''' <summary>
        ''' Gets or sets a value indicating whether the item is active.
        ''' </summary>
        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(value As Boolean)
                _active = value
            End Set
        End Property

        ''' <summary>
        ''' Makes a shallow copy. With only a String field and a Boolean field, the clone is
        ''' independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), PatternItem)
        End Function

    End Class

#End Region

End Namespace
