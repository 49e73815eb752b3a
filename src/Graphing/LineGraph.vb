' Lays out and paints a square grid graph with numbered or lettered axis labels, scaled and offset
' for drawing on a Graphics surface. LineGraph owns rows and columns of Cell objects plus four
' strips of label cells, one strip per side. Build creates the structure, Refresh sizes it from a
' font and the graph size and fills in the labels, SetLocationLeft and SetLocationTop place
' everything on the page, and Draw paints grid lines, cell text, labels and the border. Refresh
' must run before the SetLocation calls, because those read the band, row and column sizes it
' stores. The Adjust methods then shift existing positions by a delta.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math

Namespace Graphing

    ''' <summary>
    ''' All positions are held in unzoomed page units as Single. Zoom and scroll offsets are applied
    ''' only at draw time, as value * zoom - offset.
    ''' </summary>
    Public Class LineGraph
        Implements ICloneable

#Region "Class Level Declarations"
        ''' <summary>
        ''' Width of the left and right label bands. Refresh takes it from the measured width of one
        ''' label string, and it is also the horizontal shift from Left to the grid.
        ''' </summary>
        Private _coordinateWidth As Single
        ''' <summary>
        ''' Height of the top and bottom label bands: the measured label height plus 2, set in
        ''' Refresh.
        ''' </summary>
        Private _coordinateHeight As Single
        ''' <summary>
        ''' Width of one grid column, which is also the spacing of the top and bottom labels; it is
        ''' the inner width divided by the column count.
        ''' </summary>
        Private _columnWidth As Single
        Private _rowHeight As Single
        ''' <summary>
        ''' Size of the grid area inside the four label bands, equal to graphSize minus two bands in
        ''' each direction.
        ''' </summary>
        Private _innerWidth As Single
        Private _innerHeight As Single
        ''' <summary>
        ''' Page position of the grid area's top-left corner. SetLocationLeft and SetLocationTop set
        ''' it, the Adjust methods shift it, and DrawBorder uses it for the right and bottom edges.
        ''' </summary>
        Private _innerLeft As Single
        Private _innerTop As Single
        ''' <summary>
        ''' Rows and columns each hold references to the grid cells on their line. After Build,
        ''' _cells holds the same objects in row-major order, so a change made to a cell through one
        ''' list is seen through the other two.
        ''' </summary>
        Private _columns As New TCollection(Of Column)
        Private _rows As New TCollection(Of Row)
        Private _cells As New TCollection(Of Cell)
        ''' <summary>
        ''' Label strips. Left and right hold one cell per horizontal grid line, top and bottom one
        ''' cell per vertical grid line. Only their Cells lists are used; the strip objects
        ''' themselves are not positioned or drawn here.
        ''' </summary>
        Private _leftCoordinates As New Column
        Private _rightCoordinates As New Column
        Private _topCoordinates As New Row
        Private _bottomCoordinates As New Row
#End Region

#Region "Public Properties"
        Private _visible As Boolean = True
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Private _width As Integer
        ''' <summary>
        ''' Refresh sets both Width and Height to graphSize, so the graph, label bands included, is
        ''' square in page units.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        Private _left As Integer
        ''' <summary>
        ''' Outer left edge of the graph, including the left label band. SetLocationLeft sets it and
        ''' AdjustLocationLeft moves it.
        ''' </summary>
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Discards any previous structure and creates numberOfRows times numberOfColumns grid
        ''' cells. Each cell is tagged with its RowIndex and ColumnIndex and shared by its row, its
        ''' column and _cells. Each label strip gets one more cell than there are lines of cells,
        ''' one per grid line: 2 rows and 3 columns give 6 grid cells, 3 cells on the left and
        ''' right, and 4 on the top and bottom. The new cells have no font or size until Refresh
        ''' runs.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            ' All seven lists are emptied first, so calling Build again rebuilds from scratch
            ' instead of appending.
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()
            _leftCoordinates.Cells.Clear()
            _rightCoordinates.Cells.Clear()
            _topCoordinates.Cells.Clear()
            _bottomCoordinates.Cells.Clear()

            Dim cell As Cell
            Dim column As Column
            Dim i, j, k As Integer
            Dim currentRow As Row
            Dim m, n As Integer

            ' Columns and rows are created empty first so the nested loop below can attach each
            ' cell to both of them by index.
            For i = 0 To numberOfColumns - 1
                column = New Column
                _columns.Add(column)
            Next

            For i = 0 To numberOfRows - 1
                currentRow = New Row
                _rows.Add(currentRow)
            Next

            ' The row loop is the outer one, so the position of a cell in _cells equals row *
            ' columnCount + column.
            For m = 0 To _rows.Count - 1
                For j = 0 To _columns.Count - 1
                    cell = New Cell
                    cell.RowIndex = m
                    _rows(m).Cells.Add(cell)
                    cell.ColumnIndex = j
                    _columns(j).Cells.Add(cell)
                    _cells.Add(cell)
                Next
            Next

            ' The label loops below run 0 To k and 0 To n inclusive, giving Count + 1 cells. With
            ' zero rows, the left and right strips still get one cell each.
            k = _rows.Count
            n = _columns.Count

            For m = 0 To k
                ' The index stored on a label cell is not read when the cell is placed.
                ' SetLocationTop and SetLocationLeft position label cells by their order in the
                ' strip.
                cell = New Cell
                cell.RowIndex = m
                _leftCoordinates.Cells.Add(cell)
            Next

            For m = 0 To k
                cell = New Cell
                cell.RowIndex = m
                _rightCoordinates.Cells.Add(cell)
            Next

            For j = 0 To n
                cell = New Cell
                cell.ColumnIndex = j
                _bottomCoordinates.Cells.Add(cell)
            Next

            For j = 0 To n
                cell = New Cell
                cell.ColumnIndex = j
                _topCoordinates.Cells.Add(cell)
            Next
        End Sub

        ''' <summary>
        ''' Recomputes every size from the font, the graph size and the label ranges, pushes the
        ''' font and colours to every cell, then writes label text for each visible axis. Only sizes
        ''' are set here; positions come from a later SetLocationLeft and SetLocationTop, which read
        ''' the sizes stored now. The horizontal parameters drive the bottom and top labels (one per
        ''' column line), and the vertical ones drive the left and right labels (one per row line).
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer)
            ' The bands are sized first because the grid gets whatever space the bands leave.
            _coordinateWidth = CalculateYCoordinateWidth(verticalStartPoint, verticalIncrement, font)
            ' The extra 2 adds room beyond the measured text height.
            _coordinateHeight = CalculateXCoordinateHeight(horizontalStartPoint, horizontalIncrement, font) + 2
            Height = graphSize
            Width = graphSize
            ' Example: graphSize 400, a 20-unit label width and 10 columns leave an inner width of
            ' 360 and a column width of 36.
            _innerWidth = graphSize - (_coordinateWidth * 2)
            _innerHeight = graphSize - (_coordinateHeight * 2)

            Try
                _columnWidth = _innerWidth / _columns.Count
            Catch ex As DivideByZeroException
                'this error may be thrown on error, but we still continue
            End Try
            Try
                _rowHeight = _innerHeight / _rows.Count
            Catch ex As DivideByZeroException
                'this error may be thrown on error, but we still continue
            End Try

            Dim column As Column
            Dim row As Row
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            ' Each column line runs the full grid height, and each row line runs the full grid
            ' width.
            For Each column In _columns
                column.Height = _innerHeight
            Next

            For Each row In _rows
                row.Width = _innerWidth
            Next

            ' Each grid cell fills exactly one column by one row.
            For Each cell In _cells
                cell.Width = _columnWidth
                cell.Height = _rowHeight
                cell.Refresh(font, color, keyColor)
            Next

            ' Side label cells are one row high. Because SetLocationTop offsets them by half a
            ' row, they straddle a horizontal grid line, so their centred text sits on that line.
            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.Width = _coordinateWidth
                leftCoordinate.Height = _rowHeight
                leftCoordinate.Refresh(font, color, keyColor)
            Next

            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.Width = _coordinateWidth
                rightCoordinate.Height = _rowHeight
                rightCoordinate.Refresh(font, color, keyColor)
            Next

            ' Top and bottom label cells are one column wide and are centred on vertical grid
            ' lines in the same way.
            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.Width = _columnWidth
                topCoordinate.Height = _coordinateHeight
                topCoordinate.Refresh(font, color, keyColor)
            Next

            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.Width = _columnWidth
                bottomCoordinate.Height = _coordinateHeight
                bottomCoordinate.Refresh(font, color, keyColor)
            Next

            ' A hidden axis is skipped entirely, so its label cells keep whatever Text they
            ' already hold: empty after Build, or the text from an earlier Refresh.
            If verticalVisible Then
                ApplyYCoordinates(verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, mirrorCoordinates)
            End If
            If horizontalVisible Then
                ApplyXCoordinates(horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, mirrorCoordinates)
            End If
        End Sub

        ''' <summary>
        ''' Depends on the row count, so Build has to run before Refresh. The loop runs _rows.Count
        ''' + 1 times, so the value measured is startPoint + (rows + 1) * increment. Start 0,
        ''' increment 5 and 10 rows give 55, and the text width of "55" becomes the band width.
        ''' </summary>
        Private Function CalculateYCoordinateWidth(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
            Dim currentValue As Integer = startPoint
            Dim i As Integer

            For i = 0 To _rows.Count
                currentValue += increment
            Next

            Return Utilities.GetStringWidth(CStr(currentValue), font)
        End Function

        ''' <summary>
        ''' Uses the same end value as the vertical case, but over the columns. The text width is
        ''' measured first and passed to GetStringHeight as the layout width. The height returned is
        ''' the band height before Refresh adds 2.
        ''' </summary>
        Private Function CalculateXCoordinateHeight(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
            Dim currentValue As Integer = startPoint
            Dim width As Integer
            Dim i As Integer

            For i = 0 To _columns.Count
                currentValue += increment
            Next

            width = Utilities.GetStringWidth(CStr(currentValue), font)
            Return Utilities.GetStringHeight(CStr(currentValue), font, width)
        End Function

        ''' <summary>
        ''' Writes one label per horizontal grid line, centred both ways, counting from startPoint
        ''' by increment. The loop direction decides which end gets startPoint: strip index 0 is the
        ''' topmost line, so Ascending walks from the last index upward and puts startPoint at the
        ''' bottom. Example with 3 rows (4 cells), start 0, increment 1, Ascending: cells 3, 2, 1, 0
        ''' get 0, 1, 2, 3. When requested, the mirrored right strip repeats the same walk from
        ''' startPoint.
        ''' </summary>
        Private Sub ApplyYCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)
            Dim i As Integer
            Dim cell As Cell
            Dim horizontalAlignment As StringAlignment
            Dim verticalAlignment As StringAlignment
            Dim currentValue As Integer = startPoint
            Dim start As Integer
            Dim [step] As Integer
            Dim [end] As Integer

            horizontalAlignment = StringAlignment.Center
            verticalAlignment = StringAlignment.Center

            Select Case order
                Case GraphingOrderEnumeration.Ascending
                    ' Both loops use the left strip's count; Build gives the right strip the same
                    ' count.
                    start = _leftCoordinates.Cells.Count - 1
                    [end] = 0
                    [step] = -1
                Case GraphingOrderEnumeration.Descending
                    start = 0
                    [end] = _leftCoordinates.Cells.Count - 1
                    [step] = 1
            End Select
            For i = start To [end] Step [step]
                cell = _leftCoordinates.Cells(i)
                cell.Alignment = horizontalAlignment
                cell.LineAlignment = verticalAlignment
                ' A style other than Numbers or Letters leaves the cell's Text unchanged.
                Select Case style
                    Case GraphingCoordinateStyleEnumeration.Numbers
                        cell.Text = CStr(currentValue)
                    Case GraphingCoordinateStyleEnumeration.Letters
                        ' For Letters, a startPoint below 1 shifts every value by |startPoint| +
                        ' 1, so the first number passed to GetLetterForNumber is 1. StartPoint -2
                        ' with increment 1 passes 1, 2, 3 and so on, and startPoint 0 also passes
                        ' 1, 2, 3. A startPoint of 1 or more is passed unchanged.
                        If startPoint < 1 Then
                            cell.Text = Math.Utilities.GetLetterForNumber(currentValue + System.Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = Math.Utilities.GetLetterForNumber(currentValue)
                        End If
                End Select
                currentValue += increment
            Next

            ' The value is reset so that the mirrored labels match the left ones line for line.
            currentValue = startPoint
            If mirrorCoordinates Then
                For i = start To [end] Step [step]
                    cell = _rightCoordinates.Cells(i)
                    cell.Alignment = horizontalAlignment
                    cell.LineAlignment = verticalAlignment
                    Select Case style
                        Case GraphingCoordinateStyleEnumeration.Numbers
                            cell.Text = CStr(currentValue)
                        Case GraphingCoordinateStyleEnumeration.Letters
                            If startPoint < 1 Then
                                cell.Text = Math.Utilities.GetLetterForNumber(currentValue + System.Math.Abs(startPoint) + 1)
                            Else
                                cell.Text = Math.Utilities.GetLetterForNumber(currentValue)
                            End If
                    End Select
                    currentValue += increment
                Next
            End If
        End Sub

        ''' <summary>
        ''' Works like ApplyYCoordinates but for vertical grid lines. Strip index 0 is the leftmost
        ''' line, so here Ascending walks forward and puts startPoint at the left edge, while
        ''' Descending starts from the right edge. The bottom strip is filled on each call; the top
        ''' strip is filled only when mirrorCoordinates is set.
        ''' </summary>
        Private Sub ApplyXCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, ByVal order As GraphingOrderEnumeration, ByVal startPoint As Integer, ByVal increment As Integer, ByVal mirrorCoordinates As Boolean)
            Dim i As Integer
            Dim cell As Cell
            Dim horizontalAlignment As StringAlignment
            Dim verticalAlignment As StringAlignment
            Dim currentValue As Integer = startPoint
            Dim start As Integer
            Dim [step] As Integer
            Dim [end] As Integer

            horizontalAlignment = StringAlignment.Center
            verticalAlignment = StringAlignment.Center

            Select Case order
                Case GraphingOrderEnumeration.Ascending
                    start = 0
                    ' The ranges come from the bottom strip's count and are reused for the top
                    ' strip, which Build gives the same number of cells.
                    [end] = _bottomCoordinates.Cells.Count - 1
                    [step] = 1
                Case GraphingOrderEnumeration.Descending
                    start = _bottomCoordinates.Cells.Count - 1
                    [end] = 0
                    [step] = -1
            End Select
            For i = start To [end] Step [step]
                cell = _bottomCoordinates.Cells(i)
                cell.Alignment = horizontalAlignment
                cell.LineAlignment = verticalAlignment
                Select Case style
                    Case GraphingCoordinateStyleEnumeration.Numbers
                        cell.Text = CStr(currentValue)
                    Case GraphingCoordinateStyleEnumeration.Letters
                        If startPoint < 1 Then
                            cell.Text = Math.Utilities.GetLetterForNumber(currentValue + System.Math.Abs(startPoint) + 1)
                        Else
                            cell.Text = Math.Utilities.GetLetterForNumber(currentValue)
                        End If
                End Select
                currentValue += increment
            Next

            currentValue = startPoint
            If mirrorCoordinates Then
                For i = start To [end] Step [step]
                    cell = _topCoordinates.Cells(i)
                    cell.Alignment = horizontalAlignment
                    cell.LineAlignment = verticalAlignment
                    Select Case style
                        Case GraphingCoordinateStyleEnumeration.Numbers
                            cell.Text = CStr(currentValue)
                        Case GraphingCoordinateStyleEnumeration.Letters
                            If startPoint < 1 Then
                                cell.Text = Math.Utilities.GetLetterForNumber(currentValue + System.Math.Abs(startPoint) + 1)
                            Else
                                cell.Text = Math.Utilities.GetLetterForNumber(currentValue)
                            End If
                    End Select
                    currentValue += increment
                Next
            End If
        End Sub

        ''' <summary>
        ''' Only grid cells take the new key colour; label cells keep theirs. A key colour is drawn
        ''' only for cells whose Answer is set.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Dim cell As Cell

            For Each cell In _cells
                cell.RefreshKeyColor(keyColor)
            Next
        End Sub

        ''' <summary>
        ''' Places everything horizontally from the graph's outer left edge, using the sizes stored
        ''' by the last Refresh. Example: left 10, label width 20 and column width 36 put the grid
        ''' and the first column at 30, the following columns at 66, 102 and so on, and the first
        ''' top and bottom label cells at 12. Each label therefore spans 18 on either side of its
        ''' grid line. The right labels start at the grid's right edge.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)
            Me.Left = left

            _innerLeft = left + _coordinateWidth

            Dim currentLeft As Single = left + _coordinateWidth
            Dim offset As Single = _columnWidth
            Dim row As Row
            Dim column As Column
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            ' Every row line starts at the grid's left edge; only the columns step across.
            For Each row In _rows
                row.SetLocationLeft(currentLeft)
            Next

            For Each column In _columns
                column.SetLocationLeft(currentLeft)
                currentLeft += offset
            Next

            ' Each grid cell copies the left of its own column, so the columns must be placed
            ' first, as they are above.
            For Each cell In _cells
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next

            ' Left labels start at the outer left edge and fill the left band.
            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.SetLocationLeft(left)
            Next

            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.SetLocationLeft(left + _coordinateWidth + _innerWidth)
            Next

            ' Labels start half a column left of the grid so each one is centred on a vertical
            ' grid line, the last one on the grid's right edge.
            currentLeft = left + _coordinateWidth - (_columnWidth / 2)
            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.SetLocationLeft(currentLeft)
                currentLeft += offset
            Next

            currentLeft = left + _coordinateWidth - (_columnWidth / 2)
            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.SetLocationLeft(currentLeft)
                currentLeft += offset
            Next
        End Sub

        ''' <summary>
        ''' Does vertically what SetLocationLeft does horizontally. Rows step down by the row height
        ''' from the grid top, columns all start there, grid cells copy their row's top, and side
        ''' labels start half a row up so each one centres on a horizontal grid line. Top labels sit
        ''' at the outer top, and bottom labels sit just below the grid.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top

            _innerTop = top + _coordinateHeight

            Dim currentTop As Single = top + _coordinateHeight
            Dim offset As Single = _rowHeight
            Dim column As Column
            Dim row As Row
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            For Each column In _columns
                column.SetLocationTop(currentTop)
            Next

            For Each row In _rows
                row.SetLocationTop(currentTop)
                currentTop += offset
            Next

            For Each cell In _cells
                ' The rows are placed in the loop above, so each cell's row top is already current
                ' here.
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next

            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.SetLocationTop(top)
            Next

            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.SetLocationTop(top + _coordinateHeight + _innerHeight)
            Next

            currentTop = top + _coordinateHeight - (_rowHeight / 2)
            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.SetLocationTop(currentTop)
                currentTop += offset
            Next

            currentTop = top + _coordinateHeight - (_rowHeight / 2)
            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.SetLocationTop(currentTop)
                currentTop += offset
            Next
        End Sub

        ''' <summary>
        ''' Moves the whole graph by a delta without recomputing the layout, so sizes and spacing
        ''' stay as they were. All seven lists and the inner origin shift together; leaving any of
        ''' them out would misalign the grid, the labels or the border.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            _innerLeft += leftAdjustment

            Dim row As Row
            Dim column As Column
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            For Each row In _rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each column In _columns
                column.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell In _cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.AdjustLocationLeft(leftAdjustment)
            Next
            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.AdjustLocationLeft(leftAdjustment)
            Next
            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.AdjustLocationLeft(leftAdjustment)
            Next
            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft; every part must shift by the same amount.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            _innerTop += topAdjustment

            Dim row As Row
            Dim column As Column
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            For Each row In _rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each column In _columns
                column.AdjustLocationTop(topAdjustment)
            Next

            For Each cell In _cells
                cell.AdjustLocationTop(topAdjustment)
            Next

            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.AdjustLocationTop(topAdjustment)
            Next
            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.AdjustLocationTop(topAdjustment)
            Next
            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.AdjustLocationTop(topAdjustment)
            Next
            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Sets the text colour on grid and label cells alike, leaving key colours and fonts
        ''' unchanged.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            Dim cell As Cell
            Dim bottomCoordinate As Cell
            Dim topCoordinate As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell

            For Each cell In _cells
                cell.Color = color
            Next
            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.Color = color
            Next
            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.Color = color
            Next
            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.Color = color
            Next
            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.Color = color
            Next
        End Sub

        ''' <summary>
        ''' Paints in layers: column and row lines, then grid cell text, then the four label strips,
        ''' then the border last. Column and row lines sit on each column's left and each row's top,
        ''' so the grid's right and bottom edges come from DrawBorder. The same stringFormat is
        ''' handed to every cell, and each cell overwrites its alignment, so the caller's object
        ''' ends up holding the last cell's settings.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            Dim column As Column
            Dim row As Row
            Dim cell As Cell
            Dim leftCoordinate As Cell
            Dim rightCoordinate As Cell
            Dim topCoordinate As Cell
            Dim bottomCoordinate As Cell

            For Each column In _columns
                column.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each row In _rows
                row.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each cell In _cells
                cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            For Each leftCoordinate In _leftCoordinates.Cells
                leftCoordinate.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            For Each rightCoordinate In _rightCoordinates.Cells
                rightCoordinate.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            For Each topCoordinate In _topCoordinates.Cells
                topCoordinate.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            For Each bottomCoordinate In _bottomCoordinates.Cells
                bottomCoordinate.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Draws the grid's right and bottom edges with a black pen of width 1 scaled by zoom,
        ''' using the inner origin set by the SetLocation calls. Example: inner left 30, inner width
        ''' 360, zoom 2 and offsetLeft 100 put the right edge at x = (30 + 360) * 2 - 100 = 680.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            Dim pen As Pen
            Dim penWidth As Single

            penWidth = 1 * zoom
            pen = New Pen(Color.Black, penWidth)

            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single

            x1 = ((_innerLeft + _innerWidth)) * zoom - offsetLeft
            x2 = ((_innerLeft + _innerWidth)) * zoom - offsetLeft
            y1 = (_innerTop * zoom) - offsetTop
            y2 = (((_innerTop + _innerHeight)) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            x1 = _innerLeft * zoom - offsetLeft
            x2 = ((_innerLeft + _innerWidth)) * zoom - offsetLeft
            y1 = (((_innerTop + _innerHeight)) * zoom) - offsetTop
            y2 = (((_innerTop + _innerHeight)) * zoom) - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()
        End Sub

#End Region

#Region "Interface Implementations"
        ''' <summary>
        ''' MemberwiseClone copies references, so columns, rows and cells are replaced with copies.
        ''' Each list is copied separately, so a cell in the clone's _cells is not the same object
        ''' as the matching cell in its row or column. The four label strips are copied as well.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone already duplicates the sizes, positions and the Visible flag, which
            ' are value types; only the lists and strips need replacing.
            Dim ret As LineGraph
            Dim tColumns As TCollection(Of Column)
            Dim tRows As TCollection(Of Row)
            Dim tCells As TCollection(Of Cell)

            'make copy
            ret = CType(MemberwiseClone(), LineGraph)

            'clone children columns
            tColumns = New TCollection(Of Column)
            Dim column As Column
            For Each column In _columns
                tColumns.Add(CType(column.Clone(), Column))
            Next
            ret._columns = tColumns

            'clone children rows
            tRows = New TCollection(Of Row)
            Dim row As Row
            For Each row In _rows
                tRows.Add(CType(row.Clone(), Row))
            Next
            ret._rows = tRows

            'clone children cells
            tCells = New TCollection(Of Cell)
            Dim cell As Cell
            For Each cell In _cells
                tCells.Add(CType(cell.Clone(), Cell))
            Next
            ret._cells = tCells

            'clone label strips
            ret._leftCoordinates = CType(_leftCoordinates.Clone(), Column)
            ret._rightCoordinates = CType(_rightCoordinates.Clone(), Column)
            ret._topCoordinates = CType(_topCoordinates.Clone(), Row)
            ret._bottomCoordinates = CType(_bottomCoordinates.Clone(), Row)

            Return ret
        End Function
#End Region

#Region "Internal Classes"
        ''' <summary>
        ''' A vertical grid line: Draw paints a black line at Left, running down from Top by Height.
        ''' It also serves as a plain container for the left and right label strips, where only
        ''' Cells is used.
        ''' </summary>
        Private Class Column
            Implements ICloneable

#Region "Class Level Declarations"
            Private _height As Single
            Private _left As Single
            Private _top As Single
            Private _cells As New TCollection(Of Cell)
#End Region

#Region "Public Properties"
            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal value As Single)
                    _height = value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property

            ''' <summary>
            ''' The setter replaces the list reference; Clone uses it to attach the copied cells.
            ''' </summary>
            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property
#End Region

#Region "Public Methods"
            Public Sub SetLocationLeft(ByVal left As Single)
                Me.Left = left
            End Sub

            Public Sub SetLocationTop(ByVal top As Single)
                Me.Top = top
            End Sub

            ''' <summary>
            ''' The integer delta is added to a Single position, so fractional positions from the
            ''' layout are kept.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Me.Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Me.Top += topAdjustment
            End Sub

            ''' <summary>
            ''' The pen width scales with zoom so the line keeps its weight at any zoom; the pen is
            ''' disposed after drawing its single line.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim pen As Pen
                Dim penWidth As Single

                penWidth = 1 * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                x1 = (Left * zoom) - offsetLeft
                x2 = (Left * zoom) - offsetLeft
                y1 = (Top * zoom) - offsetTop
                y2 = ((Top + Height) * zoom) - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()
            End Sub
#End Region

#Region "Interface Implementations"
            ''' <summary>
            ''' Gives the copy its own cell objects; without replacing Cells, the copy would share
            ''' the original's list.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim ret As Column
                Dim tCells As TCollection(Of Cell)

                'make a copy
                ret = CType(MemberwiseClone(), Column)

                'clone children cells
                tCells = New TCollection(Of Cell)
                Dim cell As Cell
                For Each cell In Cells
                    tCells.Add(CType(cell.Clone(), Cell))
                Next
                ret.Cells = tCells

                'return clone
                Return ret
            End Function
#End Region
        End Class

        ''' <summary>
        ''' A horizontal grid line drawn from Left across Width at Top. It is also the container for
        ''' the top and bottom label strips.
        ''' </summary>
        Private Class Row
            Implements ICloneable

#Region "Class Level Declarations"
            Private _width As Single
            Private _left As Single
            Private _top As Single
            Private _cells As New TCollection(Of Cell)
#End Region

#Region "Public Properties"
            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal value As Single)
                    _width = value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property

            Public Property Cells() As TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As TCollection(Of Cell))
                    _cells = value
                End Set
            End Property
#End Region

#Region "Public Methods"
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

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                Dim pen As Pen
                Dim penWidth As Single

                penWidth = 1 * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single
                Dim x2 As Single
                Dim y1 As Single
                Dim y2 As Single

                x1 = (Left * zoom) - offsetLeft
                x2 = ((Left + Width) * zoom) - offsetLeft
                y1 = (Top * zoom) - offsetTop
                y2 = (Top * zoom) - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()
            End Sub
#End Region

#Region "Interface Implementations"
            ''' <summary>
            ''' As with Column, the copy gets a new list of copied cells instead of sharing the
            ''' original list.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim ret As Row
                Dim tCells As TCollection(Of Cell)

                'make a copy
                ret = CType(MemberwiseClone(), Row)

                'clone children cells
                tCells = New TCollection(Of Cell)
                Dim cell As Cell
                For Each cell In Cells
                    tCells.Add(CType(cell.Clone(), Cell))
                Next
                ret.Cells = tCells

                'return clone
                Return ret
            End Function
#End Region
        End Class

        ''' <summary>
        ''' One text box, serving as either a grid cell or an axis label, with its own size,
        ''' position, text, font, colours and alignment. Grid cells keep the default alignment,
        ''' while the label methods set label cells to centre both ways.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

#Region "Class Level Declarations"
            ''' <summary>
            ''' Grid position set by Build. SetLocationLeft and SetLocationTop use it to look up the
            ''' owning column and row.
            ''' </summary>
            Private _columnIndex As Integer
            Private _rowIndex As Integer
            Private _width As Single
            Private _height As Single
            Private _left As Single
            Private _top As Single
            Private _text As String = String.Empty
            ''' <summary>
            ''' Refresh must set this before Draw, because Draw reads its name, size and style.
            ''' </summary>
            Private _font As Font
            Private _color As Color
            Private _keyColor As Color
            Private _alignment As StringAlignment
            Private _lineAlignment As StringAlignment
            'The answer property is the one that generally does not draw, the one that really only has portential value as a data store object
            Private _answer As Boolean
#End Region

#Region "Public Properties"
            Public Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property

            Public Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property

            Public Property Width() As Single
                Get
                    Return _width
                End Get
                Set(ByVal value As Single)
                    _width = value
                End Set
            End Property

            Public Property Height() As Single
                Get
                    Return _height
                End Get
                Set(ByVal value As Single)
                    _height = value
                End Set
            End Property

            Public Property Left() As Single
                Get
                    Return _left
                End Get
                Set(ByVal value As Single)
                    _left = value
                End Set
            End Property

            Public Property Top() As Single
                Get
                    Return _top
                End Get
                Set(ByVal value As Single)
                    _top = value
                End Set
            End Property

            Public Property Text() As String
                Get
                    Return _text
                End Get
                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Public Property Font() As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property

            Public Property Color() As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As System.Drawing.Color)
                    _color = value
                End Set
            End Property

            Public Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As System.Drawing.Color)
                    _keyColor = value
                End Set
            End Property

            Public Property Alignment() As StringAlignment
                Get
                    Return _alignment
                End Get
                Set(ByVal value As StringAlignment)
                    _alignment = value
                End Set
            End Property

            Public Property LineAlignment() As StringAlignment
                Get
                    Return _lineAlignment
                End Get
                Set(ByVal value As StringAlignment)
                    _lineAlignment = value
                End Set
            End Property

            Public ReadOnly Property Answer() As Boolean
                Get
                    Return _answer
                End Get
            End Property
#End Region

#Region "Public Methods"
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
            ''' Assigns only the font and colours; the caller sets sizes separately.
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
            ''' Maps the cell's rectangle to the surface as value * zoom - offset and draws its text
            ''' in a font rebuilt at Font.Size * zoom; a 10-point font at zoom 1.5 becomes 15. A
            ''' cell whose Answer is set is drawn in KeyColor, and only when drawKey is True; every
            ''' other cell is drawn in Color. The brushes and the scaled font are created on each
            ''' call and disposed at the end.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                Dim brush As SolidBrush
                Dim keyBrush As SolidBrush
                Dim font As Font
                Dim rect As RectangleF
                Dim x As Single
                Dim y As Single
                Dim width As Single
                Dim height As Single

                brush = New SolidBrush(Me.Color)
                keyBrush = New SolidBrush(Me.KeyColor)
                font = New Font(Me.Font.Name, (Me.Font.Size * zoom), Me.Font.Style)

                x = Me.Left * zoom - offsetLeft
                y = Me.Top * zoom - offsetTop
                width = Me.Width * zoom
                height = Me.Height * zoom
                rect = New RectangleF(x, y, width, height)

                ' The shared StringFormat is overwritten with this cell's alignment before
                ' drawing.
                stringFormat.Alignment = Me.Alignment
                stringFormat.LineAlignment = Me.LineAlignment
                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, font, keyBrush, rect, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, font, brush, rect, stringFormat)
                End If

                brush.Dispose()
                keyBrush.Dispose()
                font.Dispose()
            End Sub
#End Region

#Region "Interface Implementations"
            ''' <summary>
            ''' Makes a shallow copy: value fields are duplicated, but Font is a reference, so the
            ''' copy shares the same Font object as the original.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim ret As Cell

                'make copy
                ret = CType(MemberwiseClone(), Cell)

                'return clone
                Return ret
            End Function
#End Region
        End Class
#End Region

    End Class

End Namespace
