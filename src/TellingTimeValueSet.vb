' Holds the plain settings of one telling-time exercise: the time shown, the direction of the
' conversion, and the clock face, clock type and 24-hour format codes. WriteXml saves them as
' attributes of a single valueSet element. ReadXml restores them by attribute position, so the two
' methods must keep the same attribute order. Clone gives an independent copy.
Option Explicit On
Option Strict On

Imports System
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math.Utilities

Public Class TellingTimeValueSet
    Implements ICloneable

#Region "Properties"

    Private _minutes As Integer
    ''' <summary>The number of minutes past the hour.</summary>
    Public Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Private _hour As Integer
    ''' <summary>The hour.</summary>
    Public Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer; TellingTimeExercise compares it with
    ''' TellingTimeConversionEnumeration.DigitalToAnalog to choose which clock is active.
    ''' </summary>
    Private _conversion As Integer
    ''' <summary>The conversion, digital to analog (0) or analog 
    ''' to digital (1).</summary>
    Public Property Conversion() As Integer
        Get
            Return _conversion
        End Get
        Set(ByVal value As Integer)
            _conversion = value
        End Set
    End Property

    Private _clockFace As Integer
    ''' <summary>The clock face style code.</summary>
    Public Property ClockFace() As Integer
        Get
            Return _clockFace
        End Get
        Set(ByVal value As Integer)
            _clockFace = value
        End Set
    End Property

    Private _clockType As TimeClockEnumeration
    ''' <summary>The type of clock.</summary>
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Private _format24Hour As TimeFormat24HourEnumeration
    ''' <summary>The military format type.</summary>
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

#End Region

#Region "Public"

    ''' <summary>Saves the object data to XML.</summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and is returned as it came in.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the digits the same under any system locale, and
            ' enumerations are written as their integer values. These six attributes are written
            ' in the order ReadXml reads them back.
            writer.WriteAttributeString("conversion", Conversion.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("hour", Hour.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("minutes", Minutes.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("clockFace", ClockFace.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("clockType", CStr(CInt(ClockType)))
            writer.WriteAttributeString("format24Hour", CStr(CInt(Format24Hour)))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>Reads the object data from XML.</summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Reads the attributes strictly by position rather than by name: conversion, hour,
            ' minutes, clockFace, clockType, format24Hour. An element written in another attribute
            ' order, or missing an attribute, would load values into the wrong properties.
            iterator.Current.MoveToFirstAttribute()
            Conversion = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Hour = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Minutes = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ClockFace = IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' The two enumeration values are parsed with CInt and cast back, mirroring how
            ' WriteXml stores them as integers.
            ClockType = CType(CInt(iterator.Current.Value), TimeClockEnumeration)
            iterator.Current.MoveToNextAttribute()
            Format24Hour = CType(CInt(iterator.Current.Value), TimeFormat24HourEnumeration)
        End If
    End Sub

    ''' <summary>Creates a copy of the value set.</summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is an Integer or an enumeration, so the
        ' copy shares no state with the original.
        Return CType(MyBase.MemberwiseClone(), TellingTimeValueSet)
    End Function

#End Region

End Class
