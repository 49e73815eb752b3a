' Models a straight line on a page, stored as two endpoints alongside the item's own Left and Top.
' The location methods keep the endpoints in step with the item: setting the left edge spans the
' line across the item's width, setting the top makes it horizontal, and adjustments shift both
' endpoints by the same amount. Draw scales the endpoints and pen width by the zoom, subtracts the
' scroll offsets and strokes the line with the chosen colour and dash style.
Namespace Items
Public Class LineItem
    Inherits Item

#Region "Member Variables"
    Private _x1 As Integer
    Private _x2 As Integer
    Private _y1 As Integer
    Private _y2 As Integer
    Private _color As drawing.color = Drawing.Color.Black
    Private _lineWidth As Integer = 1
    Private _dashstyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
#End Region

#Region "Public Properties"
    Public Property X1() As Integer
        Get
            Return _x1
        End Get
        Set(ByVal value As Integer)
            _x1 = value
        End Set
    End Property

    Public Property X2() As Integer
        Get
            Return _x2
        End Get
        Set(ByVal value As Integer)
            _x2 = value
        End Set
    End Property

    Public Property Y1() As Integer
        Get
            Return _y1
        End Get
        Set(ByVal value As Integer)
            _y1 = value
        End Set
    End Property

    Public Property Y2() As Integer
        Get
            Return _y2
        End Get
        Set(ByVal value As Integer)
            _y2 = value
        End Set
    End Property

    Public Property Color() As Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As Drawing.Color)
            _color = value
        End Set
    End Property

    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            _lineWidth = value
        End Set
    End Property

    Public Property DashStyle() As System.Drawing.Drawing2D.DashStyle
        Get
            Return _dashstyle
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
            _dashstyle = Value
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.Line
    End Sub

    ''' <summary>
    ''' Height is set to the line width so the item reserves exactly the vertical space of the
    ''' stroke.
    ''' </summary>
    Public Sub New(ByVal color As Drawing.Color, ByVal width As Integer, ByVal lineWidth As Integer)
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.Line
        Me.Color = color
        Me.Width = width
        Me.LineWidth = lineWidth
        Me.Height = lineWidth
    End Sub
#End Region

#Region "Override Methods"
    ''' <summary>
    ''' Width must be set before this call because X2 is derived from it; columnWidth is not used.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
        X1 = Left
        X2 = Left + Me.Width
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left = Me.Left + leftAdjustment
        X1 += leftAdjustment
        X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' Both endpoints take the same top value, so after this call the line is horizontal.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Y1 = Me.Top
        Y2 = Me.Top
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top = Me.Top + topAdjustment
        Y1 += topAdjustment
        Y2 += topAdjustment
    End Sub
#End Region

#Region "Public Methods"
    Public Overrides Function Clone() As Object
        Return Me.MemberwiseClone()
    End Function

    Public Overrides Sub Draw(ByVal graphics As drawing.Graphics,
            ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
            ByVal zoom As Single, ByVal stringFormat As Drawing.StringFormat,
            ByVal drawKey As Boolean)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim halfLineWidth As Integer
        Dim sng_lineWidth As Single
        Dim sng_X1 As Single
        Dim sng_X2 As Single
        Dim sng_Y1 As Single
        Dim sng_Y2 As Single
        Dim pen As Pen

        sng_lineWidth = Me.LineWidth * zoom
        ' Half the unscaled width is added to each Y below because the pen is centred on the path;
        ' this pushes the stroke down so its upper edge sits near the item's top. CInt rounds
        ' halves to even, so a width of 3 gives 2 and a width of 1 gives 0.
        halfLineWidth = CInt(Me.LineWidth / 2)

        sng_X1 = Me.X1 * zoom - offsetLeft
        sng_X2 = Me.X2 * zoom - offsetLeft
        ' Example: Y1 = 100, LineWidth = 3, zoom = 2 and offsetTop = 10 give halfLineWidth 2,
        ' sng_Y1 = (100 + 2) * 2 - 10 = 194 and a pen 6 units wide.
        sng_Y1 = (Me.Y1 + halfLineWidth) * zoom - offsetTop
        sng_Y2 = (Me.Y2 + halfLineWidth) * zoom - offsetTop

        pen = New Pen(Me.Color, sng_lineWidth)
        pen.DashStyle = Me.DashStyle
        graphics.DrawLine(pen, sng_X1, sng_Y1, sng_X2, sng_Y2)
        pen.Dispose()
    End Sub

    Public Overrides Function Edit() As Boolean
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Not used
        Return writer
    End Function
#End Region

End Class
End Namespace
