' Holds one piece of positioned text in unzoomed layout coordinates and renders it onto a Graphics
' at a given zoom and scroll offset. Its size comes from Utilities measuring the text in the
' label's font. CalculateWidth stores the width, and CalculateHeight measures against that stored
' width, so width must be set before height. The three draw methods scale Left, Top, Width and
' Height by zoom, subtract the offsets, copy the label's alignment into the caller's StringFormat
' and hand the box to DrawZoomedText. XLabelCollection keeps labels in insertion order and finds
' them by their Key string.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Collections.ObjectModel

Namespace Components

''' <summary>
''' Represents a label
''' </summary>
Public Class XLabel
    Implements ICloneable

#Region " Field Declarations "

    ''' <summary>
    ''' Assigned by XLabelCollection.Add after the label is added; the collection's string indexer
    ''' searches on it.
    ''' </summary>
    Private _key As String = String.Empty
    ''' <summary>
    ''' Set by the three-argument XLabelCollection.Add; none of the drawing code here reads it.
    ''' </summary>
    Private _labelType As String = String.Empty

#End Region

#Region " Property Declarations "

    ''' <summary>
    ''' Gets or sets a key to identify the label
    ''' </summary>
    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the type of label ("custom" labels can be given text by default)
    ''' </summary>
    Public Property LabelType() As String
        Get
            Return _labelType
        End Get
        Set(ByVal value As String)
            _labelType = value
        End Set
    End Property

#End Region

#Region "New Declarations"

    ''' <summary>
    ''' When False, Draw, DrawInEllipse and DrawHiddenValue return without drawing anything.
    ''' </summary>
    Private _Visible As Boolean = True
    ''' <summary>
    ''' Width and Height are in unzoomed units, like Left and Top; every draw method multiplies them
    ''' by zoom.
    ''' </summary>
    Private _Width As Integer
    Private _Height As Integer
    ''' <summary>
    ''' Left and Top are unzoomed positions; drawing maps each as value times zoom minus the offset.
    ''' </summary>
    Private _Left As Integer
    Private _Top As Integer
    ''' <summary>
    ''' Assigning Text or Font leaves Width and Height unchanged until CalculateDimensions runs.
    ''' </summary>
    Private _Text As String = String.Empty
    Private _Tag1 As String = String.Empty
    ''' <summary>
    ''' May be Nothing; the draw methods then fall back to a 14-point sans-serif font from
    ''' Utilities, and DrawZoomedText skips its width correction.
    ''' </summary>
    Private _Font As Font
    Private _Color As Color
    ''' <summary>
    ''' Text colour used by DrawHiddenValue when drawKey is True; otherwise that method paints the
    ''' text white.
    ''' </summary>
    Private _KeyColor As Color
    Private _Alignment As StringAlignment
    Private _LineAlignment As StringAlignment
    Private _DrawInRectangle As Boolean
    Private _DrawInCircle As Boolean
    Private _ParentSetIndex As Integer
    Private _ColumnIndex As Integer
    ''' <summary>
    ''' Compared with HiddenValueEnumeration.Answer in DrawHiddenValue to choose where its marker
    ''' goes.
    ''' </summary>
    Private _HiddenValue As Integer
    ''' <summary>
    ''' Unzoomed X range of the Answer marker; read only when HiddenValue equals Answer.
    ''' </summary>
    Private _HiddenValueX1 As Integer
    Private _HiddenValueX2 As Integer

#End Region

#Region "New Properties"

    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal value As Boolean)
            _Visible = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            _Width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _Height
        End Get
        Set(ByVal value As Integer)
            _Height = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _Left
        End Get
        Set(ByVal value As Integer)
            _Left = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _Top
        End Get
        Set(ByVal value As Integer)
            _Top = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public Property Tag1() As String
        Get
            Return _Tag1
        End Get
        Set(ByVal value As String)
            _Tag1 = value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(ByVal value As Font)
            _Font = value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal value As Color)
            _Color = value
        End Set
    End Property

    Public Property KeyColor() As Color
        Get
            Return _KeyColor
        End Get
        Set(ByVal value As Color)
            _KeyColor = value
        End Set
    End Property

    Public Property Alignment() As StringAlignment
        Get
            Return _Alignment
        End Get
        Set(ByVal value As StringAlignment)
            _Alignment = value
        End Set
    End Property

    Public Property LineAlignment() As StringAlignment
        Get
            Return _LineAlignment
        End Get
        Set(ByVal value As StringAlignment)
            _LineAlignment = value
        End Set
    End Property

    Public Property DrawInRectangle() As Boolean
        Get
            Return _DrawInRectangle
        End Get
        Set(ByVal value As Boolean)
            _DrawInRectangle = value
        End Set
    End Property

    Public Property DrawInCircle() As Boolean
        Get
            Return _DrawInCircle
        End Get
        Set(ByVal value As Boolean)
            _DrawInCircle = value
        End Set
    End Property

    Public Property ParentSetIndex() As Integer
        Get
            Return _ParentSetIndex
        End Get
        Set(ByVal value As Integer)
            _ParentSetIndex = value
        End Set
    End Property

    Public Property ColumnIndex() As Integer
        Get
            Return _ColumnIndex
        End Get
        Set(ByVal value As Integer)
            _ColumnIndex = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return _HiddenValue
        End Get
        Set(ByVal value As Integer)
            _HiddenValue = value
        End Set
    End Property

    Public Property HiddenValueX1() As Integer
        Get
            Return _HiddenValueX1
        End Get
        Set(ByVal value As Integer)
            _HiddenValueX1 = value
        End Set
    End Property

    Public Property HiddenValueX2() As Integer
        Get
            Return _HiddenValueX2
        End Get
        Set(ByVal value As Integer)
            _HiddenValueX2 = value
        End Set
    End Property

#End Region

#Region " New Functions "

    Sub New()
    End Sub

    ''' <summary>
    ''' Measures the width from the text first, because CalculateHeight measures against the stored
    ''' width.
    ''' </summary>
    Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)
        _Text = text
        _Font = font
        _Color = color
        Me.Width = CalculateWidth()
        Me.Height = CalculateHeight()
    End Sub

    ''' <summary>
    ''' The given width is kept as is, and only the height is measured, against that width.
    ''' </summary>
    Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal width As Integer)
        _Text = text
        _Font = font
        _Color = color
        _Width = width
        Me.Height = CalculateHeight()
    End Sub

    ''' <summary>
    ''' Swaps font and colour without remeasuring; call CalculateDimensions afterwards if the size
    ''' should follow the new font.
    ''' </summary>
    Public Sub RefreshFormat(ByVal font As Font, ByVal color As Color)

        Me.Font = font
        Me.Color = color

    End Sub

    ''' <summary>
    ''' Keeps the current name, size and other style flags and ORs in Underline, so Bold becomes
    ''' Bold plus Underline. Font must be set, or reading Font.Style throws.
    ''' </summary>
    Public Sub ChangeFontToUnderlineStyle()
        Dim underlineStyle As FontStyle
        underlineStyle = Font.Style Or FontStyle.Underline

        Dim newFont As Font = New Font(Font.Name, Font.Size, underlineStyle)
        Me.Font = newFont

    End Sub

    ''' <summary>
    ''' Order matters: CalculateHeight reads the width that CalculateWidth has just stored, so both
    ''' follow the current text and font.
    ''' </summary>
    Public Sub CalculateDimensions()

        CalculateWidth()
        CalculateHeight()

    End Sub

    ''' <summary>
    ''' Calculate and set the width of the label.
    ''' </summary>
    ''' <returns>The new width of the label</returns>
    Public Function CalculateWidth() As Integer

        ' The width is stored before it is returned, so callers may ignore the return value, as
        ' CalculateDimensions does.
        Me.Width = Utilities.GetStringWidth(_Text, _Font)

        Return Me.Width

    End Function

    ''' <summary>
    ''' Returns the exact measurement from Utilities without storing it, so Width is unchanged.
    ''' </summary>
    Public Function ExactWidth() As Integer

        Return Utilities.GetStringWidthExact(_Text, _Font)

    End Function

    ''' <summary>
    ''' Calculate and set the height of the label.
    ''' </summary>
    ''' <returns>The new height of the label</returns>
    Public Function CalculateHeight() As Integer

        ' Measured against _Width, so a stale width gives a stale height.
        Me.Height = Utilities.GetStringHeight(_Text, _Font, _Width)

        Return Me.Height

    End Function

    ''' <summary>
    ''' graphics and stringFormat must not be Nothing. The caller's StringFormat is modified, and
    ''' its Alignment and LineAlignment keep this label's values after the call.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        If _Visible = True Then

            ' Circle labels are drawn entirely by DrawInEllipse, so the rectangle path below is
            ' skipped.
            If Me.DrawInCircle Then
                DrawInEllipse(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                Exit Sub
            End If

            Dim brush As New SolidBrush(_Color)
            Dim newFont As Font = Nothing
            ' A Nothing _Font makes _Font.Name throw NullReferenceException, which selects the
            ' fixed 14-point fallback; that size is not multiplied by zoom.
            Try
                newFont = New Font(_Font.Name, _Font.Size * zoom, _Font.Style)
            Catch ex As NullReferenceException
                newFont = Utilities.GetFullStyleSansSerifFont(14)
            End Try
            ' Coordinates are scaled first and the offset is subtracted afterwards, so offsets are
            ' in zoomed pixels: Left 40, zoom 1.5 and offsetLeft 30 give 40 × 1.5 − 30 = 30.
            Dim newLeft As Single = _Left * zoom - offsetLeft
            Dim newTop As Single = _Top * zoom - offsetTop
            Dim newWidth As Single = _Width * zoom
            Dim newHeight As Single = _Height * zoom

            Dim newRect As New RectangleF(newLeft, newTop, newWidth, newHeight)

            stringFormat.Alignment = Me.Alignment
            stringFormat.LineAlignment = Me.LineAlignment

            DrawZoomedText(graphics, newFont, brush, newRect, stringFormat, zoom)

            ' The brush and the zoomed font are created on each call and disposed here.
            brush.Dispose()
            newFont.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Uses the same null checks, font fallback and StringFormat changes as Draw.
    ''' </summary>
    Public Sub DrawInEllipse(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)

        'Draw text rounded in ellipse

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        If _Visible = True Then

            Dim pen As New Pen(_Color)
            Dim brush As New SolidBrush(_Color)
            Dim newFont As Font = Nothing
            Try
                newFont = New Font(_Font.Name, _Font.Size * zoom, _Font.Style)
            Catch ex As NullReferenceException
                newFont = Utilities.GetFullStyleSansSerifFont(14)
            End Try

            Dim newLeft As Single = _Left * zoom - offsetLeft
            Dim newTop As Single = _Top * zoom - offsetTop
            Dim newWidth As Single = _Width * zoom
            ' Height is taken from _Width, so the bounding box is a square and DrawEllipse draws a
            ' circle of diameter Width × zoom.
            Dim newHeight As Single = _Width * zoom

            'Draw circle
            Dim newRect As New RectangleF(newLeft, newTop, newWidth, newHeight)
            ' After the outline, the text band is rebuilt as Height tall and centred vertically in
            ' the circle: Top 10, Width 40 and Height 16 put its top at 10 + 20 − 8 = 22 before
            ' zoom and offset.
            graphics.DrawEllipse(pen, newRect)

            'Draw text in circle
            newRect = New RectangleF(newLeft, _
                CSng((_Top + (_Width / 2) - (_Height / 2)) * zoom - offsetTop), _
                newWidth, _
                _Height * zoom)

            stringFormat.Alignment = Me.Alignment
            stringFormat.LineAlignment = Me.LineAlignment
            DrawZoomedText(graphics, newFont, brush, newRect, stringFormat, zoom)

            brush.Dispose()
            pen.Dispose()
            newFont.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Draws the text, then a Line or Box marker in lineColor. drawKey selects KeyColor for the
    ''' text; otherwise the text is painted white. Any hiddenValueStyle other than Line or Box draws
    ''' no marker.
    ''' </summary>
    Public Sub DrawHiddenValue(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal hiddenValueStyle As Integer, ByVal drawKey As Boolean, lineColor As Color)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        ' Returns before any pen or font is created, so nothing needs disposing on this path.
        If _Visible = False Then Exit Sub

        Dim brush As SolidBrush = Nothing
        Dim pen As Pen = New Pen(lineColor)
        Dim newFont As Font = Nothing
        Try
            newFont = New Font(_Font.Name, _Font.Size * zoom, _Font.Style)
        Catch ex As NullReferenceException
            newFont = Utilities.GetFullStyleSansSerifFont(14)
        End Try

        Dim newLeft As Single = _Left * zoom - offsetLeft
        Dim newTop As Single = _Top * zoom - offsetTop
        Dim newWidth As Single = _Width * zoom
        Dim newHeight As Single = _Height * zoom

        Dim newRect As New RectangleF(newLeft, newTop, newWidth, newHeight)

        stringFormat.Alignment = Me.Alignment
        stringFormat.LineAlignment = Me.LineAlignment

        If drawKey Then
            brush = New SolidBrush(KeyColor)
        Else
            brush = New SolidBrush(Color.White)
        End If
        DrawZoomedText(graphics, newFont, brush, newRect, stringFormat, zoom)

        ' When HiddenValue is Answer, the marker spans HiddenValueX1 to HiddenValueX2, which are
        ' unzoomed like Left, instead of the label's own box.
        If _HiddenValue = HiddenValueEnumeration.Answer Then
            ' CInt rounds to the nearest integer, half to even, so the marker edges land on whole
            ' pixels. The vertical extent still comes from Top and Height: Top 10, Height 16, zoom
            ' 2 and offsetTop 0 give 20 to 52.
            Dim newHiddenValueX1 As Integer = CInt(_HiddenValueX1 * zoom - offsetLeft)
            Dim newHiddenValueX2 As Integer = CInt(_HiddenValueX2 * zoom - offsetLeft)
            Dim newHiddenValueTop As Integer = CInt(Me.Top * zoom - offsetTop)
            Dim newHiddenValueBottom As Integer = CInt((Me.Top + Me.Height) * zoom - offsetTop)
            Dim rect As Rectangle = New Rectangle(newHiddenValueX1, newHiddenValueTop, newHiddenValueX2 - newHiddenValueX1, newHiddenValueBottom - newHiddenValueTop)

            Select Case hiddenValueStyle

                Case Enums.HiddenValueDisplayStyleEnumeration.Line
                    ' The Line style underlines the span along its bottom edge.
                    graphics.DrawLine(pen, newHiddenValueX1, newHiddenValueBottom, newHiddenValueX2, newHiddenValueBottom)
                    pen.Dispose()

                Case Enums.HiddenValueDisplayStyleEnumeration.Box
                    graphics.DrawRectangle(pen, rect)
                    pen.Dispose()

            End Select

        Else

            ' Outside Answer, the marker box starts one unzoomed unit right of Left and is two
            ' units wider than the label: Left 20 and Width 30 span 21 to 53 before zoom.
            newLeft = (_Left + 1) * zoom - offsetLeft
            newTop = _Top * zoom - offsetTop
            newWidth = (_Width + 2) * zoom
            newHeight = _Height * zoom

            Select Case hiddenValueStyle

                Case Enums.HiddenValueDisplayStyleEnumeration.Line
                    graphics.DrawLine(pen, newLeft, newTop + newHeight, newLeft + newWidth, newTop + newHeight)
                    pen.Dispose()

                Case Enums.HiddenValueDisplayStyleEnumeration.Box
                    graphics.DrawRectangle(pen, newLeft, newTop, newWidth, newHeight)
                    pen.Dispose()

            End Select

        End If

        ' brush is always assigned above, so it is never Nothing here.
        brush.Dispose()
        pen.Dispose()
        newFont.Dispose()

    End Sub

    ''' <summary>
    ''' Glyph widths are rounded at each font size, so zoomed text is not exactly zoom times as
    ''' wide, and a word that no longer fits would wrap to a line below the box, which is not
    ''' drawn. Away from 100%, a box narrower than its text is widened by the text's own ratio and
    ''' given one more line, both around the point its alignment keeps (Near 0, Center 1, Far 2 halves).
    ''' </summary>
    Private Sub DrawZoomedText(ByVal graphics As Graphics, ByVal font As Font, ByVal brush As Brush, ByVal rect As RectangleF, ByVal stringFormat As StringFormat, ByVal zoom As Single)
        Dim textWidth As Single = 0
        ' Measured only away from 100% and only when the label has its own font; otherwise
        ' textWidth stays 0 and the box is used as given.
        If zoom <> 1 AndAlso _Font IsNot Nothing Then textWidth = graphics.MeasureString(_Text, font, New PointF(0, 0), stringFormat).Width
        If textWidth > 0 AndAlso textWidth > rect.Width Then
            ' Ratio of the zoomed measurement to the unzoomed one scaled by zoom: unzoomed 100,
            ' zoom 1.5 and zoomed 156 give 156 / 100 / 1.5 = 1.04.
            Dim ratio As Single = textWidth / graphics.MeasureString(_Text, _Font, New PointF(0, 0), stringFormat).Width / zoom
            ' Only the overshoot is added, so a 150-wide box with ratio 1.04 grows by 6. A ratio
            ' at or below 1 adds no width, but the extra line still applies.
            Dim grownWidth As Single = If(ratio > 1, rect.Width * (ratio - 1), 0)
            Dim grownHeight As Single = font.GetHeight(graphics)
            ' Center alignment shifts left by half the growth (3 of 6), Far by all of it and Near
            ' not at all; LineAlignment does the same vertically with one line height.
            rect = New RectangleF(rect.X - grownWidth * stringFormat.Alignment / 2, rect.Y - grownHeight * stringFormat.LineAlignment / 2, rect.Width + grownWidth, rect.Height + grownHeight)
        End If
        graphics.DrawString(_Text, font, brush, rect, stringFormat)
    End Sub

    ''' <summary>
    ''' Shallow copy: value fields are copied, but Font is a reference type, so the clone shares the
    ''' same Font object.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return DirectCast(Me.MemberwiseClone, XLabel)

    End Function

#End Region

End Class

''' <summary>
''' Represents a collection of labels
''' </summary>
Public Class XLabelCollection
    Inherits Collection(Of XLabel)
    Implements ICloneable

    ''' <summary>
    ''' Initializes a new instance of LabelCollection
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each label is cloned in turn, so the new collection holds separate labels in the same order,
    ''' which still share their Font objects.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As XLabelCollection = New XLabelCollection

        For i = 0 To Count - 1
            Dim item As XLabel = Items(i)
            newObject.Add(DirectCast(item.Clone, XLabel))
        Next

        Return newObject
    End Function

    ''' <summary>
    ''' Adds an item to the Collection
    ''' </summary>
    ''' <param name="item">The item to be added to the list</param>
    ''' <param name="key">The unique label identifier</param>
    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String)
        ' Duplicate keys are accepted; the string indexer then only ever returns the earliest of
        ' them.
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        MyBase.Add(item)
        ' The key is set after the item is in the collection, overwriting any key the label
        ' already had.
        item.Key = key
    End Sub

    ''' <summary>
    ''' Adds an item to the Collection
    ''' </summary>
    ''' <param name="item">The item to be added to the collection</param>
    ''' <param name="key">The unique label identifier</param>
    ''' <param name="type">The parent type of the label ("custom" labels can be given default text)</param>
    Public Overloads Sub Add(ByVal item As XLabel, ByVal key As String, ByVal type As String)
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        MyBase.Add(item)
        item.Key = key
        item.LabelType = type
    End Sub

    ''' <summary>
    ''' Searches in insertion order and returns the first label whose Key equals key, or Nothing
    ''' when none matches. The base class's integer indexer still works alongside this one.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLabel
        Get
            For Each label As XLabel In Me
                If label.Key = key Then
                    Return label
                End If
            Next

            Return Nothing
        End Get
    End Property

End Class
End Namespace
