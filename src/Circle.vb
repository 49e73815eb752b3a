''' <summary>
''' A circle with a line across its diameter or radius and Value drawn centred above that line.
''' Sizes are pixels before zoom.
''' </summary>
Public Class Circle
    Implements ICloneable, IDisposable

#Region "Constructors"

    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' In pixels
    ''' </summary>
    Public Property Width() As Integer = 160

    ''' <summary>
    ''' In pixels
    ''' </summary>
    Public Property Height() As Integer = 160

    ''' <summary>
    ''' In pixels
    ''' </summary>
    Public Property Left As Integer

    ''' <summary>
    ''' In pixels
    ''' </summary>
    Public Property Top As Integer

    ''' <summary>
    ''' Radius of the points
    ''' </summary>
    Public Property Radius() As Integer = 5

    Public Property Font As New Font(FontFamily.GenericSansSerif, 12)

    Public Property Color() As Color = Color.Black

#End Region

#Region "Data Members"

    Private _displayedValue As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Diameter
    Public Property DisplayedValue() As CirclesDisplayedValuesEnumeration
        Get
            Return Me._displayedValue
        End Get
        Set(ByVal value As CirclesDisplayedValuesEnumeration)
            Me._displayedValue = value
        End Set
    End Property

    Private _value As String = String.Empty
    Public Property Value() As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            Me._value = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Throws ArgumentNullException for a Nothing graphics or stringFormat. Leaves the caller's
    ''' stringFormat centred both ways after the call.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal stringFormat As StringFormat)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        'create new pen
        Dim pencil As New Pen(Me.Color, 1)

        'create the font
        Dim scaledFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        'define the coordinates for the area to paint the circle
        Dim _left As Integer = (Me.Left * zoom) - offsetLeft
        Dim _top As Integer = (Me.Top * zoom) - offsetTop
        ' Positions are scaled by zoom before the offset is subtracted, so offsets are in
        ' zoomed pixels. Left 10, zoom 1.5 and offsetLeft 5 give 10, and Width 160 gives 240.
        Dim _width As Integer = Me.Width * zoom
        Dim _height As Integer = Me.Height * zoom

        Dim rectangle As New Rectangle(_left, _top, _width, _height)
        graphics.DrawEllipse(pencil, rectangle)

        'measure the text width
        Dim stringHeight As Integer = Utilities.GetStringWidth(Value, Font) * zoom

        'calculate the coordinates for the line and letters
        Dim _x1 As Integer
        Dim _y1 As Integer
        Dim _x2 As Integer
        Dim _y2 As Integer

        'the proper width to store the string
        Select Case DisplayedValue
            ' stringHeight holds the zoomed text width and is widened to at least the line's
            ' length, so the text box is never narrower than the line. A 160 wide circle with
            ' text 40 wide gives a box 160 wide.
            Case CirclesDisplayedValuesEnumeration.Diameter
                _x1 = _left
                _y1 = _top + (_height \ 2)
                _x2 = _left + _width
                _y2 = _top + (_height \ 2)

                'check to make sure the string fits
                If _width > stringHeight Then
                    stringHeight = _width
                End If
            ' The radius line runs from the left edge to the centre, so the box is widened
            ' only to half the width.
            Case CirclesDisplayedValuesEnumeration.Radius
                _x1 = _left
                _y1 = _top + (_height \ 2)
                _x2 = _left + _width \ 2
                _y2 = _top + (_height \ 2)

                'check to make sure the string fits
                If (_width \ 2) > stringHeight Then
                    stringHeight = _width \ 2
                End If
        End Select

        'draw the line
        graphics.DrawLine(pencil, _x1, _y1, _x2, _y2)

        'draw the text
        Dim brush As New SolidBrush(Color)
        'calculate string height
        Dim _stringHeight As Integer = (Utilities.GetStringHeight(Value, Font, _width) * zoom)
        'define coordinates for drawing the string
        Dim _stringLeft As Integer = _left
        ' The text box sits directly above the line, with its bottom edge on the line's y.
        Dim _stringTop As Integer = _y1 - _stringHeight

        'set the string format to center over the line
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center

        'define the rectangle
        Dim stringRectangle As Rectangle = New Rectangle(_stringLeft, _stringTop, stringHeight, _stringHeight)

        'DRAW THE TEXT
        graphics.DrawString(Me.Value, scaledFont, brush, stringRectangle, stringFormat)

        'dispose of objects
        brush.Dispose()
        pencil.Dispose()
        scaledFont.Dispose()
    End Sub

#End Region

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the Font. Copies made by Clone hold their own Font object, so disposing
        ' one circle leaves the font of its copies intact.
        If Not Me.disposedValue Then
            If disposing Then
                Me._font.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    'used to create a copy of an instance of this item
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'allow base class to handle simple copy
        Dim item As Circle = MyBase.MemberwiseClone()
        ' This is a shallow copy, apart from the Font, which each copy owns.
        If item.Font IsNot Nothing Then item.Font = CType(item.Font.Clone(), Font)
        Return item
    End Function

End Class
