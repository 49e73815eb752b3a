' Holds one operand at three stages: the raw digits in GeneratedValue, the possibly rounded value
' in ModifiedValue, and the scaled value in DecimalValue, with FormattedValue as its text.
' SetDecimalFormatting reads ModifiedValue and DecimalPlaces, so set those and the Currency and
' DecimalPadding flags before calling it; it fills DecimalValue and then FormattedValue.
' SetFormatting alone rebuilds only the text from a DecimalValue that is already set.
Namespace Math
    ''' <summary>
    ''' One generated operand. GeneratedValue holds the digits without the decimal point, and
    ''' ModifiedValue the same value after any rounding. SetDecimalFormatting places the decimal
    ''' point DecimalPlaces from the right: GeneratedValue 1234 with 2 places gives 12.34.
    ''' </summary>
    Public Class Number
        Implements ICloneable

#Region " Private Variables "
        Private _generatedValue As Long
        Private _modifiedValue As Decimal
        Private _decimalValue As Decimal
        Private _decimalPlaces As Integer
        Private _decimalPadding As Boolean
        Private _rounded As Boolean
        Private _currency As Boolean
        ''' <summary>
        ''' Starts empty rather than Nothing, so reading FormattedValue before any formatting gives
        ''' "".
        ''' </summary>
        Private _formattedValue As String = String.Empty
#End Region

#Region " Properties "
        Public Property GeneratedValue() As Long
            Get
                Return Me._generatedValue
            End Get
            Set(ByVal Value As Long)
                Me._generatedValue = Value
            End Set
        End Property

        Public Property ModifiedValue() As Decimal
            Get
                Return Me._modifiedValue
            End Get
            Set(ByVal Value As Decimal)
                Me._modifiedValue = Value
            End Set
        End Property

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
        ''' Sets DecimalValue from ModifiedValue and DecimalPlaces, then FormattedValue. The
        ''' factor 10^-DecimalPlaces carries that many places, so 1200 with 2 places gives 12.00,
        ''' not 12.
        ''' </summary>
        Public Sub SetDecimalFormatting()
            ' With low word 1 and scale DecimalPlaces this is exactly 10^-DecimalPlaces, e.g. 3
            ' places gives 0.001. A scale above 28 makes the constructor throw, and a negative
            ' DecimalPlaces makes CByte throw an overflow.
            Dim factor As New Decimal(1, 0, 0, False, CByte(Me.DecimalPlaces))
            ' Decimal multiplication adds the scales, so places already in ModifiedValue are kept:
            ' 12.5 with 2 places gives 0.125, not 0.13.
            Me.DecimalValue = Me.ModifiedValue * factor
            Me.SetFormatting()
        End Sub

        ''' <summary>
        ''' Formats DecimalValue as it stands, in the same way as Solution.SetFormatting.
        ''' </summary>
        Public Sub SetFormatting()
            ' The currency text takes precedence, and it is not given DecimalPlaces or
            ' DecimalPadding.
            If Me.Currency Then
                Me.FormattedValue = Utilities.NumberToCurrentCurrency(Me.DecimalValue)
            Else
                Me.FormattedValue = Utilities.FormatNumber(Me.DecimalValue, Me.DecimalPlaces, Me.DecimalPadding)
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Every field is a value type or an immutable string, so this shallow copy shares
            ' nothing with the original.
            Return Me.MemberwiseClone()
        End Function
#End Region

    End Class
End Namespace
