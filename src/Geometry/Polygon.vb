Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

Namespace Geometry
''' <summary>
''' Class that holds Shape metafiles
''' </summary>
''' <remarks></remarks>
Public Class Polygon
    Implements ICloneable, IDisposable

#Region " Constructor "

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        ' no code needed upon instantiation at this time
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Metafile image
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Image() As Metafile
        Get
            Return InternalImage
        End Get
        Set(ByVal value As System.Drawing.Imaging.Metafile)
            InternalImage = value
        End Set
    End Property

    ''' <summary>
    ''' Polygon name (e.g., triangleRight)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Private _name As String = String.Empty


    ''' <summary>
    ''' Number of polygon sides
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property
    Private _sides As Integer

#End Region

#Region " Private Properties "

    ''' <summary>
    ''' Left (horizontal) offset where shape is drawn
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Private _left As Integer


    ''' <summary>
    ''' Top (vertical) offset where shape is drawn
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property
    Private _top As Integer

    ''' <summary>
    ''' Shape width
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Private _width As Integer


    ''' <summary>
    ''' Shape height
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Private _height As Integer


#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Acquires metafile image
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AcquireMetaImage()
        ' The lowered name becomes the embedded resource name, so "triangleRight" asks for
        ' "triangleright.wmf". Lowering with InvariantCulture keeps the name the same under any
        ' user culture.
        InternalImage = Utilities.GetMetaImageFromAssembly(_name.ToLower(Globalization.CultureInfo.InvariantCulture) & ".wmf")
    End Sub


    ''' <summary>
    ''' Polygons are drawn here
    ''' </summary>
    ''' <param name="graphics">Graphics object</param>
    ''' <param name="zoom">Zoom factor to use</param>
    ''' <param name="offsetLeft">Left offset</param>
    ''' <param name="offsetTop">Top offset</param>
    ''' <param name="stringFormat">String format for text</param>
    ''' <remarks></remarks>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal stringFormat As StringFormat)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Left and Top are scaled by zoom before the offsets are subtracted, so the offsets are in
        ' zoomed units. For example, Left 100, zoom 1.5 and offsetLeft 20 give ox = 130.
        Dim ox As Single = (Me.Left * zoom) - offsetLeft
        Dim oy As Single = (Me.Top * zoom) - offsetTop
        Dim w As Single = (Me.Width * zoom)
        Dim h As Single = (Me.Height * zoom)

        Dim r As New RectangleF(ox, oy, w, h)

        ' DrawImage throws ArgumentNullException when no image has been acquired. Those errors and
        ' GDI+ failures are swallowed, so the page keeps drawing and this polygon leaves a blank
        ' area.
        Try
            graphics.DrawImage(InternalImage, r)
        Catch ex As System.Runtime.InteropServices.ExternalException
        Catch ex As ArgumentNullException
        Catch ex As ArgumentException
        End Try

    End Sub


    ''' <summary>
    ''' Clones a Polygon object
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone would share one Metafile between both objects, and disposing either
        ' would then dispose the other's picture. The clone gets its own copy of the image
        ' instead.
        Dim returnPolygon As Polygon = DirectCast(Me.MemberwiseClone, Polygon)
        If InternalImage IsNot Nothing Then returnPolygon.Image = DirectCast(InternalImage.Clone, Metafile)

        Return returnPolygon

    End Function

#End Region

#Region " Private Members "

    ''' <summary>
    ''' Polygon metafile image
    ''' </summary>
    ''' <remarks></remarks>
    Private InternalImage As Metafile

#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Polygon was disposed
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Disposed() As Boolean
        Get
            Return _disposed
        End Get
        Set(ByVal Value As Boolean)
            _disposed = Value
        End Set
    End Property
    Private _disposed As Boolean


    ''' <summary>
    ''' Dispose routine is actually performed
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Disposed is set to True on every call, so a second Dispose does nothing. The image is
        ' disposed only on the disposing = True path.
        If Not Me.Disposed Then
            If disposing Then
                If Me.Image IsNot Nothing Then
                    Me.Image.Dispose()
                End If
            End If
        End If

        Me.Disposed = True

    End Sub


    ''' <summary>
    ''' This code added to correctly implement the disposable pattern.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        'Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Holds descriptive options for polygons
''' </summary>
''' <remarks></remarks>
Public Class PolygonItem
    Implements ICloneable

#Region " Constructor "
    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        ' no code needed upon instantiation at this time
    End Sub
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Polygon name
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Private _name As String = String.Empty


    ''' <summary>
    ''' Whether shape is active
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property
    Private _active As Boolean


    ''' <summary>
    ''' Number of polygon sides
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property
    Private _sides As Integer

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Writes xml
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks></remarks>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then

            With writer
                ' Written as <polygon name="..." active="True" sides="4"/>. CType(Active, String)
                ' produces "True" or "False", which CBool in ReadXml reads back.
                .WriteStartElement("polygon")
                .WriteAttributeString("name", Name)
                .WriteAttributeString("active", CType(Active, String))
                .WriteAttributeString("sides", Sides.ToString(Globalization.CultureInfo.InvariantCulture))
                .WriteEndElement()
            End With
        End If

        Return writer
    End Function


    ''' <summary>
    ''' Reads xml
    ''' </summary>
    ''' <param name="iterator">XPath iterator (reading cursor)</param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name, in the order WriteXml writes them:
            ' name, active, sides. Reordering or adding attributes in WriteXml breaks this method.
            ' A non-Boolean active value throws InvalidCastException.
            iterator.Current.MoveToFirstAttribute()
            Me.Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Active = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Sides = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If

    End Sub

    ''' <summary>
    ''' Clones this object
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newPolygon As PolygonItem
        ' A shallow copy is enough because every field is a String or a value type.
        newPolygon = CType(Me.MemberwiseClone, PolygonItem)
        Return newPolygon
    End Function

#End Region
End Class

End Namespace
