' Holds one displayable piece of an expression: its text, type, symbol flag, font, colour, size
' and position. Refresh assigns the font and colour and measures the text, ComponentGroup then
' writes Left and Top, and Draw paints the text scaled by a zoom factor. Size and position are
' stored in unzoomed units.
Option Strict On

Namespace Algebra

    Public Class DisplayComponent
        Implements ICloneable

        Private _displaytype As AlgebraComponentTypeEnumeration
        ''' <summary>
        ''' When set, ComponentGroup pads this component by 4 on each side during layout.
        ''' </summary>
        Private _symbol As Boolean
        Private _value As String = String.Empty
        Private _displayValue As String = String.Empty
        ''' <summary>
        ''' Assigned by Refresh and Nothing until then; Draw reads its Name, Size and Style with no
        ''' check, so Draw before Refresh throws NullReferenceException.
        ''' </summary>
        Private _font As Font
        Private _color As Color
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _group As Integer
        Private _level As Integer

        Public Property DisplayType() As AlgebraComponentTypeEnumeration
            Get
                Return _displaytype
            End Get
            Set(ByVal value As AlgebraComponentTypeEnumeration)
                _displaytype = value
            End Set
        End Property

        Public Property Symbol() As Boolean
            Get
                Return _symbol
            End Get
            Set(ByVal value As Boolean)
                _symbol = value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get
            Set(ByVal value As String)
                _displayValue = value
            End Set
        End Property


        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property Group() As Integer
            Get
                Return _group
            End Get
            Set(ByVal value As Integer)
                _group = value
            End Set
        End Property

        Public Property Level() As Integer
            Get
                Return _level
            End Get
            Set(ByVal value As Integer)
                _level = value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the type and text; Width and Height stay 0 until Refresh.
        ''' </summary>
        Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
            Me.DisplayType = type
            Me.Value = value
        End Sub

        Public Sub Refresh(ByVal font As Font, ByVal color As Color)
            Me.Font = font
            Me.Color = color
            CalculateDimensions()
        End Sub

        ''' <summary>
        ''' Measures Value, not DisplayValue, in the current font. The height call is passed twice
        ''' the measured width, so a width of 30 passes 60.
        ''' </summary>
        Private Sub CalculateDimensions()
            Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)
            Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, (Me.Width * 2))
        End Sub

        ''' <summary>
        ''' Scales position, size and font size by zoom, then subtracts the offsets without scaling
        ''' them. Left 100 at zoom 1.5 with offsetLeft 20 draws at x 130, and a 12 pt font is drawn
        ''' at 18 pt. Throws ArgumentNullException for a null graphics or stringFormat.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim textBrush As New SolidBrush(Me.Color)
            Dim left, top, width, height As Single
            Dim textFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            left = (Me.Left * zoom) - offsetLeft
            top = (Me.Top * zoom) - offsetTop
            width = Me.Width * zoom
            height = Me.Height * zoom
            Dim location As New RectangleF(left, top, width, height)

            ' These lines overwrite the alignment on the caller's StringFormat, so it stays Near
            ' after the call.
            stringFormat.Alignment = StringAlignment.Near
            stringFormat.LineAlignment = StringAlignment.Near

            graphics.DrawString(Me.Value, textFont, textBrush, left, top, stringFormat)
            ' The brush and the zoomed font are created on each call and disposed here.
            textBrush.Dispose()
            textFont.Dispose()

        End Sub

        ''' <summary>
        ''' Shallow copy: the clone refers to the same Font object as the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return CType(Me.MemberwiseClone(), DisplayComponent)
        End Function

    End Class

End Namespace
