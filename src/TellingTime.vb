' Holds the state of a telling-time exercise set: the generated value sets and the option fields,
' with defaults of analog to digital, 1-minute steps, 12-hour clock, colon format, standard face
' and diameter 140.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
imports ZallaLor.MathResourceStudio.Math

Public Class TellingTime
    Inherits ExerciseSet

#Region "Fields-Private"

    Private _valueSets As New TCollection(Of TellingTimeValueSet)
    Private _conversion As TellingTimeConversionEnumeration = TellingTimeConversionEnumeration.AnalogToDigital
    Private _increments As TellingTimeIncrementEnumeration = TellingTimeIncrementEnumeration.Minute1
    Private _clockType As TimeClockEnumeration = TimeClockEnumeration.Hour12
    Private _format24Hour As TimeFormat24HourEnumeration = TimeFormat24HourEnumeration.Colon
    Private _clockFace As TellingTimeClockFaceEnumerations = TellingTimeClockFaceEnumerations.Standard
    Private _clockDiameter As Integer = 140

#End Region

#Region "Properties-Public"

    ''' <summary>
    ''' The reference is read-only, but the collection is changed in place by generation, reading
    ''' and Shuffle; Clone replaces the field directly.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of TellingTimeValueSet)
        Get
            Return _valueSets
        End Get
    End Property

#End Region

End Class
