''' <summary>
''' Pairs a source unit with its converted unit and the conversion direction.
''' </summary>
Public Class MetricUnitPair
    Public Property OriginalUnit() As New MetricMeasuresUnit
    Public Property ConvertedUnit() As New MetricMeasuresUnit
    Public Property ConversionDirection() As MetricConversionDirectionEnumeration
End Class
