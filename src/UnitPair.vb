''' <summary>
''' Groups an original and a converted measures unit with the direction of the conversion between
''' them. Both units start as new instances, so they are not Nothing unless a caller assigns it, and
''' the setters store the given instance itself rather than a copy.
''' </summary>
Public Class UnitPair
    Public Sub New()
    End Sub

    Private _originalUnit As New MeasuresUnit
    Public Property OriginalUnit() As MeasuresUnit
        Get
            Return _originalUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _originalUnit = value
        End Set
    End Property

    Private _convertedUnit As New MeasuresUnit
    Public Property ConvertedUnit() As MeasuresUnit
        Get
            Return _convertedUnit
        End Get
        Set(ByVal value As MeasuresUnit)
            _convertedUnit = value
        End Set
    End Property

    Private _conversionDirection As USMeasureConversionDirectionEnumeration
    Public Property ConversionDirection() As USMeasureConversionDirectionEnumeration
        Get
            Return _conversionDirection
        End Get
        Set(ByVal value As USMeasureConversionDirectionEnumeration)
            _conversionDirection = value
        End Set
    End Property
End Class
