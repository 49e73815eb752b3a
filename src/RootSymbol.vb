' Holds the size, position and color of a radical sign and paints it. CalculateDimensions sizes
' the sign's box from a font. The owner then sets TailLength, Left and Top before calling Draw.
' Draw builds one four-segment path from those values, scaling each point by zoom and then
' subtracting the view offsets.
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math
Imports System.Drawing.Drawing2D

Public Class RootSymbol
    Implements ICloneable

#Region " Private Members "

    Private _color As Color = Color.Black
    Private _checkBoxWidth As Integer
    Private _checkBoxHeight As Integer
    Private _top As Integer
    Private _left As Integer
    Private _tailLength As Integer

#End Region

#Region " Public Properties "

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property CheckBoxWidth() As Integer
        Get
            Return _checkBoxWidth
        End Get
        Set(ByVal value As Integer)
            _checkBoxWidth = value
        End Set
    End Property

    Public Property CheckBoxHeight() As Integer
        Get
            Return _checkBoxHeight
        End Get
        Set(ByVal value As Integer)
            _checkBoxHeight = value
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

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property TailLength() As Integer
        Get
            Return _tailLength
        End Get
        Set(ByVal value As Integer)
            _tailLength = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Sub CalculateDimensions(ByVal font As Font)

        ' The integer 2 is converted to the one-character text "2". Measuring it gives the box the
        ' size of one digit in the passed font, so the sign grows and shrinks with the exercise's
        ' font.
        Dim sampleString As String = 2

        'calculate the width of the checkbox
        CheckBoxWidth = Utilities.GetStringWidth(sampleString, font)

        'calculate the height to be used for the checkbox
        CheckBoxHeight = Utilities.GetSingleLineStringHeight(sampleString, font)
    End Sub

    ''' <summary>
    ''' Each point is scaled by zoom before the view offset is subtracted, so the offsets are in
    ''' zoomed pixels. Example with Left 100, Top 50, a 20 by 30 box, TailLength 40, zoom 1 and no
    ''' offset: (100,68) to (102,65), down to (110,80), up to (120,50), then level to (156,50). Y
    ''' grows downward, so the middle segment dips to the box bottom and the tail runs along its
    ''' top.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As New Pen(Color)

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer

        ' The four segments go into one path, so DrawPath strokes them as a single connected
        ' figure with joined corners.
        Dim path As New GraphicsPath

        Try
            'draw the gentle slope
            x1 = CInt(Left * zoom) - offsetLeft
            y1 = CInt((Top + CheckBoxHeight * 0.6) * zoom) - offsetTop
            x2 = CInt((Left + CheckBoxWidth * 0.1) * zoom) - offsetLeft
            y2 = CInt((Top + CheckBoxHeight * 0.5) * zoom) - offsetTop

            path.AddLine(x1, y1, x2, y2)

            'draw the steep slope
            x1 = x2
            y1 = y2
            x2 = CInt((Left + CheckBoxWidth * 0.5) * zoom) - offsetLeft
            y2 = CInt((Top + CheckBoxHeight) * zoom) - offsetTop

            path.AddLine(x1, y1, x2, y2)

            'draw the medium slope
            x1 = x2
            y1 = y2
            x2 = CInt((Left + CheckBoxWidth) * zoom) - offsetLeft
            y2 = CInt(Top * zoom) - offsetTop

            path.AddLine(x1, y1, x2, y2)

            'draw the horizontal line (tail)
            x1 = x2
            y1 = y2
            x2 = CInt((Left + CheckBoxWidth + TailLength * 0.9) * zoom) - offsetLeft
            y2 = CInt(Top * zoom) - offsetTop

            path.AddLine(x1, y1, x2, y2)

            graphics.DrawPath(pen, path)

        Finally

            path.Dispose()

        End Try

        pen.Dispose()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type, so the memberwise copy shares no state with the original.
        Return MemberwiseClone()
    End Function

#End Region

End Class
