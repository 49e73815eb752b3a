' Holds one piece of text together with its component type, font, color, size and position, and
' draws that text onto a Graphics surface. Refresh stores a font and color and then measures the
' text, so the stored size always matches the font last passed in. Draw reads the stored font,
' color and position and scales each of them by a zoom factor, so Refresh or the Font setter must
' run before Draw. Clone returns a shallow copy of the component.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math

Namespace General
Public Class Component
    Implements System.ICloneable

#Region "Constants and Member Variables"
    'PROPERTIES
    Private _componentType As ComponentTypeEnumeration
    ''' <summary>
    ''' Only stored here; no code in this class reads the Symbol flag.
    ''' </summary>
    Private _symbol As Boolean
    Private _value As String = String.Empty
    ''' <summary>
    ''' Kept apart from Value; Refresh and Draw both work only with Value, never with DisplayValue.
    ''' </summary>
    Private _displayValue As String = String.Empty

    Private _font As Font
    Private _color As Color
    ''' <summary>
    ''' These are unzoomed sizes and positions; Draw multiplies each one by the zoom factor and
    ''' never changes the stored values.
    ''' </summary>
    Private _width, _height, _left, _top As Integer

#End Region

#Region "Properties"

    Property ComponentType() As ComponentTypeEnumeration
        Get
            Return _componentType
        End Get
        Set(ByVal value As ComponentTypeEnumeration)
            _componentType = value
        End Set
    End Property

    Property Symbol() As Boolean
        Get
            Return _symbol
        End Get
        Set(ByVal value As Boolean)
            _symbol = value
        End Set
    End Property

    Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal value As String)
            _displayValue = value
        End Set
    End Property

    Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property

    Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the type and the text, leaving the font unset, so Refresh must be called before
    ''' Draw, because Draw reads Me.Font.Name.
    ''' </summary>
    Sub New(ByVal type As ComponentTypeEnumeration, ByVal value As String)
        ComponentType = type
        Me.Value = value
    End Sub
#End Region

#Region "Public Functions"
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Me.Font = font
        Me.Color = color
        Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)
        ' The height is measured after the width, with twice that width passed as the third
        ' argument, so Width must be set first.
        Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, Me.Width * 2)
    End Sub

    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim brush As New SolidBrush(Me.Color)
        Dim zoomFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        ' The position is scaled first and the offset is subtracted afterwards; for example, Left
        ' 10, zoom 2 and offsetLeft 5 place the text at x = 15.
        Dim zoomLeft As Single = Me.Left * zoom - offsetLeft
        Dim zoomTop As Single = Me.Top * zoom - offsetTop
        Dim zoomWidth As Single = Me.Width * zoom
        Dim zoomHeight As Single = Me.Height * zoom

        Dim zoomRect As New RectangleF(zoomLeft, zoomTop, zoomWidth, zoomHeight)
        ' This changes the caller's StringFormat, and the Near alignment stays on that object
        ' after the call returns.
        stringFormat.Alignment = System.Drawing.StringAlignment.Near
        stringFormat.LineAlignment = System.Drawing.StringAlignment.Near

        graphics.DrawString(Me.Value, zoomFont, brush, zoomLeft, zoomTop, stringFormat)
        brush.Dispose()
        zoomFont.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies fields by reference, so the clone and the original share one Font
        ' object, and disposing it through either one affects both.
        Return CType(MemberwiseClone(), Component)
    End Function
#End Region

End Class
End Namespace
