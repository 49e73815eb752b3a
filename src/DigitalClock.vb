''' <summary>
''' Models one digital clock drawn as a box with its time centred inside. Update stores Hour and
''' Minutes. Refresh formats them into Time (zero-padded, with or without a colon) and then
''' recomputes Height by measuring that text at the current Width, so Width must be set before
''' Refresh. Draw scales and offsets the box, always outlines it, and writes Time only for an active
''' clock or a key. Clone makes a shallow copy that shares the Font.
''' </summary>
Public Class DigitalClock
    Implements ICloneable

#Region " Properties "

    Public Property Active() As Boolean

    Public Property ClockType() As TimeClockEnumeration

    Public Property Format24Hour() As TimeFormat24HourEnumeration

    ''' <summary>
    ''' Set by the caller; Refresh derives Height from it.
    ''' </summary>
    Public Property Width() As Integer

    Public Property Height() As Integer

    Public Property Left() As Integer

    Public Property Top() As Integer

    Public Property Minutes() As Integer = 15

    Public Property Hour() As Integer = 10

    ''' <summary>
    ''' Shown until Refresh rebuilds it from Hour and Minutes.
    ''' </summary>
    Public Property Time() As String = "10:10"

    Public Property Font() As System.Drawing.Font

    Public Property Color() As System.Drawing.Color = System.Drawing.Color.Black

    Public Property KeyColor() As System.Drawing.Color = System.Drawing.Color.Black

#End Region

#Region " Constructors "

    'Initializes value for one clock face.
    '-------------------------------------
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer)

        Me.Font = Utilities.GetFullStyleSansSerifFont(12)
        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

#End Region

#Region " Methods "

    'Updates value for one clock face.
    '---------------------------------
    Public Sub Update(ByVal minutes As Integer, _
                      ByVal hour As Integer)

        Me.Minutes = minutes
        Me.Hour = hour

    End Sub

    'Refreshes info.
    '---------------
    Public Sub Refresh()

        Dim minutesText As String
        Dim hoursText As String

        minutesText = String.Empty
        hoursText = String.Empty

        ' Minutes always take two digits, so 5 becomes "05".
        If Me.Minutes < 10 Then
            minutesText = "0" & Me.Minutes
        Else
            minutesText = Me.Minutes
        End If

        ' Hours are zero-padded only on a 24-hour clock: hour 7 gives "07" there but "7" on a
        ' 12-hour clock.
        If Me.ClockType = TimeClockEnumeration.Hour24 Then
            If Me.Hour < 10 Then
                hoursText = "0" & Me.Hour
            Else
                hoursText = Me.Hour
            End If
        Else
            hoursText = Me.Hour
        End If

        ' The colon is dropped only for the 24-hour NoColon format, so 7:05 becomes "0705";
        ' otherwise it is "07:05" or "7:05".
        If Me.ClockType = TimeClockEnumeration.Hour24 And _
           Me.Format24Hour = TimeFormat24HourEnumeration.NoColon Then
            Me.Time = hoursText & minutesText
        Else
            Me.Time = hoursText & ":" & minutesText
        End If

        ' Height is the text height wrapped to Width, plus 10% (integer part): a measured 40
        ' becomes 44.
        Me.Height = Utilities.GetStringHeight(Me.Time, Me.Font, Me.Width)
        Me.Height += CInt(Me.Height * 0.1)

    End Sub

    'Draws digital clock.
    '--------------------
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                    ByVal zoom As Single, _
                    ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, _
                    ByVal stringFormat As System.Drawing.StringFormat, _
                    ByVal drawKey As Boolean)

        ' Validate parameters.
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        ' The outline always uses Color; only the text brush switches to KeyColor for a key.
        Dim pen As New System.Drawing.Pen(Me.Color, 1)
        Dim brush As System.Drawing.SolidBrush
        Dim drawFont As System.Drawing.Font
        Dim rect As System.Drawing.Rectangle
        Dim rectWidth As Integer
        Dim rectHeight As Integer
        Dim x As Integer
        Dim y As Integer

        If drawKey Then
            brush = New System.Drawing.SolidBrush(Me.KeyColor)
        Else
            brush = New System.Drawing.SolidBrush(Me.Color)
        End If

        drawFont = New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' Sets the caller's StringFormat to centre both ways, which persists after the call.
        stringFormat.Alignment = Drawing.StringAlignment.Center
        stringFormat.LineAlignment = Drawing.StringAlignment.Center

        x = CInt(Me.Left * zoom - offsetLeft)
        y = CInt(Me.Top * zoom - offsetTop)
        rectWidth = CInt(Me.Width * zoom)
        rectHeight = CInt(Me.Height * zoom)

        rect = New System.Drawing.Rectangle(x, y, rectWidth, rectHeight)

        ' The box is outlined even for an inactive clock; only the time text depends on Active or
        ' drawKey.
        graphics.DrawRectangle(pen, rect)

        'Draw time if exercise or key
        '----------------------------
        If Me.Active = True Or drawKey = True Then
            graphics.DrawString(Me.Time, drawFont, brush, rect, stringFormat)
        End If

        brush.Dispose()
        pen.Dispose()
        drawFont.Dispose()

    End Sub

    'Creates a copy of this instance.
    '--------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Shallow copy: the clone shares the same Font object.
        Return CType(MemberwiseClone(), DigitalClock)

    End Function 'Clone

#End Region

End Class
