' Draws a horizontal number line: an axis with arrowheads at both ends, evenly spaced tick marks
' and, optionally, a number under each tick. Setup must be called after Width and LineWidth are
' set, because it derives the axis endpoints, item height, tick positions and labels from them and
' stores the ticks and labels in two component collections. After that the item moves only through
' the adjust methods, which shift the axis, ticks and labels together, since the set-location
' overrides do nothing. Draw renders the axis first, then the ticks, then the labels.
Namespace Items
Public Class NumberLineItem
    Inherits Item

#Region "Components"
    ''' <summary>
    ''' Rebuilt by Setup and shifted by the adjust methods; Clone gives each copy its own collection
    ''' objects.
    ''' </summary>
    Private UnitLabels As New Components.XLabelCollection
    Private UnitLines As New Components.XLineCollection
#End Region

#Region "Member Variables"
    Private _x1 As Single
    Private _x2 As Single
    Private _y1 As Single
    Private _y2 As Single
    Private _numberColor As System.Drawing.Color = System.Drawing.Color.Black
    Private _lineColor As System.Drawing.Color = System.Drawing.Color.Black
    Private _lineWidth As Integer = 1
#End Region

#Region "Public Properties"
    Public Property X1() As Single
        Get
            Return _x1
        End Get
        Set(ByVal value As Single)
            _x1 = value
        End Set
    End Property

    Public Property X2() As Single
        Get
            Return _x2
        End Get
        Set(ByVal value As Single)
            _x2 = value
        End Set
    End Property

    Public Property Y1() As Single
        Get
            Return _y1
        End Get
        Set(ByVal value As Single)
            _y1 = value
        End Set
    End Property

    Public Property Y2() As Single
        Get
            Return _y2
        End Get
        Set(ByVal value As Single)
            _y2 = value
        End Set
    End Property

    Public Property NumberColor() As Drawing.Color
        Get
            Return _numberColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _numberColor = value
        End Set
    End Property

    Public Property LineColor() As Drawing.Color
        Get
            Return _lineColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _lineColor = value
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
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.NumberLine
    End Sub

    Public Sub New(ByVal numberColor As Drawing.Color, ByVal lineColor As Drawing.Color, ByVal width As Integer, ByVal lineWidth As Integer)
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.NumberLine
        Me.NumberColor() = numberColor
        Me.LineColor() = lineColor
        Me.Width = width
        Me.LineWidth = lineWidth
        ' This height is provisional, because Setup replaces it with a value based on the label
        ' font.
        Me.Height = lineWidth
    End Sub
#End Region

#Region "Public Methods"
    Public Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal increment As Integer, ByVal showUnitNumbers As Boolean, ByVal font As Font)
        Dim topMargin As Integer = 12
        Dim unitWidth As Single
        Dim currentNumber As Integer
        Dim numberText As String
        Dim nextPosition As Single
        Dim unitLine As Components.XLine
        Dim unitLabel As Components.XLabel
        Dim unitLineHeight As Integer = 6
        Dim maxValueText As String
        Dim maxValueTextWidth As Integer
        Dim labelHeight As Integer

        ' The largest number shown is startPoint + units * increment, formatted with group
        ' separators for the current culture. Its measured width plus 30 becomes a margin split
        ' equally between the two ends, as the tick positions below show.
        maxValueText = (startPoint + units * increment).ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
        maxValueTextWidth = Utilities.GetStringWidth(maxValueText, font) + 30
        labelHeight = Utilities.GetSingleLineStringHeight(maxValueText, font)
        ' Height covers the label height plus 18 units of fixed spacing.
        Me.Height = labelHeight + 12 + (2 * 3)

        'Set Properties
        Me.Left = left
        X1 = Me.Left + 2
        X2 = Me.Left + Me.Width - 2

        Me.Top = top
        ' Integer division halves the line width, so the axis sits at top + 18 minus half the
        ' width, which is the midpoint of each tick running from top + 12 to top + 24.
        Y1 = Me.Top + topMargin + unitLineHeight - Me.LineWidth \ 2
        Y2 = Me.Top + topMargin + unitLineHeight - Me.LineWidth \ 2

        ' Example: Width = 400, units = 10 and a margin of 44 give unitWidth = (400 - 44) / 10 =
        ' 35.6. The first tick is then at left + 22 and the eleventh at left + 378, leaving 22 on
        ' each side.
        unitWidth = CSng((Me.Width - maxValueTextWidth) / units)

        nextPosition = left + maxValueTextWidth / 2

        UnitLines.Clear()
        ' The loop runs units + 1 times because both end points get a tick; each tick is vertical,
        ' so its X1 and X2 are equal.
        For index As Integer = 0 To units
            unitLine = New Components.XLine()
            unitLine.X1 = nextPosition
            unitLine.X2 = nextPosition
            nextPosition += unitWidth
            unitLine.Y1 = top + topMargin
            unitLine.Y2 = top + topMargin + (unitLineHeight * 2)
            unitLine.Color = Me.LineColor
            unitLine.Width = LineWidth
            UnitLines.Add(unitLine)
        Next

        currentNumber = startPoint
        numberText = String.Empty
        ' Reset to the first tick position so each label lines up with its tick.
        nextPosition = left + maxValueTextWidth / 2

        ' Labels are cleared even when numbers are hidden, so a repeat Setup with showUnitNumbers
        ' False removes the earlier labels.
        UnitLabels.Clear()
        If Not showUnitNumbers = False Then
            For index As Integer = 0 To units
                ' With startPoint = 0 and increment = 5 the labels read 0, 5, 10 and so on, up to
                ' the maximum value measured above.
                numberText = currentNumber.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
                unitLabel = New Components.XLabel(numberText, font, Me.NumberColor)
                unitLabel.Alignment = Drawing.StringAlignment.Center
                currentNumber += increment
                ' Subtracting half the label's width centres the label on the tick, and the
                ' label's top is the ticks' bottom edge.
                unitLabel.Left = CInt(nextPosition - unitLabel.Width / 2)
                unitLabel.Top = top + topMargin + (unitLineHeight * 2)
                nextPosition += unitWidth
                unitLabel.Color = NumberColor
                UnitLabels.Add(unitLabel)
            Next
        End If
    End Sub
#End Region

#Region "Override Methods"
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        X1 += leftAdjustment
        X2 += leftAdjustment
        For Each unitLine As Components.XLine In UnitLines
            unitLine.AdjustLocationLeft(leftAdjustment)
        Next

        For Each unitLabel As Components.XLabel In UnitLabels
            unitLabel.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Y1 += topAdjustment
        Y2 += topAdjustment
        For Each unitLine As Components.XLine In UnitLines
            unitLine.AdjustLocationTop(topAdjustment)
        Next

        For Each unitLabel As Components.XLabel In UnitLabels
            unitLabel.Top += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' A memberwise copy shares the tick and label collections, so each copy is given the
        ' collections' Clone results instead of the same collection objects.
        Dim copy As NumberLineItem = MemberwiseClone()
        copy.UnitLines = CType(UnitLines.Clone, Components.XLineCollection)
        copy.UnitLabels = CType(UnitLabels.Clone, Components.XLabelCollection)
        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As Drawing.StringFormat, ByVal drawKey As Boolean)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' A format object is required because every unit label is drawn with it.
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim pen As Pen
        Dim halfLineWidth As Integer
        Dim sng_lineWidth As Single
        Dim sng_X1 As Single
        Dim sng_X2 As Single
        Dim sng_Y1 As Single
        Dim sng_Y2 As Single
        Dim lineCap As Drawing2D.CustomLineCap
        Dim arrowStart As Drawing2D.GraphicsPath

        sng_lineWidth = Me.LineWidth * zoom
        halfLineWidth = CInt(Me.LineWidth / 2)

        sng_X1 = Me.X1 * zoom - offsetLeft
        sng_X2 = Me.X2 * zoom - offsetLeft
        sng_Y1 = (Me.Y1 + halfLineWidth) * zoom - offsetTop
        sng_Y2 = (Me.Y2 + halfLineWidth) * zoom - offsetTop

        pen = New Pen(Me.LineColor, sng_lineWidth)
        ' The cap path holds two short strokes running from the line's end point back at an angle,
        ' forming an open arrowhead; the same cap object serves as both the start and end cap.
        arrowStart = New Drawing2D.GraphicsPath
        arrowStart.AddLine(0, 0, -3, -4)
        arrowStart.AddLine(0, 0, 3, -4)
        lineCap = New Drawing2D.CustomLineCap(Nothing, arrowStart)

        pen.CustomStartCap = lineCap
        pen.CustomEndCap = lineCap
        graphics.DrawLine(pen, sng_X1, sng_Y1, sng_X2, sng_Y2)

        For Each unitLine As Components.XLine In UnitLines
            unitLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        For Each unitLabel As Components.XLabel In UnitLabels
            unitLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
        Next
        ' The pen, path and cap are released only after the ticks and labels are drawn.
        pen.Dispose()
        arrowStart.Dispose()
        lineCap.Dispose()
    End Sub

    Public Overrides Function Edit() As Boolean
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Not used
        Return writer
    End Function

    ''' <summary>
    ''' Both set-location overrides leave the item where it is; its position comes from the left and
    ''' top arguments passed to Setup.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

    End Sub
#End Region

End Class
End Namespace
