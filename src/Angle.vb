''' <summary>
''' Draws an angle as two arrow-tipped rays from the centre of a square box of Width, one at
''' BaseAngle and one at BaseAngle+SweepAngle, plus a small arc between them. Angles are in degrees
''' and run counter-clockwise from the positive x-axis. Draw scales the stored box by zoom and
''' subtracts the scroll offsets. Callers change the opening with Update and copy the shape with
''' Clone.
''' </summary>
Public Class Angle
  Implements ICloneable

  ''' <summary>
  ''' The box defaults to 160 by 160, and the default angle opens 45 degrees from a base of 180.
  ''' </summary>
  Private _width As Integer = 160
  Private _height As Integer = 160
  Private _left As Integer
  Private _top As Integer
  Private _baseAngle As Integer = 180
  Private _sweepAngle As Integer = 45
  Private _color As Color = System.Drawing.Color.Black

#Region "Constructors"

  ''' <summary>
  ''' Only the two angles are set here; size, position and colour keep their field defaults until
  ''' assigned.
  ''' </summary>
  Public Sub New(ByVal baseAngle As Integer, ByVal sweepAngle As Integer)
    Me.BaseAngle = baseAngle
    Me.SweepAngle = sweepAngle
  End Sub

#End Region

#Region "Properties"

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

  Public Property BaseAngle() As Integer
        Get
            Return _baseAngle
        End Get
        Set(ByVal Value As Integer)
            _baseAngle = Value
        End Set
  End Property

  Public Property SweepAngle() As Integer
        Get
            Return _sweepAngle
        End Get
        Set(ByVal Value As Integer)
            _sweepAngle = Value
        End Set
  End Property

  Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Changes only the sweep, so the first ray stays fixed at BaseAngle.
    ''' </summary>
    Public Sub Update(ByVal sweepAngle As Integer)
        Me.SweepAngle = sweepAngle
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Ray length as a factor of the radius; at 1 the rays reach the edge of the box.
        Dim _outerCircle As Double = 1
        Dim _pen As New Pen(Me.Color, 1)
        _pen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor

        ' Radius and centre both come from Width, so Height does not affect the rays. Example:
        ' Width 160, zoom 1, Left 0, offset 0 gives radius 80 and centre (80,80).
        Dim _radius As Integer = CType((Me.Width \ 2) * zoom, Integer)
        Dim _canvasLeft As Integer = CType(Me.Left * zoom + _radius - offsetLeft, Integer)
        Dim _canvasTop As Integer = CType(Me.Top * zoom + _radius - offsetTop, Integer)

        Dim _center As New Point(_canvasLeft, _canvasTop)
        Dim _point As Point = GetPoint(Me.BaseAngle, _radius * _outerCircle, _center)
        graphics.DrawLine(_pen, _center, _point)

        ' With BaseAngle 180 and SweepAngle 45, this ray is at 225 degrees and ends at (23,137)
        ' for the centre above.
        _point = GetPoint(Me.SweepAngle + Me.BaseAngle, _radius * _outerCircle, _center)
        graphics.DrawLine(_pen, _center, _point)

        ' The arc sits on an ellipse 30% of the box, centred in it; for 160 by 160 this is a 48 by
        ' 48 square at (56,56) before zoom.
        Dim _width As Integer = CType(Me.Width * 0.3, Integer)
        Dim _height As Integer = CType(Me.Height * 0.3, Integer)
        Dim _left As Integer = Me.Left + Me.Width \ 2 - _width \ 2
        Dim _top As Integer = Me.Top + Me.Height \ 2 - _height \ 2

        _width = CType(_width * zoom, Integer)
        _height = CType(_height * zoom, Integer)
        _left = CType(_left * zoom, Integer) - offsetLeft
        _top = CType(_top * zoom, Integer) - offsetTop

        Dim _rect As New Rectangle(_left, _top, _width, _height)
        Dim _innerPen As New Pen(Me.Color, 1)
        ' DrawArc measures angles clockwise, so both are negated to match the counter-clockwise
        ' rays from GetPoint.
        graphics.DrawArc(_innerPen, _rect, -Me.BaseAngle, -Me.SweepAngle)

        _pen.Dispose()
        _innerPen.Dispose()
    End Sub

    ''' <summary>
    ''' Y is subtracted because screen y grows downward; Math.Round settles each coordinate before
    ''' it becomes an integer pixel.
    ''' </summary>
    Private Shared Function GetPoint(ByVal degrees As Double, ByVal radius As Double, ByVal center As Point) As Point
        Dim _radians As Double = degrees * (System.Math.PI / 180)
        Return New Point() With {.X = CType(center.X + (System.Math.Round((radius * System.Math.Cos(_radians)))), Integer), .Y = CType(center.Y - (System.Math.Round((radius * System.Math.Sin(_radians)))), Integer)}
    End Function

  ''' <summary>
  ''' Every field is a value type, so the shallow copy shares no state with the original.
  ''' </summary>
  Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

End Class
