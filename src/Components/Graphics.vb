' Provides three drawable shapes: a bitmap, an outlined rectangle and a plus-sign symbol. Each
' stores its position and size in unzoomed units. Every Draw method maps those units to the device
' the same way: it multiplies by the zoom and then subtracts the scroll offset, so one zoom and
' offset pair places all shapes consistently. XPicture.Draw takes the zoom before the offsets,
' while XRectangle and XSymbol take it last. Each Clone is a MemberwiseClone, so reference members
' such as XPicture's Image are shared between the original and the copy.
Option Explicit On
Option Strict On

Namespace Components
    ''' <summary>
    ''' A positioned bitmap that is stretched into its Left/Top/Width/Height box when drawn. Visible
    ''' and Align are only stored here; Draw reads neither of them.
    ''' </summary>
    Public Class XPicture
        Implements ICloneable

        '----------------------------------------------------------------------------------------
        'Private Fields and Properties
        '----------------------------------------------------------------------------------------

        Private _visible As Boolean
        Private _width As Int32
        Private _height As Int32
        Private _left As Int32
        Private _top As Int32
        Private _align As Int32
        ''' <summary>
        ''' Width and Height set the drawn size, independent of the bitmap's own pixel size, so the
        ''' bitmap is scaled to fit the box.
        ''' </summary>
        Private _image As System.Drawing.Image

        '----------------------------------------------------------------------------------------
        'Public Properties
        '----------------------------------------------------------------------------------------

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property Width() As Int32
            Get
                Return _width
            End Get
            Set(ByVal value As Int32)
                _width = value
            End Set
        End Property

        Public Property Height() As Int32
            Get
                Return _height
            End Get
            Set(ByVal value As Int32)
                _height = value
            End Set
        End Property

        Public Property Left() As Int32
            Get
                Return _left
            End Get
            Set(ByVal value As Int32)
                _left = value
            End Set
        End Property

        Public Property Top() As Int32
            Get
                Return _top
            End Get
            Set(ByVal value As Int32)
                _top = value
            End Set
        End Property

        Public Property Align() As Int32
            Get
                Return _align
            End Get
            Set(ByVal value As Int32)
                _align = value
            End Set
        End Property

        Public Property Image() As System.Drawing.Image
            Get
                Return _image
            End Get
            Set(ByVal value As System.Drawing.Image)
                _image = value
            End Set
        End Property

        '----------------------------------------------------------------------------------------
        'Public Methods
        '----------------------------------------------------------------------------------------


        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

            ' The guard covers only graphics, and Image is dereferenced on the next line.
            If graphics Is Nothing Then
                Throw New System.ArgumentNullException("graphics")
            End If

            ' The whole bitmap is the source, in pixels, so nothing is cropped; the next lines
            ' only choose where and how large it lands.
            Dim sourceRectangle As New System.Drawing.RectangleF(0, 0, Image.Width, Image.Height)
            Dim target As New System.Drawing.RectangleF

            ' Zoom is applied to the stored position before the scroll offset is removed; for
            ' example, Left 100, zoom 1.5 and offsetLeft 20 give 100 * 1.5 - 20 = 130.
            Dim rectZoomedLeft As Single = Left * zoom - offsetLeft
            Dim rectZoomedTop As Single = Top * zoom - offsetTop
            Dim rectZoomedWidth As Single = Width * zoom
            Dim rectZoomedHeight As Single = Height * zoom

            target = New System.Drawing.RectangleF(rectZoomedLeft, rectZoomedTop, rectZoomedWidth, rectZoomedHeight)

            ' A GDI+ ExternalException from DrawImage is caught and dropped, so a failed draw
            ' leaves the picture out and the caller carries on; other exception types still
            ' propagate.
            Try
                graphics.DrawImage(Image, target, sourceRectangle, Drawing.GraphicsUnit.Pixel)
            Catch exception As Runtime.InteropServices.ExternalException
            End Try

        End Sub

        '----------------------------------------------------------------------------------------
        'Other Code
        '----------------------------------------------------------------------------------------

        Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
            ' The cast only narrows the MemberwiseClone result, and the copy shares the same Image
            ' instance.
            Return DirectCast(Me.MemberwiseClone(), Components.XPicture)
        End Function
    End Class

    ''' <summary>
    ''' An outlined rectangle whose stroke width scales with zoom; note that its Draw takes offsets
    ''' before zoom.
    ''' </summary>
    Public Class XRectangle
        Implements ICloneable

        '----------------------------------------------------------------------------------------
        'Private Fields and Properties
        '----------------------------------------------------------------------------------------

        Private _left As Integer
        Private _top As Integer
        Private _width As Integer
        Private _height As Integer
        ''' <summary>
        ''' Defaults to black so a rectangle created without setting Color is still visible.
        ''' </summary>
        Private _color As System.Drawing.Color = Drawing.Color.Black

        '----------------------------------------------------------------------------------------
        'Public Properties
        '----------------------------------------------------------------------------------------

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

        Public Property Color() As Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal value As Drawing.Color)
                _color = value
            End Set
        End Property

        '----------------------------------------------------------------------------------------
        'Public Methods
        '----------------------------------------------------------------------------------------

        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New System.ArgumentNullException("graphics")
            End If

            ' The pen is 1 unit wide before zoom, so at zoom 2 the outline is 2 pixels thick, and
            ' at zoom 0.5 it is half a pixel.
            Dim pen As New Drawing.Pen(Color, 1.0F * zoom)

            ' Same transform as XPicture.Draw: zoom 2, Left 30 and offsetLeft 10 put the left edge
            ' at 50.
            Dim zoomedLeft As Single = Left * zoom - offsetLeft
            Dim zoomedTop As Single = Top * zoom - offsetTop
            Dim zoomedWidth As Single = Width * zoom
            Dim zoomedHeight As Single = Height * zoom

            graphics.DrawRectangle(pen, zoomedLeft, zoomedTop, zoomedWidth, zoomedHeight)

            ' The pen is created on each call, so it is disposed here once the single
            ' DrawRectangle is done.
            pen.Dispose()

        End Sub

        '----------------------------------------------------------------------------------------
        'Other Code
        '----------------------------------------------------------------------------------------

        Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(Me.MemberwiseClone(), Components.XRectangle)
        End Function
    End Class

    ''' <summary>
    ''' A drawable symbol chosen by the Symbol enumeration and painted as lines in MyColor, within
    ''' its Left/Top/Width/Height box.
    ''' </summary>
    Public Class XSymbol
        Implements ICloneable

        '----------------------------------------------------------------------------------------
        'Private Fields and Properties
        '----------------------------------------------------------------------------------------

        Private _symbol As Enums.SymbolsEnumeration
        Private _index As Int32
        ''' <summary>
        ''' Index and Key are only stored here; no shown drawing code reads them.
        ''' </summary>
        Private _key As String = String.Empty
        ''' <summary>
        ''' Starts True, so a new symbol draws unless it is hidden explicitly.
        ''' </summary>
        Private _visible As Boolean = True
        Private _width As Int32
        Private _height As Int32
        Private _left As Int32
        Private _top As Int32
        Private _myColor As System.Drawing.Color

        '----------------------------------------------------------------------------------------
        'Public Properties
        '----------------------------------------------------------------------------------------

        Public Property Symbol() As Enums.SymbolsEnumeration
            Get
                Return _symbol
            End Get
            Set(ByVal value As Enums.SymbolsEnumeration)
                _symbol = value
            End Set
        End Property

        Public Property Index() As Int32
            Get
                Return _index
            End Get
            Set(ByVal value As Int32)
                _index = value
            End Set
        End Property

        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property Width() As Int32
            Get
                Return _width
            End Get
            Set(ByVal value As Int32)
                _width = value
            End Set
        End Property

        Public Property Height() As Int32
            Get
                Return _height
            End Get
            Set(ByVal value As Int32)
                _height = value
            End Set
        End Property

        Public Property Left() As Int32
            Get
                Return _left
            End Get
            Set(ByVal value As Int32)
                _left = value
            End Set
        End Property

        Public Property Top() As Int32
            Get
                Return _top
            End Get
            Set(ByVal value As Int32)
                _top = value
            End Set
        End Property

        Public Property MyColor() As System.Drawing.Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                _myColor = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only type and size; the position starts at 0,0 until SetLocationLeft and
        ''' SetLocationTop or the properties are used.
        ''' </summary>
        Public Sub New(ByVal symbol As Enums.SymbolsEnumeration, ByVal width As Integer, ByVal height As Integer)
            Me.Symbol = symbol
            Me.Width = width
            Me.Height = height
        End Sub

        '----------------------------------------------------------------------------------------
        'Public Methods
        '----------------------------------------------------------------------------------------

        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left
        End Sub

        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        ''' <summary>
        ''' Moves the symbol relative to its current Left, for example Left 40 with an adjustment of
        ''' -15 gives 25.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left = Me.Left + leftAdjustment
        End Sub

        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then
                Throw New System.ArgumentNullException("graphics")
            End If

            ' A hidden symbol returns without drawing anything, after the null check has still
            ' run.
            If Visible = True Then
                ' Only Addition has a drawing routine; any other Symbol value falls through the
                ' Select and draws nothing.
                Select Case Symbol
                    Case Enums.SymbolsEnumeration.Addition

                        DrawAddition(graphics, offsetLeft, offsetTop, zoom)

                End Select
            End If

        End Sub

        ''' <summary>
        ''' Draws a plus sign as two 2-pixel lines crossing at the box centre. Example: Left 10, Top
        ''' 5, Width 20, Height 20, zoom 2, offsets 0 give a vertical line at x = (10 + 10) * 2 = 40
        ''' from y 10 to 50. The horizontal line runs from x 20 to 60 at y = (5 + 10) * 2 = 30. The
        ''' SmoothingMode set here stays on the caller's Graphics after returning.
        ''' </summary>
        Public Sub DrawAddition(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New System.ArgumentNullException("graphics")
            End If

            ' To make sure no anti-aliasing
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None

            ' The pen width does not vary with zoom, so the strokes stay 2 pixels wide at every
            ' zoom level.
            Dim zoomedLineWidth As Single = 2F

            Dim pen As New System.Drawing.Pen(MyColor, zoomedLineWidth)

            ' Vertical line
            Dim zoomedHorizontalStart As Integer = CInt((((Left + Width \ 2) * zoom) - offsetLeft))
            ' Start and end x are identical, which is what makes the line vertical; Width \ 2 is
            ' integer division, so a width of 21 centres at 10.
            Dim zoomedHorizontalEnd As Integer = CInt((((Left + Width \ 2) * zoom) - offsetLeft))

            ' The vertical stroke spans the full box height, from Top to Top + Height, before zoom
            ' and offset.
            Dim zoomedVerticalStart As Integer = CInt(((Top * zoom) - offsetTop))
            Dim zoomedVerticalEnd As Integer = CInt((((Top + Height) * zoom) - offsetTop))

            graphics.DrawLine(pen, zoomedHorizontalStart, zoomedVerticalStart, zoomedHorizontalEnd, zoomedVerticalEnd)

            ' Horizontal line
            zoomedHorizontalStart = CInt(((Left * zoom) - offsetLeft))
            ' The horizontal stroke spans the full box width, and the y values below are equal so
            ' the line is flat.
            zoomedHorizontalEnd = CInt((((Left + Width) * zoom) - offsetLeft))
            zoomedVerticalStart = CInt((((Top + Height \ 2) * zoom) - offsetTop))
            zoomedVerticalEnd = CInt((((Top + Height \ 2) * zoom) - offsetTop))

            graphics.DrawLine(pen, zoomedHorizontalStart, zoomedVerticalStart, zoomedHorizontalEnd, zoomedVerticalEnd)

            ' The same pen served both lines, so it is released only after the second DrawLine.
            pen.Dispose()
        End Sub

        '----------------------------------------------------------------------------------------
        'Other Code
        '----------------------------------------------------------------------------------------

        Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
            ' The cast narrows the shallow copy; all members are value types or a string, so the
            ' clone can be moved and recoloured independently.
            Return DirectCast(Me.MemberwiseClone(), Components.XSymbol)
        End Function
    End Class
End Namespace
