' Represents a blank block of a given height and width, painted in a solid background colour that
' is white unless changed. The location methods only move Left and Top, and Draw fills the scaled
' rectangle.
Namespace Items
Public Class LineSpaceItem
    Inherits Item

#Region "Member Variables"
    Private _backgroundColor As Color = Color.White
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Height comes before width in the argument list, so swapping them gives a block of the wrong
    ''' shape.
    ''' </summary>
    Public Sub New(ByVal height As Integer, ByVal width As Integer)
        Me.Height = height
        Me.Width = width
    End Sub
#End Region

#Region "Public Properties"
    Public Property BackgroundColor() As Drawing.Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
        End Set
    End Property
#End Region

#Region "Override Methods"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer,
            ByVal columnWidth As Integer)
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

        Dim brush As New SolidBrush(Me.BackgroundColor)
        ' Position is scaled by zoom and then shifted by the scroll offset, while size is only
        ' scaled; for example Left = 10, zoom = 2 and offsetLeft = 5 put the block at x = 15, and
        ' Width = 50 becomes 100.
        Dim sng_ItemX As Single = (Me.Left * zoom) - offsetLeft
        Dim sng_ItemY As Single = (Me.Top * zoom) - offsetTop
        Dim sng_Width As Single = (Me.Width * zoom)
        Dim sng_Height As Single = (Me.Height * zoom)
        Dim rect As New Drawing.RectangleF(sng_ItemX, sng_ItemY, sng_Width, sng_Height)
        graphics.FillRectangle(brush, rect)
        ' The brush is created on every draw and released here.
        brush.Dispose()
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
