' Holds a decimal answer together with the settings that decide how it is shown. FormattedValue is
' not kept in step automatically. SetFormatting must be called after DecimalValue, Currency,
' DecimalPlaces or DecimalPadding change, or the text goes stale. Until the first call, the text
' stays empty.
Namespace Math
    Public Class Solution
        Implements ICloneable

#Region " Private Variables "
        Private _decimalValue As Decimal
        Private _decimalPlaces As Integer
        Private _decimalPadding As Boolean
        Private _rounded As Boolean
        Private _formattedValue As String = String.Empty
        Private _currency As Boolean
#End Region

#Region " Properties "
        Public Property DecimalValue() As Decimal
            Get
                Return Me._decimalValue
            End Get
            Set(ByVal Value As Decimal)
                Me._decimalValue = Value
            End Set
        End Property

        Public Property DecimalPlaces() As Integer
            Get
                Return Me._decimalPlaces
            End Get
            Set(ByVal Value As Integer)
                Me._decimalPlaces = Value
            End Set
        End Property

        Public Property DecimalPadding() As Boolean
            Get
                Return Me._decimalPadding
            End Get
            Set(ByVal Value As Boolean)
                Me._decimalPadding = Value
            End Set
        End Property

        Public Property Rounded() As Boolean
            Get
                Return Me._rounded
            End Get
            Set(ByVal Value As Boolean)
                Me._rounded = Value
            End Set
        End Property

        Public Property Currency() As Boolean
            Get
                Return Me._currency
            End Get
            Set(ByVal Value As Boolean)
                Me._currency = Value
            End Set
        End Property

        Public Property FormattedValue() As String
            Get
                Return Me._formattedValue
            End Get
            Set(ByVal Value As String)
                Me._formattedValue = Value
            End Set
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' Currency wins over the other settings. When it is set, DecimalPlaces and DecimalPadding
        ''' are ignored and the text comes from Utilities.NumberToCurrentCurrency.
        ''' </summary>
        Public Sub SetFormatting()
            If Me.Currency Then
                Me.FormattedValue = Utilities.NumberToCurrentCurrency(Me.DecimalValue)
            Else
                Me.FormattedValue = Utilities.FormatNumber(Me.DecimalValue, Me.DecimalPlaces, Me.DecimalPadding)
            End If
        End Sub

        ''' <summary>
        ''' A shallow copy is enough because every field is a Decimal, Integer, Boolean or String.
        ''' The clone therefore shares no mutable state with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

#End Region

    End Class
End Namespace
