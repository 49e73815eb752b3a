' Builds and draws a horizontal number line with an arrowhead at each end. A tall tick marks each
' whole unit, shorter ticks split each unit into equal fractions, and optional number labels sit
' under the unit ticks. Setup computes every tick and label from the item's Width and LineWidth, a
' top-left corner and a font, so those two properties must be set first, for example by the
' three-argument constructor. Positions are stored unzoomed: Draw applies zoom and scroll offsets,
' and the Adjust methods move the line and every tick and label together. The Set location
' overrides do nothing, so placement comes only from Setup and the Adjust methods.
Namespace Items
    Public Class FractionLineItem
        Inherits Item

#Region " State "

        ''' <summary>
        ''' These three collections are filled by Setup and start empty, so before Setup runs Draw
        ''' paints only the main line, at its default coordinates.
        ''' </summary>
        Private UnitLabels As New Components.XLabelCollection
        Private UnitLines As New Components.XLineCollection
        Private FractionLines As New Components.XLineCollection

        '/ from/to in unzoomed, unscrolled units
        Private _x1 As Single
        Private _x2 As Single
        Private _y1 As Single
        Private _y2 As Single

        Private _color As Color = Color.Black

        Private _lineWidth As Integer = 1

#End Region 'State

#Region " Public Properties "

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

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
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

#End Region

        Public Sub New()
            ItemType = Enums.ItemTypeEnumeration.NumberLine
        End Sub

        ''' <summary>
        ''' Height starts as the line thickness; Setup later replaces it with room for the labels.
        ''' </summary>
        Public Sub New(ByVal color As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            ItemType = Enums.ItemTypeEnumeration.NumberLine
            Me.Color = color
            Me.Width = width
            Me.LineWidth = lineWidth
            Height = lineWidth
        End Sub

        ''' <summary>
        ''' Worked example, taking the measured text width as 10: Width 400, left 0, units 4 and
        ''' fraction 2 give maxStringWidth 40, unitWidth (400 - 40) / 4 = 90 and tick spacing 45.
        ''' Unit ticks fall at 20, 110, 200, 290 and 380. Fraction ticks fall at 65, 110, 155, 200
        ''' and so on, so the last fraction tick of each unit lands on the next unit tick. The line
        ''' gets units + 1 unit ticks and units × fraction fraction ticks.
        ''' </summary>
        Public Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, ByVal startPoint As Integer, ByVal fraction As Integer, ByVal showUnitNumbers As Boolean, ByVal font As Font)

            Dim fractionLine As Components.XLine
            Dim fractionLineX As Single
            Dim fractionHeight As Integer = 6
            Dim unitX As Single
            Dim startPointNumber As Integer
            Dim unitText As String = String.Empty
            Dim unitWidth As Single
            Dim maxStringWidth As Integer
            Dim unitLabel As Components.XLabel
            Dim unitLine As Components.XLine
            Dim unitStart As Single
            Dim txt As String
            Dim buffer As Single
            Dim lineBuffer As Integer = 10
            Dim stringHeight As Integer
            Dim xmargin As Integer

            ' The labels are sized from the number startPoint + units × fraction, formatted with
            ' group separators and no decimals, even though the labels themselves count from
            ' startPoint upward by 1.
            txt = (startPoint + units * fraction).ToString("n0", Globalization.CultureInfo.CurrentCulture)

            'get maximum string length for expected text to display on the number line
            maxStringWidth = Utilities.GetStringWidth(txt, font) + 30

            'get maximum string height for expected text to display on the number line
            stringHeight = Utilities.GetSingleLineStringHeight(txt, font)

            ' Leaves 25 for the line and ticks plus one line of label text.
            Height = 25 + stringHeight

            Me.Left = left
            ' The main line is inset by 2 from each side of the item's box.
            X1 = Me.Left + 2
            X2 = Me.Left + Width - 2

            xmargin = 10

            Me.Top = top
            ' The main line is stored 20 below the top, less half the thickness by integer
            ' division; Draw adds LineWidth / 2.0 back, rounded to an Integer. With LineWidth 2 it
            ' is stored at top + 19 and drawn at top + 20, midway between the unit tick ends at
            ' top + 10 and top + 30.
            Y1 = Me.Top + xmargin + lineBuffer - LineWidth \ 2
            Y2 = Me.Top + xmargin + lineBuffer - LineWidth \ 2

            'start point on numberline
            unitStart = left + maxStringWidth / 2.0

            'unit width for each number displayed
            unitWidth = (Width - maxStringWidth) / units

            '/ divide unit by fraction to get spacing for when drawing the ticker on the number line
            buffer = unitWidth / fraction

            ' Clearing first means a repeated Setup call replaces the ticks rather than adding a
            ' second set.
            UnitLines.Clear()
            FractionLines.Clear()

            ' The loop runs units + 1 times, so both ends of the line get a unit tick.
            For unitLineNr As Integer = 0 To units
                '/ draw line representing 1 unit on the number line
                unitLine = New Components.XLine
                unitLine.X1 = unitStart
                unitLine.X2 = unitStart
                ' Fraction ticks for this unit start one spacing to the right of its unit tick,
                ' and the tick position then advances by a whole unit.
                fractionLineX = unitStart + buffer
                unitStart += unitWidth
                unitLine.Y1 = top + xmargin
                unitLine.Y2 = top + xmargin + lineBuffer * 2
                unitLine.Color = Color
                unitLine.Width = LineWidth

                '/ add individual unit line to collectionoflines
                UnitLines.Add(unitLine)

                '' SKIP DRAWING THE A FINAL LINE AND MARKER; ARROW ALREADY INDICATES THIS

                If unitLineNr < units Then
                    ' draw markers representing fraction that are part of the 1 unit above
                    For x As Integer = 0 To fraction - 1
                        ' Only units before the last one get fraction ticks, because the final
                        ' unit tick is at the arrow end.
                        fractionLine = New Components.XLine
                        fractionLine.X1 = fractionLineX
                        fractionLine.X2 = fractionLineX
                        fractionLineX += buffer
                        ' Fraction ticks run from top + 14 to top + 26, shorter than the unit
                        ' ticks and centred on the same line at top + 20.
                        fractionLine.Y1 = top + xmargin + 4
                        fractionLine.Y2 = top + xmargin + 4 + fractionHeight * 2
                        fractionLine.Color = Color
                        fractionLine.Width = LineWidth

                        FractionLines.Add(fractionLine)
                    Next
                End If

            Next

            ' Label placement restarts from the first unit position, so each label lines up with
            ' its unit tick.
            startPointNumber = startPoint
            unitText = String.Empty
            unitX = left + maxStringWidth / 2.0

            UnitLabels.Clear()

            If showUnitNumbers Then
                For unitNr As Integer = 0 To units

                    ' Each label shows one more than the previous one: startPoint 5 with units 3
                    ' gives 5, 6, 7 and 8.
                    unitText = startPointNumber.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    unitLabel = New Components.XLabel(unitText, font, Color)
                    unitLabel.Alignment = StringAlignment.Center
                    startPointNumber += 1
                    ' Subtracting half the label's width centres the label on its tick.
                    unitLabel.Left = unitX - unitLabel.Width / 2.0
                    ' Labels start at top + 30, the bottom end of the unit ticks.
                    unitLabel.Top = top + xmargin + lineBuffer * 2
                    unitX += unitWidth
                    unitLabel.Color = Color

                    UnitLabels.Add(unitLabel)
                Next
            End If

        End Sub

#Region " Overridden Methods "

        ''' <summary>
        ''' Every stored coordinate moves by the same amount: the line ends and Left directly, the
        ''' ticks through their own AdjustLocationLeft, and the labels by shifting Left.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            X1 += leftAdjustment
            X2 += leftAdjustment

            For Each unitLine As Components.XLine In UnitLines
                unitLine.AdjustLocationLeft(leftAdjustment)
            Next

            For Each fractionLine As Components.XLine In FractionLines
                fractionLine.AdjustLocationLeft(leftAdjustment)
            Next

            For Each unitLabel As Components.XLabel In UnitLabels
                unitLabel.Left += leftAdjustment
            Next

        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft: Top, both line ends and every tick and label
        ''' move by the same delta.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            Y1 += topAdjustment
            Y2 += topAdjustment

            For Each unitLine As Components.XLine In UnitLines
                unitLine.AdjustLocationTop(topAdjustment)
            Next

            For Each fractionLine As Components.XLine In FractionLines
                fractionLine.AdjustLocationTop(topAdjustment)
            Next

            For Each unitLabel As Components.XLabel In UnitLabels
                unitLabel.Top += topAdjustment
            Next

        End Sub

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy holding the same three collection objects as
        ''' the original, so each one is replaced by its Clone result.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As FractionLineItem = MemberwiseClone()

            copy.UnitLines = CType(UnitLines.Clone, Components.XLineCollection)
            copy.FractionLines = CType(FractionLines.Clone, Components.XLineCollection)
            copy.UnitLabels = CType(UnitLabels.Clone, Components.XLabelCollection)
            Return copy
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim zoomedWidth As Single
            Dim zoomedY1 As Single
            Dim zoomedY2 As Single
            Dim zoomedX1 As Single
            Dim zoomedX2 As Single
            Dim acPen As Pen
            Dim adjustedWidth As Integer

            ' Pen width scales with zoom, and the unzoomed coordinates become screen positions:
            ' with zoom 2, X1 50 and offsetLeft 30, the line starts at 70.
            zoomedWidth = LineWidth * zoom
            adjustedWidth = LineWidth / 2.0
            zoomedX1 = X1 * zoom - offsetLeft
            zoomedX2 = X2 * zoom - offsetLeft
            zoomedY1 = (Y1 + adjustedWidth) * zoom - offsetTop
            zoomedY2 = (Y2 + adjustedWidth) * zoom - offsetTop

            acPen = New Pen(Color, zoomedWidth)

            '/ draw arrow lines at the end of the line
            Dim triangle As New System.Drawing.Drawing2D.GraphicsPath
            Dim arrow As System.Drawing.Drawing2D.CustomLineCap

            '/ draw zoomed arrow
            triangle.AddLine(0, 0, -3, -4)
            triangle.AddLine(0, 0, 3, -4)
            arrow = New System.Drawing.Drawing2D.CustomLineCap(Nothing, triangle)
            acPen.CustomStartCap = arrow
            acPen.CustomEndCap = arrow
            '/ end draw arrow

            '/ draw main line
            graphics.DrawLine(acPen, zoomedX1, zoomedY1, zoomedX2, zoomedY2)

            '/ draw unit lines
            For Each unitLine As Components.XLine In UnitLines
                unitLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            '/ draw fraction lines
            For Each fractionLine As Components.XLine In FractionLines
                fractionLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            '/ draw unit labels
            For Each unitLabel As Components.XLabel In UnitLabels
                unitLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next

            ' The pen, path and cap are GDI+ objects, released here after the last drawing call
            ' that uses them.
            acPen.Dispose()
            triangle.Dispose()
            arrow.Dispose()

        End Sub

        ''' <summary>
        ''' Returns False without offering any editing.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Writes nothing and returns the writer as given.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

        ''' <summary>
        ''' Both Set overrides are empty, so code that places items through them leaves this line
        ''' where Setup or the Adjust methods put it.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
        End Sub

#End Region 'Overridden Methods

    End Class
End Namespace
