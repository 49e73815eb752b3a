''' <summary>
''' Models one analog clock that is positioned, sized and coloured in unscaled units. Refresh must
''' run before drawing: it loads the face metafile chosen by ClockFace and, on a 24-hour clock,
''' picks the am/pm text from Hour. Draw scales the bounding square by zoom, shifts it by the
''' offsets and paints the face. When the clock is active or a key is being drawn, Draw also paints
''' the hour and minute hands, whose angles come from GetHourDegrees and GetMinuteDegrees and whose
''' end points come from GetPoint, and then calls DrawAmPM for a 24-hour clock. Clone gives the copy
''' its own metafile, and Dispose releases it.
''' </summary>
Public Class AnalogClock
    Implements ICloneable, IDisposable

#Region " Constants "

    ''' <summary>
    ''' Hand lengths as fractions of the radius; with Diameter 160 at zoom 1 the radius is 80, so
    ''' the minute hand is 72 pixels long and the hour hand 56.
    ''' </summary>
    Private Const MinuteHandLength As Double = 0.9
    Private Const HourHandLength As Double = 0.7

#End Region

#Region " Properties "

    ''' <summary>
    ''' Set only by Refresh; this instance owns it, so Dispose releases it and Clone copies it
    ''' instead of sharing it.
    ''' </summary>
    Public Property ClockFaceImage() As System.Drawing.Imaging.Metafile

    ''' <summary>
    ''' Held as an Integer but compared with ClockFaceEnumeration values; any value that matches
    ''' none of them falls back to the standard face.
    ''' </summary>
    Public Property ClockFace() As Integer

    Public Property ClockType() As TimeClockEnumeration

    ''' <summary>
    ''' Written only by Refresh, and only when ClockType is Hour24; DrawAmPM paints this text.
    ''' </summary>
    Public Property AmPM() As String

    ''' <summary>
    ''' Hands and am/pm text are painted only when this is True or a key is being drawn; the face is
    ''' painted either way.
    ''' </summary>
    Public Property Active() As Boolean

    ''' <summary>
    ''' Unscaled width and height of the square face; Left and Top give its unscaled top-left
    ''' corner.
    ''' </summary>
    Public Property Diameter() As Integer = 160

    Public Property Left() As Integer

    Public Property Top() As Integer

    Public Property Minutes() As Integer = 15

    ''' <summary>
    ''' Hour may run from 0 to 23: Refresh uses it for am/pm, and the hour-hand angle wraps because
    ''' the trigonometry is periodic.
    ''' </summary>
    Public Property Hour() As Integer = 10

    ''' <summary>
    ''' Unscaled font for the am/pm text; DrawAmPM builds a copy enlarged by zoom.
    ''' </summary>
    Public Property Font() As System.Drawing.Font

    Public Property Color() As System.Drawing.Color = System.Drawing.Color.Black

    ''' <summary>
    ''' Used instead of Color for the hands and am/pm text when drawing a key.
    ''' </summary>
    Public Property KeyColor() As System.Drawing.Color = System.Drawing.Color.Black

#End Region

#Region " Constructors "

    'Initializes value for one clock face.
    '-------------------------------------
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer)

        ' Every instance starts with a 12-point font, so DrawAmPM never needs to check Font for
        ' Nothing.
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

    'Refreshes metafile.
    '------------------------------------------
    Public Sub Refresh()

        ' Each call loads a new metafile from the assembly and replaces the previous reference.
        Select Case Me.ClockFace

            Case ClockFaceEnumeration.Standard
                Me.ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockstandard.wmf")

            Case ClockFaceEnumeration.Minimal
                Me.ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockminimal.wmf")

            Case ClockFaceEnumeration.Roman
                Me.ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockroman.wmf")

            Case ClockFaceEnumeration.NoMinutes
                Me.ClockFaceImage = Utilities.GetMetaImageFromAssembly("clocknominutes.wmf")

            Case Else
                Me.ClockFaceImage = Utilities.GetMetaImageFromAssembly("clockstandard.wmf")

        End Select

        'If type is 24 hour, determine if am or pm
        '-----------------------------------------
        If Me.ClockType = TimeClockEnumeration.Hour24 Then

            ' Hours 0 to 11 count as am and 12 to 23 as pm, so 12 gives pm and 0 gives am.
            If Me.Hour < 12 Then
                Me.AmPM = My.Resources.TimeAm
            Else
                Me.AmPM = My.Resources.TimePm
            End If

        End If

    End Sub

    'Draws analog clock.
    '-------------------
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

        Dim clockA As Single
        Dim clockB As Single
        Dim clockC As Single
        Dim clockD As Single
        Dim clockRect As System.Drawing.RectangleF
        Dim minuteHandPen As System.Drawing.Pen
        Dim hourHandPen As System.Drawing.Pen
        Dim radius As Integer
        Dim center As System.Drawing.Point
        Dim handCenter As System.Drawing.Point

        'Draw clock face
        '---------------
        clockA = Me.Left * zoom - offsetLeft
        clockB = Me.Top * zoom - offsetTop
        clockC = Me.Diameter * zoom
        clockD = Me.Diameter * zoom

        ' Both sides are Diameter * zoom, so the face always fills a square; with Left 100, zoom
        ' 1.5 and offsetLeft 20 the square starts at x 130.
        clockRect = New System.Drawing.RectangleF(clockA, _
                                                  clockB, _
                                                  clockC, _
                                                  clockD)

        Try

            ' If Refresh has not run, the image is Nothing and the resulting ArgumentException is
            ' caught; the face is skipped but the hands are still drawn.
            graphics.DrawImage(Me.ClockFaceImage, clockRect)

        Catch ex As Runtime.InteropServices.ExternalException
            'source is damaged so ignore
        Catch ex As ArgumentException
            'image is null so do nothing
        End Try

        ' Pens start out black at width 1 and take their real colour and width only inside the
        ' branch below.
        minuteHandPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        hourHandPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        minuteHandPen.EndCap = Drawing2D.LineCap.ArrowAnchor
        minuteHandPen.StartCap = Drawing2D.LineCap.RoundAnchor
        hourHandPen.EndCap = Drawing2D.LineCap.ArrowAnchor
        hourHandPen.StartCap = Drawing2D.LineCap.RoundAnchor

        'Draw hands if exercise or key
        '-----------------------------
        If Me.Active = True Or drawKey = True Then

            ' Diameter is halved with integer division before scaling, so Diameter 161 at zoom 2
            ' gives radius 160, and the centre sits radius pixels right of and below the scaled
            ' corner.
            radius = CInt((Me.Diameter \ 2) * zoom)
            center = New System.Drawing.Point(CInt(Me.Left * zoom + _
                                              radius - offsetLeft), _
                                              CInt(Me.Top * zoom + _
                                              radius - offsetTop))

            If drawKey Then
                minuteHandPen.Color = Me.KeyColor
                hourHandPen.Color = Me.KeyColor
            Else
                minuteHandPen.Color = Me.Color
                hourHandPen.Color = Me.Color
            End If

            ' Hand thickness follows the radius: at radius 80 the minute hand is about 2.67 pixels
            ' wide and the hour hand 4.
            minuteHandPen.Width = CSng(radius / 30)
            hourHandPen.Width = CSng(radius / 20)

            ' The hour hand is drawn first, so the minute hand is painted over it where they
            ' overlap.
            handCenter = AnalogClock.GetPoint(GetHourDegrees(), radius * AnalogClock.HourHandLength, center)
            graphics.DrawLine(hourHandPen, center, handCenter)
            handCenter = AnalogClock.GetPoint(GetMinuteDegrees(), radius * AnalogClock.MinuteHandLength, center)
            graphics.DrawLine(minuteHandPen, center, handCenter)

            'If type is 24 hour, draw ampm
            '-----------------------------
            If Me.ClockType = TimeClockEnumeration.Hour24 Then
                ' Called only for an active or key clock, so the am/pm text shows only when the
                ' hands do.
                DrawAmPM(graphics, zoom, offsetLeft, offsetTop, stringFormat, drawKey)
            End If

        End If

        minuteHandPen.Dispose()
        hourHandPen.Dispose()

    End Sub

    'Draws am or pm designation if 24 hour clock.
    '--------------------------------------------
    Public Sub DrawAmPM(ByVal graphics As System.Drawing.Graphics, _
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

        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim b As System.Drawing.SolidBrush
        Dim f As System.Drawing.Font
        Dim rect As System.Drawing.Rectangle

        If drawKey Then
            b = New System.Drawing.SolidBrush(Me.KeyColor)
        Else
            b = New System.Drawing.SolidBrush(Me.Color)
        End If

        ' A temporary font scaled by zoom; it is disposed together with the brush at the end.
        f = New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' Changes the caller's StringFormat, which stays centred after this method returns.
        stringFormat.Alignment = Drawing.StringAlignment.Center
        stringFormat.LineAlignment = Drawing.StringAlignment.Center

        ' Width and height are measured with the unscaled font and then multiplied by zoom, so the
        ' box grows in step with the scaled font.
        w = CInt(Utilities.GetStringWidth(Me.AmPM, Me.Font) * zoom)

        h = CInt(Utilities.GetStringHeight(Me.AmPM, Me.Font, w) * zoom)

        ' Centres the box horizontally on the face: with Left 100, Diameter 160, zoom 1 and w 20,
        ' x is 180 - 10 = 170.
        x = CInt((Me.Left + Me.Diameter \ 2) * zoom - w \ 2 - offsetLeft)

        ' The top of the text box sits 60% of the way down the face: with Top 50 and Diameter 160
        ' at zoom 1, y is 146.
        y = CInt(((Me.Top + Me.Diameter * 0.6)) * zoom - offsetTop)

        rect = New System.Drawing.Rectangle(x, y, w, h)

        graphics.DrawString(Me.AmPM, f, b, rect, stringFormat)

        b.Dispose()
        f.Dispose()

    End Sub

    'Gets point for clock hand.
    '--------------------------
    Private Shared Function GetPoint(ByVal Degrees As Double, ByVal Radius As Double, ByVal Center As Point) As Point

        ' The angle is measured counter-clockwise from three o'clock; Y is subtracted because
        ' screen Y grows downward, so 90 degrees with radius 56 around centre (180, 130) gives
        ' (180, 74).
        Dim R As Double = Degrees * (System.Math.PI / 180)

        Dim result As New Point
        result.X = CInt(Center.X + System.Math.Round(Radius * System.Math.Cos(R)))
        result.Y = CInt(Center.Y - System.Math.Round(Radius * System.Math.Sin(R)))

        Return result

    End Function

    'Gets angle in degrees for hour hand.
    '------------------------------------
    Private Function GetHourDegrees() As Double

        ' 90 minus 30 degrees per hour, counting minutes as a fraction of an hour: 10:15 gives 90
        ' - 307.5 = -217.5, which equals 142.5 degrees, just past ten o'clock.
        Return (90 - (Me.Hour + Me.Minutes / 60) / 3 * 90)

    End Function

    'Gets angle in degrees for minute hand.
    '--------------------------------------
    Private Function GetMinuteDegrees() As Double

        ' 90 minus 6 degrees per minute: 15 minutes gives 0 degrees (three o'clock) and 30 gives
        ' -90 (six o'clock).
        Return (90 - Me.Minutes / 15 * 90)

    End Function

    'Creates a copy of this instance.
    '--------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim instance As AnalogClock

        ' MemberwiseClone shares reference fields such as Font; only the metafile is replaced by a
        ' copy below.
        instance = CType(MemberwiseClone(), AnalogClock)

        Try

            ' A Nothing image stays Nothing; if cloning throws OutOfMemoryException, the copy
            ' keeps the original's image reference.
            instance.ClockFaceImage = CType(Me.ClockFaceImage?.Clone(), System.Drawing.Imaging.Metafile)

        Catch ex As OutOfMemoryException
            'ignore
        End Try

        Return instance

    End Function 'Clone

    ''' <summary>
    ''' Set once Dispose has run, so later calls skip the release step.
    ''' </summary>
    Private disposedValue As Boolean = False        ' Tracks object disposal to detect redundant calls.

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If Not disposedValue Then      ' Do not dispose of object more than once.
            ' The image is released only on the explicit Dispose path, through the property's
            ' backing field.
            If disposing Then
                ' Free your own state (managed objects).
                Me._clockFaceImage?.Dispose()
            End If
            ' Free shared unmanaged resources.
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Me.Dispose(True)
        ' Dispose(True) has already done the cleanup, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
