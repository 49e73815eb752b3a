Imports System

Namespace Money
    ''' <summary>
    ''' A value and an active flag with no image or position data.
    ''' </summary>
    Public Class SelectedMoneyImage

#Region " Member Variables "

        Private _value As Decimal
        Private _active As Boolean

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Leaves both fields at their defaults, so a new instance reads Value as 0 and Active as
        ''' False until a caller sets them.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region " Public Properties "

        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal Value As Decimal)
                ' Stores any Decimal without checks, so zero and negative amounts are kept as
                ' given.
                _value = Value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal Value As Boolean)
                ' Nothing in this class reacts to the flag; it only holds what callers set.
                _active = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
