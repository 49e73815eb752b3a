' Represents a single line of text drawn inside a box of a set width, with horizontal alignment
' taken from the application's own alignment enumeration. The constructor maps that enumeration
' onto GDI+ string alignment. Draw scales the font and box by the zoom, shifts them by the scroll
' offsets and draws the text into the box.
Namespace Items
Public Class TextLineItem
    Inherits Item

#Region "Member Variables"
    Private _text As String = String.Empty
    ''' <summary>
    ''' A 12-point generic sans-serif font is created as a default, and the constructor replaces it
    ''' with the caller's font.
    ''' </summary>
    Private _font As Font = New Font(FontFamily.GenericSansSerif, 12)
    Private _color As Color = Color.Black
    Private _alignment As Drawing.StringAlignment
    Private _lineAlignment As Drawing.StringAlignment
#End Region

#Region "Public Properties"
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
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

    Public Property Color() As Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property

    Public Property Alignment() As Drawing.StringAlignment
        Get
            Return _alignment
        End Get
        Set(ByVal value As Drawing.StringAlignment)
            _alignment = value
        End Set
    End Property

    Public Property LineAlignment() As Drawing.StringAlignment
        Get
            Return _lineAlignment
        End Get
        Set(ByVal value As Drawing.StringAlignment)
            _lineAlignment = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New(ByVal text As String, ByVal font As Drawing.Font, ByVal color As System.Drawing.Color, ByVal width As Integer, ByVal textAlignment As MathResourceStudio.Enums.AlignmentEnumeration)
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.TextLine
        Me.Text = text
        Me.Font = font
        Me.Color = color
        ' Height is not set here, so the drawing box uses whatever height the item already has.
        Me.Width = width
        ' Only Left, Center and Right are mapped; any other value leaves Alignment at its default
        ' of Near.
        Select Case textAlignment
            Case Enums.AlignmentEnumeration.Left
                Me.Alignment = Drawing.StringAlignment.Near
            Case Enums.AlignmentEnumeration.Center
                Me.Alignment = Drawing.StringAlignment.Center
            Case Enums.AlignmentEnumeration.Right
                Me.Alignment = Drawing.StringAlignment.Far
        End Select

    End Sub
#End Region

#Region "Override Methods"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
    End Sub
#End Region


#Region "Public Methods"
    ''' <summary>
    ''' The copy shares the same Font object with the original.
    ''' </summary>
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

        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim brush As New SolidBrush(Me.Color)
        ' A new font scaled by the zoom is made on each draw and disposed at the end; for example,
        ' a 12-point font at zoom 1.5 is drawn at 18 points.
        Dim scaledFont As New Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        ' Position is scaled and then shifted by the scroll offset, while size is only scaled.
        Dim sng_ItemX As Single = (Me.Left * zoom) - offsetLeft
        Dim sng_ItemY As Single = (Me.Top * zoom) - offsetTop
        Dim sng_Width As Single = (Me.Width * zoom)
        Dim sng_Height As Single = (Me.Height * zoom)
        Dim rect As New Drawing.RectangleF(sng_ItemX, sng_ItemY, sng_Width, sng_Height)

        ' The caller's StringFormat is changed in place, so its Alignment and LineAlignment keep
        ' these values after this call returns.
        stringFormat.Alignment = Me.Alignment
        stringFormat.LineAlignment = Drawing.StringAlignment.Near
        ' Drawing into a layout rectangle wraps text that is wider than the box and clips it to
        ' the rectangle, unless the format's flags say otherwise.
        graphics.DrawString(Me.Text, scaledFont, brush, rect, stringFormat)
        brush.Dispose()
        scaledFont.Dispose()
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
