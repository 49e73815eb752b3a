' Holds the sizes, value adjustment, unit and missing-side choice for one Pythagorean problem, and
' round-trips them through XML. A new instance draws its missing side at random. WriteXml emits a
' valueSet element with four attributes, and ReadXml reads them back purely by position, so both
' methods must keep the same attribute order. MeasurementUnit is not part of the XML. Clone
' returns a field-by-field copy.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

Namespace Geometry.Pythagorean

    ''' <summary>
    '''   Dimension information for Pythagorean Theorem problems
    ''' </summary>
    ''' <remarks>
    '''   The main reason this class exists is to enable a random set of values to be
    '''   created using the model. The code that creates the values should not reside in the view.
    '''   The "view" for this class is really the problem controls (classes inherited from BaseProblem).
    ''' </remarks>
    Public Class PythagoreanTheoremValueSet
        Implements System.ICloneable

#Region " Fields "

        Private _shapeWidth As Integer
        Private _shapeHeight As Integer
        Private _valuesAdjustment As Decimal
        Private _measurementUnit As String
        ''' <summary>
        ''' Set in the constructor from Utilities.GetRandomInteger(0, 3); the exact range comes from
        ''' that helper.
        ''' </summary>
        Private _missingSide As Integer

#End Region

#Region " Properties "

        Public Property ShapeWidth() As Integer
            Get
                Return _shapeWidth
            End Get
            Set(ByVal Value As Integer)
                _shapeWidth = Value
            End Set
        End Property

        Public Property ShapeHeight() As Integer
            Get
                Return _shapeHeight
            End Get
            Set(ByVal Value As Integer)
                _shapeHeight = Value
            End Set
        End Property

        Public Property ValuesAdjustment() As Decimal
            Get
                Return _valuesAdjustment
            End Get
            Set(ByVal Value As Decimal)
                _valuesAdjustment = Value
            End Set
        End Property

        Public Property MeasurementUnit() As String
            Get
                Return _measurementUnit
            End Get
            Set(ByVal Value As String)
                _measurementUnit = Value
            End Set
        End Property

        Public Property MissingSide() As Integer
            Get
                Return _missingSide
            End Get
            Set(ByVal Value As Integer)
                _missingSide = Value
            End Set
        End Property

#End Region

        Public Sub New()
            _measurementUnit = String.Empty

            ' Each constructed instance draws its own value, so two sets created in a row can
            ' differ. ReadXml later overwrites it when restoring.
            _missingSide = Utilities.GetRandomInteger(0, 3)
        End Sub

        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' A null writer is handed back unchanged and nothing is written.
            If Not (writer Is Nothing) Then
                writer.WriteStartElement("valueSet")
                ' The invariant culture keeps output the same on every machine. For example, an
                ' adjustment of 1.5 is written as "1.5" rather than "1,5". This matches the
                ' invariant parsing in ReadXml.
                writer.WriteAttributeString("shapeWidth", ShapeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("shapeHeight", ShapeHeight.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("valuesAdjustment", ValuesAdjustment.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("missingSide", MissingSide.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        '''   Restores the XML representation of this Shape Set Model.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' Assumes iterator.Current is positioned on the valueSet element written by WriteXml.
            If Not (iterator Is Nothing) Then
                ' Attributes are taken by position, not by name: shapeWidth, shapeHeight,
                ' valuesAdjustment, then missingSide. Reordering them in WriteXml would silently
                ' swap values here, and the results of the Move calls are not checked.
                iterator.Current.MoveToFirstAttribute()
                ShapeWidth = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                ShapeHeight = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                ValuesAdjustment = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                MissingSide = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone copies every field. The shared MeasurementUnit string is immutable,
            ' so changes made to the copy do not affect the original.
            Dim clonedVs As PythagoreanTheoremValueSet = DirectCast(MyBase.MemberwiseClone, PythagoreanTheoremValueSet)

            ' Return the copy.
            Clone = clonedVs
        End Function
    End Class
End Namespace
