' Models and paints a square coordinate plane with a point plotted on it, and holds one x/y answer
' value set that can be written to and read from XML. RectangularCoordinatesGrid keeps parallel
' collections of Column, Row and Cell helpers: Build creates them and picks the grid line for the
' point, Refresh sizes them and writes axis labels, SetLocationLeft and SetLocationTop place them,
' and Draw paints lines, labels and the point. These calls have to run in that order, because
' placement reads the sizes Refresh computed and Draw reads the positions placement stored. Column
' and Row each paint one grid line, with the fifth of each drawn as the black axis. Cell boxes
' hold label text. RectangularCoordinatesValueSet is independent: it formats a point as text and
' serialises its three values as attributes.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Coordinates
    Public Class RectangularCoordinatesGrid : Implements ICloneable

#Region " Private Member Variables "

        ''' <summary>
        ''' Size of one column and one row in unzoomed units, computed by Refresh as the grid size
        ''' divided by the column or row count and then reused by the placement methods.
        ''' </summary>
        Private _columnWidth, _rowHeight As Single
        Private _innerWidth, _innerHeight As Single
        Private _innerLeft, _innerTop As Single

        ''' <summary>
        ''' Cells are stored row-major, so the cell at row r and column c is at index r *
        ''' columnCount + c. For example, in a 10 by 10 grid, row 5 and column 2 is cell 52.
        ''' </summary>
        Private _columns As New TCollection(Of Column)
        Private _rows As New TCollection(Of Row)
        Private _cells As New TCollection(Of Cell)
        ''' <summary>
        ''' Holds the plotted point: its x/y values, the column and row indices of the grid lines it
        ''' sits on, and its pixel position copied from those lines.
        ''' </summary>
        Private _coordinates As New Coordinate

        ''' <summary>
        ''' Copied from Refresh and read by Draw to decide whether the point dot is painted.
        ''' </summary>
        Private _showCoordinates As Boolean

#End Region

        ''' <summary>
        ''' _visible is the backing field of the auto-implemented Visible property, so a new grid
        ''' starts visible.
        ''' </summary>
        Public Sub New()
            _visible = True
        End Sub

#Region " Public Methods "

        ''' <summary>
        ''' Discards any earlier layout and creates fresh helpers. Sizes and positions stay zero
        ''' until Refresh and the SetLocation methods run.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer, ByVal coordinateX As Integer, ByVal coordinateY As Integer)

            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            Dim cell As Cell
            Dim column As Column
            Dim i, j As Integer
            Dim row As Row
            Dim k As Integer

            For i = 0 To numberOfColumns - 1
                column = New Column()
                _columns.Add(column)
            Next

            For j = 0 To numberOfRows - 1
                row = New Row()
                _rows.Add(row)
            Next

            ' The row loop is outside the column loop, which fills _cells in the row-major order
            ' that the index arithmetic in Refresh and the placement methods depends on.
            For k = 0 To _rows.Count - 1
                For i = 0 To _columns.Count - 1
                    cell = New Cell()
                    cell.RowIndex = k
                    cell.ColumnIndex = i
                    _cells.Add(cell)
                Next
            Next

            ' Index 5 is the y-axis line, so x maps to column x + 5. For example, x = -4 gives
            ' column 1 and x = 3 gives column 8.
            _coordinates.CoordinateX = coordinateX
            _coordinates.Column = coordinateX + 5

            _coordinates.CoordinateY = coordinateY
            ' Rows count downward from the top while y grows upward, so the row is 5 - y: y = 4
            ' gives row 1 and y = -4 gives row 9. A y outside -4 to 4 matches no case and keeps
            ' the Row value left from before.
            Select Case coordinateY

                Case 4
                    _coordinates.Row = 1

                Case 3
                    _coordinates.Row = 2

                Case 2
                    _coordinates.Row = 3

                Case 1
                    _coordinates.Row = 4

                Case 0
                    _coordinates.Row = 5

                Case -1
                    _coordinates.Row = 6

                Case -2
                    _coordinates.Row = 7

                Case -3
                    _coordinates.Row = 8

                Case -4
                    _coordinates.Row = 9

            End Select

        End Sub

        ''' <summary>
        ''' Sizes every helper to a square of gridSize, hands the font and colours to each cell, and
        ''' rebuilds the axis labels. It must run after Build and before the placement methods,
        ''' which read _columnWidth and _rowHeight.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal showCoordinates As Boolean)

            Me.Height = gridSize
            Me.Width = gridSize
            _showCoordinates = showCoordinates
            ' The inner area equals the whole grid, so with gridSize 300 and ten columns each
            ' column is 30 units wide.
            _innerWidth = gridSize
            _innerHeight = gridSize

            Try
                _columnWidth = _innerWidth / _columns.Count
            Catch e As DivideByZeroException
            End Try

            Try
                _rowHeight = _innerHeight / _rows.Count
            Catch e As DivideByZeroException
            End Try

            For Each column As Column In _columns
                column.Height = _innerHeight
                column.RowHeight = _rowHeight
            Next

            For Each row As Row In _rows
                row.Width = _innerWidth
                row.ColumnWidth = _columnWidth
            Next

            ' Every cell's text is cleared first, so turning showAxes off on a later Refresh
            ' removes labels left by an earlier call.
            For Each cell As Cell In _cells
                cell.Width = _columnWidth
                cell.Height = _rowHeight
                cell.Refresh(font, color, keyColor)
                cell.Text = String.Empty
            Next

            ' X labels go in row 5 (the x axis), in columns 0 to count-2, and read -4, -3 and so
            ' on. Y labels go in column 4, just left of the y axis, and read 4 down to -4. The
            ' placement methods later shift each label cell half a step so it centres on the next
            ' grid line.
            If showAxes Then

                Dim i, j, k As Integer
                Dim cell As Cell

                k = -4

                For i = 0 To _columns.Count - 2

                    ' Index 4 would carry 0, which would fall on the axis crossing, so that label
                    ' is skipped. k still increments so the labels after it stay aligned.
                    If i <> 4 Then
                        cell = _cells(5 * _columns.Count + i)
                        cell.Text = k
                        cell.Alignment = StringAlignment.Center
                    End If

                    k += 1

                Next

                k = 4

                For j = 0 To _rows.Count - 2

                    If j <> 4 Then
                        ' The literal 10 is used as the row stride, so this addresses column 4 of
                        ' row j only when Build was given ten columns.
                        cell = _cells((j * 10) + 4)
                        cell.Text = k
                        cell.Alignment = StringAlignment.Far
                        cell.LineAlignment = StringAlignment.Center
                    End If

                    k -= 1

                Next

            End If

        End Sub

        ''' <summary>
        ''' Changes only the key colour on every cell, leaving the font, text colour and layout from
        ''' Refresh untouched.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)

            For Each cell As Cell In _cells
                cell.RefreshKeyColor(keyColor)
            Next

        End Sub

        ''' <summary>
        ''' Needs _columnWidth from Refresh. Columns step rightwards from left, while every row and
        ''' cell shares that start and cells take their own column's left. For example, left 50 and
        ''' width 30 put column 3 at 140.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)

            Me.Left = left
            _innerLeft = left

            Dim cell As Cell
            Dim leftIteration As Single = left
            Dim columnWidthIteration As Single = _columnWidth
            Dim i, j As Integer

            ' Every row starts at the same left edge; Row.Draw later insets the horizontal line by
            ' half a column at each end.
            For Each row As Row In _rows
                row.SetLocationLeft(leftIteration)
            Next

            For Each column As Column In _columns
                column.SetLocationLeft(leftIteration)
                leftIteration += columnWidthIteration
            Next

            ' Each cell takes the left edge of the column it was built in, through the ColumnIndex
            ' recorded by Build.
            For Each cell In _cells
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next

            For i = 0 To _columns.Count - 2

                If i = 4 Then Continue For

                cell = _cells(5 * _columns.Count + i)
                cell.AdjustLocationLeft(CInt(_columnWidth / 2))

            Next

            ' Y-label cells, which are right-aligned, move 3 units further left so their text
            ' clears the y-axis line drawn at column 5.
            For j = 0 To _rows.Count - 2

                If j = 4 Then Continue For

                cell = _cells((j * 10) + 4)
                cell.AdjustLocationLeft(-3)

            Next

            ' The point takes the left edge of its column line, so it sits exactly on a vertical
            ' grid line.
            _coordinates.Left = _columns(_coordinates.Column).Left

        End Sub

        ''' <summary>
        ''' Mirrors SetLocationLeft on the vertical axis. Rows step down from top by _rowHeight, all
        ''' columns share top, and each cell takes its row's top.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)

            Me.Top = top
            _innerTop = top

            Dim cell As Cell
            Dim topIteration As Single = top
            Dim rowHeightIteration As Single = _rowHeight
            Dim i, j As Integer

            For Each column As Column In _columns
                column.SetLocationTop(topIteration)
            Next

            For Each row As Row In _rows
                row.SetLocationTop(topIteration)
                topIteration += rowHeightIteration
            Next

            For Each cell In _cells
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next

            ' X labels drop 2 units so their text sits just below the x-axis line.
            For i = 0 To _columns.Count - 2

                If i = 4 Then Continue For

                cell = _cells(5 * _columns.Count + i)
                cell.AdjustLocationTop(2)

            Next

            ' Y labels move down half a row so that a label in row j centres vertically on row
            ' line j + 1, the line for its value. The same stride-10 indexing as in Refresh
            ' applies.
            For j = 0 To _rows.Count - 2

                If j = 4 Then Continue For

                cell = _cells((j * 10) + 4)
                cell.AdjustLocationTop(CInt(_rowHeight / 2))

            Next

            ' The point takes the top of its row line, which, together with the column left,
            ' places it on a grid intersection.
            _coordinates.Top = _rows(_coordinates.Row).Top

        End Sub

        ''' <summary>
        ''' Moves everything by the same delta, including the label offsets and the point, so
        ''' relative layout is kept without recomputing from the column and row sizes.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            Me.Left += leftAdjustment
            _innerLeft += leftAdjustment

            For Each row As Row In _rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each column As Column In _columns
                column.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

            _coordinates.Left += leftAdjustment

        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            Me.Top += topAdjustment
            _innerTop += topAdjustment

            For Each row As Row In _rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each column As Column In _columns
                column.AdjustLocationTop(topAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationTop(topAdjustment)
            Next

            _coordinates.Top += topAdjustment

        End Sub

        ''' <summary>
        ''' Only the text colour changes; cells still hold the font and key colour from the last
        ''' Refresh.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)

            For Each cell As Cell In _cells
                cell.Color = color
            Next

        End Sub

        ''' <summary>
        ''' Paints in layers: gray grid lines first, then the two black axes with arrows, then the
        ''' cell text, then the point dot, so later layers overlay the earlier ones. Every
        ''' coordinate is scaled by zoom and then shifted by the offsets.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

            Dim i, j As Integer

            For i = 0 To _columns.Count - 1
                Select Case i
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 6
                    Case 7
                    Case 8
                    Case 9
                    Case 10
                    Case Else
                        Continue For
                End Select
                _columns(i).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
            Next

            For j = 0 To _rows.Count - 1
                Select Case j
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 6
                    Case 7
                    Case 8
                    Case 9
                    Case 10
                    Case Else
                        Continue For
                End Select
                _rows(j).Draw(graphics, offsetLeft, offsetTop, zoom, Color.DarkGray, False)
            Next

            ' Index 5 is the axis on both directions, which matches the +5 column and 5 - y row
            ' mapping in Build; these indices must exist, so Build needs at least six columns and
            ' six rows.
            _columns(5).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)
            _rows(5).Draw(graphics, offsetLeft, offsetTop, zoom, Color.Black, True)

            ' The same StringFormat instance is passed to every cell, and each cell overwrites its
            ' alignments, so after Draw it holds the last cell's settings.
            For Each cell As Cell In _cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            If _showCoordinates Then
                DrawCoordinates(graphics, offsetLeft, offsetTop, zoom)
            End If

        End Sub

        ''' <summary>
        ''' Can be called directly, without the _showCoordinates check that Draw applies.
        ''' </summary>
        Public Sub DrawCoordinates(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If

            Dim brush As New SolidBrush(Color.Black)
            ' Subtracting 4 before scaling centres the 8-unit dot on the point. At zoom 2 the dot
            ' is 16 pixels wide and starts 8 pixels left of the scaled point.
            Dim ellipseLeft As Single = (_coordinates.Left - 4) * zoom - offsetLeft
            Dim ellipseWidth, ellipseHeight As Single
            Dim ellipseSize As New RectangleF()
            Dim ellipseTop As Single = (_coordinates.Top - 4) * zoom - offsetTop

            ellipseWidth = 8 * zoom
            ellipseHeight = 8 * zoom

            ellipseSize = New RectangleF(ellipseLeft, ellipseTop, ellipseWidth, ellipseHeight)
            graphics.FillEllipse(brush, ellipseSize)

            brush.Dispose()

        End Sub

#End Region

#Region " Nested Helper Classes "

        ''' <summary>
        ''' One vertical grid line. Left is its x position, and Top plus Height give its vertical
        ''' extent.
        ''' </summary>
        Private Class Column : Implements ICloneable

#Region " Private Member Variables "

            Private _height As Single
            Private _rowHeight As Single
            Private _left As Single
            Private _top As Single

#End Region

            Public Sub New()
            End Sub

#Region " Public Properties "

            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal Value As Single)
                    _height = Value
                End Set
            End Property

            Public WriteOnly Property RowHeight() As Single
                Set(ByVal Value As Single)
                    _rowHeight = Value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal Value As Single)
                    _left = Value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal Value As Single)
                    _top = Value
                End Set
            End Property

#End Region

#Region " Public Methods "

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Draws a vertical line at Left, shortened by half a row at each end so that it stops
            ''' at the centres of the first and last rows rather than at the grid border.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                Dim lineWidth As Single = 1 * zoom
                Dim margin As Single = _rowHeight / 2
                Dim pen As New Pen(color, lineWidth)
                Dim startX, startY, endX, endY As Single

                ' The two strokes from the origin form a V that becomes the arrowhead at both ends
                ' of the axis line.
                If drawArrows Then

                    Dim path As New GraphicsPath()
                    path.AddLine(0, 0, -4, -6)
                    path.AddLine(0, 0, 4, -6)

                    Dim arrow As New CustomLineCap(Nothing, path)
                    pen.CustomStartCap = arrow
                    pen.CustomEndCap = arrow
                    arrow.Dispose()
                    path.Dispose()

                End If

                ' Start and end x are the same, so the line is vertical. Positions are scaled by
                ' zoom and then shifted by the scroll offsets.
                startX = Me.Left * zoom - offsetLeft
                endX = Me.Left * zoom - offsetLeft
                startY = (Me.Top + margin) * zoom - offsetTop
                endY = (Me.Top + Me.Height - margin) * zoom - offsetTop

                graphics.DrawLine(pen, startX, startY, endX, endY)

                pen.Dispose()

            End Sub

#End Region

#Region "Implementation of ICloneable"

            Public Function Clone() As Object Implements ICloneable.Clone

                Return CType(MemberwiseClone(), Column)

            End Function

#End Region

        End Class

        ''' <summary>
        ''' One horizontal grid line. Top is its y position, and Left plus Width give its horizontal
        ''' extent.
        ''' </summary>
        Private Class Row : Implements ICloneable

#Region " Private Member Variables "

            Private _width As Single
            Private _columnWidth As Single
            Private _left As Single
            Private _top As Single

#End Region

            Public Sub New()
            End Sub

#Region " Public Properties "

            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal Value As Single)
                    _width = Value
                End Set
            End Property

            Public WriteOnly Property ColumnWidth() As Single
                Set(ByVal Value As Single)
                    _columnWidth = Value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal Value As Single)
                    _left = Value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal Value As Single)
                    _top = Value
                End Set
            End Property

#End Region

#Region " Public Methods "

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Mirrors Column.Draw across the axes: a horizontal line at Top, inset by half a
            ''' column at each end, with optional arrow caps.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal color As Color, ByVal drawArrows As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                Dim lineWidth As Single = 1 * zoom
                Dim margin As Single = _columnWidth / 2
                Dim pen As New Pen(color, lineWidth)
                Dim startX, startY, endX, endY As Single

                If drawArrows Then

                    Dim path As New GraphicsPath()
                    path.AddLine(0, 0, -4, -6)
                    path.AddLine(0, 0, 4, -6)

                    Dim arrow As New CustomLineCap(Nothing, path)
                    pen.CustomStartCap = arrow
                    pen.CustomEndCap = arrow
                    arrow.Dispose()
                    path.Dispose()

                End If

                ' Start and end y are the same, so the line is horizontal. For example, with Left
                ' 50, Width 300, a column width of 30 and zoom 1, it runs from x 65 to 335.
                startX = (Me.Left + margin) * zoom - offsetLeft
                endX = (Me.Left + Me.Width - margin) * zoom - offsetLeft
                startY = Me.Top * zoom - offsetTop
                endY = Me.Top * zoom - offsetTop

                graphics.DrawLine(pen, startX, startY, endX, endY)

                pen.Dispose()

            End Sub

#End Region

#Region " Implementation of ICloneable "

            Public Function Clone() As Object Implements ICloneable.Clone

                Return CType(MemberwiseClone(), Row)

            End Function

#End Region

        End Class

        ''' <summary>
        ''' A text box at one row/column position, used here for axis labels. ColumnIndex and
        ''' RowIndex link it back to the column and row whose edges it copies.
        ''' </summary>
        Private Class Cell : Implements ICloneable

#Region " Private Member Variables "

            Private _columnIndex As Integer
            Private _rowIndex As Integer
            Private _width, _height As Single
            Private _left, _top As Single

            Private _text As String = String.Empty
            Private _font As Font
            Private _color, _keyColor As Color
            Private _alignment, _lineAlignment As StringAlignment

            Private _answer As Boolean

#End Region

            Public Sub New()
            End Sub

#Region " Public Properties "

            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal Value As Integer)
                    _columnIndex = Value
                End Set
            End Property

            Public Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal Value As Integer)
                    _rowIndex = Value
                End Set
            End Property

            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal Value As Single)
                    _width = Value
                End Set
            End Property

            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal Value As Single)
                    _height = Value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal Value As Single)
                    _left = Value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal Value As Single)
                    _top = Value
                End Set
            End Property

            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal Value As String)
                    _text = Value
                End Set
            End Property

            Public Property Font() As Font
                Get
                    Return _font
                End Get
                Set(ByVal Value As Font)
                    _font = Value
                End Set
            End Property

            Public Property Color() As Color
                Get
                    Return _color
                End Get
                Set(ByVal Value As Color)
                    _color = Value
                End Set
            End Property

            Public Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal Value As Color)
                    _keyColor = Value
                End Set
            End Property

            Public Property Alignment() As StringAlignment
                Get
                    Return _alignment
                End Get
                Set(ByVal Value As StringAlignment)
                    _alignment = Value
                End Set
            End Property

            Public Property LineAlignment() As StringAlignment
                Get
                    Return _lineAlignment
                End Get
                Set(ByVal Value As StringAlignment)
                    _lineAlignment = Value
                End Set
            End Property

            Public ReadOnly Property Answer() As Boolean
                Get
                    Return _answer
                End Get
            End Property

#End Region

#Region " Public Methods "

            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Font and colours come from the grid's Refresh. Draw needs Font to be set, because it
            ''' builds a scaled copy from it.
            ''' </summary>
            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor
            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)
                Me.KeyColor = keyColor
            End Sub

            ''' <summary>
            ''' The scaled font and both brushes are created on every call and disposed before
            ''' return. Alignment is pushed into the caller's StringFormat before drawing.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If
                If stringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                Dim brush As New SolidBrush(Me.Color)
                Dim keyBrush As New SolidBrush(Me.KeyColor)
                ' The point size is multiplied by zoom so that text grows with the grid. For
                ' example, 10 pt at zoom 1.5 draws at 15 pt.
                Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
                Dim top, left, width, height As Single
                Dim cell As RectangleF
                left = Me.Left * zoom - offsetLeft
                top = Me.Top * zoom - offsetTop
                width = Me.Width * zoom
                height = Me.Height * zoom
                cell = New RectangleF(left, top, width, height)

                stringFormat.Alignment = Me.Alignment
                stringFormat.LineAlignment = Me.LineAlignment

                ' A cell flagged as an answer is painted in the key colour, and only when drawKey
                ' is set. All other cells use Color.
                If Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, font, keyBrush, cell, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, font, brush, cell, stringFormat)
                End If

                brush.Dispose()
                keyBrush.Dispose()
                font.Dispose()

            End Sub

#End Region

#Region " Implementation of ICloneable "

            Public Function Clone() As Object Implements ICloneable.Clone

                Return CType(MemberwiseClone(), Cell)

            End Function

#End Region

        End Class

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Outer bounds of the whole grid, in unzoomed units. Refresh sets Width and Height, and
        ''' the placement and adjust methods set Left and Top.
        ''' </summary>
        Public Property Visible() As Boolean

        Public Property Width() As Integer

        Public Property Height() As Integer

        Public Property Left() As Integer

        Public Property Top() As Integer

#End Region

#Region "Implementation of ICloneable"

        ''' <summary>
        ''' MemberwiseClone copies the scalar sizes and flags. The collections and the coordinate
        ''' are then replaced with the results of their own Clone methods instead of the references
        ''' the shallow copy carried over.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim grid As RectangularCoordinatesGrid = CType(MemberwiseClone(), RectangularCoordinatesGrid)
            grid._columns = CType(_columns.Clone(), TCollection(Of Column))
            grid._rows = CType(_rows.Clone(), TCollection(Of Row))
            grid._cells = CType(_cells.Clone(), TCollection(Of Cell))
            grid._coordinates = CType(_coordinates.Clone(), Coordinate)

            Return grid

        End Function

#End Region

    End Class

    ''' <summary>
    ''' One answer record: an integer point and its solution text, which can be round-tripped
    ''' through XML attributes.
    ''' </summary>
    Public Class RectangularCoordinatesValueSet : Implements ICloneable

#Region "Private Member Variables"

        Private _xCoordinate, _yCoordinate As Integer
        Private _solution As String = String.Empty

#End Region

#Region " Public Properties "

        Public Property XCoordinate() As Integer
            Get
                Return _xCoordinate
            End Get
            Set(ByVal Value As Integer)
                _xCoordinate = Value
            End Set
        End Property

        Public Property YCoordinate() As Integer
            Get
                Return _yCoordinate
            End Get
            Set(ByVal Value As Integer)
                _yCoordinate = Value
            End Set
        End Property

        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal Value As String)
                _solution = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Formats the point as "(x, y)", for example "(3, -2)", replacing any earlier text.
        ''' </summary>
        Public Sub CalculateSolution()

            _solution = "(" & _xCoordinate & ", " & _yCoordinate & ")"

        End Sub

        ''' <summary>
        ''' Writes a valueSet element whose attributes come in the fixed order xCoordinate,
        ''' yCoordinate, solution, which ReadXml relies on. A null writer writes nothing and is
        ''' returned as is.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

            If Not writer Is Nothing Then

                writer.WriteStartElement("valueSet")
                ' Numbers are written with the invariant culture so the file reads the same on any
                ' locale.
                writer.WriteAttributeString("xCoordinate", Me.XCoordinate.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("yCoordinate", Me.YCoordinate.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("solution", Me.Solution)
                writer.WriteEndElement()

            End If

            Return writer

        End Function

        ''' <summary>
        ''' Reads attributes by position, not by name, so the element must list x, y and solution in
        ''' that order. The iterator's current navigator is left on the last attribute read.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

            If Not iterator Is Nothing Then

                iterator.Current.MoveToFirstAttribute()
                Me.XCoordinate = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.YCoordinate = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Solution = iterator.Current.Value

            End If

        End Sub

#End Region

#Region "Implementation of ICloneable"

        Public Function Clone() As Object Implements ICloneable.Clone

            Dim [set] As RectangularCoordinatesValueSet = CType(MemberwiseClone(), RectangularCoordinatesValueSet)

            Return [set]

        End Function

#End Region

    End Class

End Namespace
