' Represents one money piece in a display, holding its amount, which face to show, its obverse and
' reverse images, and its position and size. SetDimensions sizes the piece from its obverse image,
' and Draw paints the chosen face into a zoomed, offset view. WriteXml and ReadXml persist only
' the amount, image index, active flag and side, so images and geometry must be set again after
' loading. Clone makes a shallow copy that shares the image objects.
Imports System
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Money

Namespace Money
    Public Class MoneyUnit
        Implements ICloneable

#Region " Member Variables "

        Private _imageIndex As Integer
        Private _value As Decimal
        Private _active As Boolean
        ''' <summary>
        ''' Draw compares this with CoinImageSideEnumeration.Obverse; any other value shows the
        ''' reverse image.
        ''' </summary>
        Private _unitSide As Integer
        Private _obverseImage As Image
        Private _reverseImage As Image
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer

#End Region

#Region " Public Properties "

        Public Property ImageIndex() As Integer
            Get
                Return _imageIndex
            End Get
            Set(ByVal Value As Integer)
                _imageIndex = Value
            End Set
        End Property

        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal Value As Decimal)
                _value = Value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal Value As Boolean)
                _active = Value
            End Set
        End Property

        Public Property UnitSide() As Integer
            Get
                Return _unitSide
            End Get
            Set(ByVal Value As Integer)
                _unitSide = Value
            End Set
        End Property

        Public Property ObverseImage() As Image
            Get
                Return _obverseImage
            End Get
            Set(ByVal Value As Image)
                _obverseImage = Value
            End Set
        End Property

        Public Property ReverseImage() As Image
            Get
                Return _reverseImage
            End Get
            Set(ByVal Value As Image)
                _reverseImage = Value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal Value As Integer)
                _left = Value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property

#End Region

#Region " Constructor "

        Public Sub New()

        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Scales to factor percent minus ten points. For example, factor 100 gives 0.9, so a 200
        ''' by 120 obverse image becomes 180 by 108. Both faces use the obverse image's size, and
        ''' nothing changes when there is no obverse image.
        ''' </summary>
        Public Sub SetDimensions(ByVal factor As Integer)
            Dim fraction As Double = factor * 0.01
            fraction -= 0.1
            If ObverseImage IsNot Nothing Then
                Me.Width = CInt(ObverseImage.Width * fraction)
                Me.Height = CInt(ObverseImage.Height * fraction)
            End If
        End Sub

        Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            ' Position and size are scaled by zoom, then the offsets are subtracted in screen
            ' units. For example, Left 50 with zoom 2 and offsetLeft 30 gives x = 70.
            Dim ll As Single = Left * zoom - offsetLeft
            Dim tt As Single = Top * zoom - offsetTop
            Dim ww As Single = Width * zoom
            Dim hh As Single = Height * zoom
            Dim rect As RectangleF = New RectangleF(ll, tt, ww, hh)
            ' A GDI+ ExternalException from DrawImage is caught and ignored, so that piece is
            ' simply left undrawn.
            Try
                If UnitSide = CoinImageSideEnumeration.Obverse Then
                    If ObverseImage IsNot Nothing Then
                        graphics.DrawImage(ObverseImage, rect)
                    End If
                Else
                    If ReverseImage IsNot Nothing Then
                        graphics.DrawImage(ReverseImage, rect)
                    End If
                End If
            Catch ex As System.Runtime.InteropServices.ExternalException

            End Try
        End Sub

#Region " Xml Methods "

        ''' <summary>
        ''' Writes four attributes in a fixed order using invariant culture, so an amount such as
        ''' 12.5 reads back the same on any locale. A Nothing writer is returned unchanged.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("moneyUnit")
                writer.WriteAttributeString("value", Value.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("imageIndex", ImageIndex.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("active", CStr(Active))
                writer.WriteAttributeString("unitSide", UnitSide.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name, so it depends on the order WriteXml uses:
        ''' value, imageIndex, active, unitSide. The iterator's current node must already be a
        ''' moneyUnit element. Afterwards the iterator moves back to that element.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Value = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ImageIndex = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                ' Active was written with CStr as True or False, which CBool reads back.
                Active = CBool(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                UnitSide = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToParent()
            End If
        End Sub

#End Region

#Region " ICloneable Interface "

        ''' <summary>
        ''' MemberwiseClone copies field references, so the clone shares the same Image objects with
        ''' the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), MoneyUnit)
        End Function

#End Region

#End Region

    End Class

End Namespace
