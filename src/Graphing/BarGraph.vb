' Lays out a square grid of text cells with a band of label cells on each of its four sides, then
' paints the grid lines, the texts and a right and bottom border with a zoom factor and scroll
' offset. The calls have an order: Build creates the rows, columns and cells, and Refresh measures
' the labels, sizes every cell and writes the labels. SetLocationLeft and SetLocationTop then
' place everything using the sizes Refresh stored, and Draw paints. Build puts each grid cell
' object into three lists: the flat _cells list, its row's list and its column's list. Refresh,
' the location methods and DrawBorder share the size and position fields, so changing the sizes
' means running Refresh and then both SetLocation methods again.
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Graphing
Public Class BarGraph
    Implements ICloneable

#Region " Declarations "

    ''' <summary>
    ''' Width of the left and right label bands. Refresh sets it from the measured width of one
    ''' label string, and the inner width and every x position depend on it.
    ''' </summary>
    Private _coordinateWidth As Single
    ''' <summary>
    ''' Height of the top and bottom label bands: the measured label height plus 2 pixels of
    ''' padding, set in Refresh.
    ''' </summary>
    Private _coordinateHeight As Single
    ''' <summary>
    ''' The inner width divided evenly by the column count. It is also the width of each top and
    ''' bottom band cell, so the labels line up with the columns.
    ''' </summary>
    Private _columnWidth As Single
    Private _rowHeight As Single
    ''' <summary>
    ''' graphSize minus both label bands, for example 200 - 2 * 20 = 160 when the band is 20 wide.
    ''' </summary>
    Private _innerWidth As Single
    Private _innerHeight As Single
    ''' <summary>
    ''' Left and top of the inner area. Only the SetLocation and AdjustLocation methods set them,
    ''' and DrawBorder reads them, so they stay zero until SetLocationLeft and SetLocationTop have
    ''' run.
    ''' </summary>
    Private _innerLeft As Single
    Private _innerTop As Single
    Private _columns As New TCollection(Of Column)
    Private _rows As New TCollection(Of Row)
    ''' <summary>
    ''' Flat, row-major list of every grid cell. It holds the same objects as the row and column
    ''' lists, so any loop can reach all cells without nesting.
    ''' </summary>
    Private _cells As New TCollection(Of Cell)
    ''' <summary>
    ''' The left and right bands are Column objects used only to hold cells, one per row. Draw
    ''' paints their cells but never their lines.
    ''' </summary>
    Private _leftCoordinates As New Column
    Private _rightCoordinates As New Column
    ''' <summary>
    ''' The top and bottom bands are Row objects holding one cell per column, drawn only as text.
    ''' </summary>
    Private _topCoordinates As New Row
    Private _bottomCoordinates As New Row

#End Region

#Region " Construct "

    Public Sub New()
    End Sub

#End Region

#Region " Accessors "

    Public Property Visible As Boolean = True

    ''' <summary>
    ''' Refresh sets Width and Height to the same graphSize, so the graph is always square after a
    ''' refresh.
    ''' </summary>
    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

#End Region

#Region " Methods "

    ''' <summary>
    ''' Rebuilds the whole structure for the given counts. Sizes, positions, fonts and label texts
    ''' from earlier calls are lost, so Refresh and both SetLocation methods must run again before
    ''' Draw.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
        ' All seven lists are cleared first, so calling Build again replaces the grid rather than
        ' adding to it.
        _columns.Clear()
        _rows.Clear()
        _cells.Clear()
        _leftCoordinates.Cells.Clear()
        _rightCoordinates.Cells.Clear()
        _topCoordinates.Cells.Clear()
        _bottomCoordinates.Cells.Clear()

        'build columns
        Dim c As Cell
        Dim column As Column
        ' A count of zero or less skips the loop and leaves that dimension empty. No cells are
        ' created then, because the cell loops below run over the resulting counts.
        For i As Integer = 0 To numberOfColumns - 1
            column = New Column
            _columns.Add(column)
        Next
        Dim row As Row
        For i As Integer = 0 To numberOfRows - 1
            row = New Row
            _rows.Add(row)
        Next

        'build cells
        For ir As Integer = 0 To _rows.Count - 1
            For ic As Integer = 0 To _columns.Count - 1
                c = New Cell
                c.RowIndex = ir
                ' One Cell object is added to both its row and its column. A change made through
                ' either list is therefore seen through the other and through _cells.
                _rows(ir).Cells.Add(c)
                c.ColumnIndex = ic
                _columns(ic).Cells.Add(c)
                'this is an optimization
                _cells.Add(c)
            Next
        Next

        'build coordinates
        Dim lastRowIndex As Integer = _rows.Count - 1
        Dim LastColumnIndex As Integer = _columns.Count - 1
        ' Band cells are new objects, separate from the grid cells. The left and right cells carry
        ' only a RowIndex and keep ColumnIndex at 0.
        For i As Integer = 0 To lastRowIndex
            c = New Cell
            c.RowIndex = i
            _leftCoordinates.Cells.Add(c)
        Next
        For i As Integer = 0 To lastRowIndex
            c = New Cell
            c.RowIndex = i
            _rightCoordinates.Cells.Add(c)
        Next
        ' Top and bottom band cells carry only a ColumnIndex, which matches the column they will
        ' label.
        For i As Integer = 0 To LastColumnIndex
            c = New Cell
            c.ColumnIndex = i
            _bottomCoordinates.Cells.Add(c)
        Next
        For i As Integer = 0 To LastColumnIndex
            c = New Cell
            c.ColumnIndex = i
            _topCoordinates.Cells.Add(c)
        Next
    End Sub

    ''' <summary>
    ''' Computes every size from the label measurements and graphSize, then hands the font and
    ''' colors to each cell and writes the labels. It must follow Build, because it sizes the cells
    ''' that exist at that point. It must come before SetLocationLeft and SetLocationTop, because
    ''' they read the widths and heights stored here. Cell.Draw needs the font stored here.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, _
                       ByVal mirrorCoordinates As Boolean, ByVal graphSize As Integer, _
                       ByVal horizontalVisible As Boolean, ByVal horizontalStyle As GraphingCoordinateStyleEnumeration, ByVal horizontalOrder As GraphingOrderEnumeration, _
                       ByVal horizontalStartPoint As Integer, ByVal horizontalIncrement As Integer, _
                       ByVal verticalVisible As Boolean, ByVal verticalStyle As GraphingCoordinateStyleEnumeration, ByVal verticalOrder As GraphingOrderEnumeration, _
                       ByVal verticalStartPoint As Integer, ByVal verticalIncrement As Integer)
        _coordinateWidth = Me.CalculateYCoordinateWidth(verticalStartPoint, verticalIncrement, font)
        ' The 2 added here leaves a small gap between the label text and the grid.
        _coordinateHeight = Me.CalculateXCoordinateHeight(horizontalStartPoint, horizontalIncrement, font) + 2
        Me.Height = graphSize
        Me.Width = graphSize
        ' Both inner sizes subtract the band from both sides, because a mirrored band on the
        ' opposite side takes the same room whether or not it shows text.
        _innerWidth = graphSize - _coordinateWidth * 2
        _innerHeight = graphSize - _coordinateHeight * 2
        Try
            ' The / operator divides as floating point, so widths may be fractional: for example,
            ' an inner width of 160 over 3 columns gives about 53.33.
            _columnWidth = _innerWidth / _columns.Count
        Catch e As System.DivideByZeroException
        End Try
        Try
            _rowHeight = _innerHeight / _rows.Count
        Catch e As System.DivideByZeroException
        End Try

        For Each column As Column In _columns
            column.Height = _innerHeight
        Next
        For Each row As Row In _rows
            row.Width = _innerWidth
        Next
        ' Grid cells take the column width and row height, so each cell fills exactly one slot of
        ' the grid.
        For Each cell As Cell In _cells
            cell.Width = _columnWidth
            cell.Height = _rowHeight
            cell.Refresh(font, color, keyColor)
        Next
        ' Left and right band cells share the row height, so each label sits level with its row.
        For Each cell As Cell In _leftCoordinates.Cells
            cell.Width = _coordinateWidth
            cell.Height = _rowHeight
            cell.Refresh(font, color, keyColor)
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            cell.Width = _coordinateWidth
            cell.Height = _rowHeight
            cell.Refresh(font, color, keyColor)
        Next
        ' Top and bottom band cells share the column width, so each label sits under or over its
        ' column.
        For Each cell As Cell In _topCoordinates.Cells
            cell.Width = _columnWidth
            cell.Height = _coordinateHeight
            cell.Refresh(font, color, keyColor)
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.Width = _columnWidth
            cell.Height = _coordinateHeight
            cell.Refresh(font, color, keyColor)
        Next

        ' Labels are written only for a visible axis. Otherwise the band cells keep their earlier
        ' text, which is empty right after Build.
        If verticalVisible Then
            Me.ApplyYCoordinates(verticalStyle, verticalOrder, verticalStartPoint, verticalIncrement, mirrorCoordinates)
        End If
        If horizontalVisible Then
            Me.ApplyXCoordinates(horizontalStyle, horizontalOrder, horizontalStartPoint, horizontalIncrement, mirrorCoordinates)
        End If
    End Sub

    ''' <summary>
    ''' Measures a single number to size the side bands. The loop runs from 0 to the row count
    ''' inclusive, so it adds the increment count + 1 times. With start 0, increment 5 and 4 rows,
    ''' value becomes 25 and the width of "25" in the given font is returned.
    ''' </summary>
    Private Function CalculateYCoordinateWidth(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
        Dim value As Integer = startPoint
        For y As Integer = 0 To _rows.Count
            value += increment
        Next
        Return Utilities.GetStringWidth(CStr(value), font)
    End Function

    ''' <summary>
    ''' Works like the width measurement but over the columns: it builds one number, measures its
    ''' width, then measures its height with that width as the layout limit.
    ''' </summary>
    Private Function CalculateXCoordinateHeight(ByVal startPoint As Integer, ByVal increment As Integer, ByVal font As Font) As Integer
        Dim value As Integer = startPoint
        For x As Integer = 0 To _columns.Count
            value += increment
        Next
        Dim width As Integer = Utilities.GetStringWidth(CStr(value), font)
        Return Utilities.GetStringHeight(CStr(value), font, width)
    End Function

    ''' <summary>
    ''' Writes the left band labels and, if mirrored, the same sequence into the right band. The
    ''' value starts at startPoint and grows by the increment at each cell.
    ''' </summary>
    Private Sub ApplyYCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, _
                                 ByVal order As GraphingOrderEnumeration, _
                                 ByVal startPoint As Integer, ByVal increment As Integer, _
                                 ByVal mirrorCoordinates As Boolean)
        Dim value As Integer = startPoint
        Dim halignment As System.Drawing.StringAlignment = StringAlignment.Center
        Dim valignment As System.Drawing.StringAlignment = StringAlignment.Center
        Dim start As Integer
        Dim [stop] As Integer
        Dim [step] As Integer
        ' Ascending walks the band from its last index down to 0. Because SetLocationTop places
        ' later rows lower, the bottom row gets startPoint and the values rise upward. For
        ' example, 3 rows with start 0 and increment 10 give cell 2 "0", cell 1 "10" and cell 0
        ' "20".
        Select Case order
            Case GraphingOrderEnumeration.Ascending
                ' On an empty band, start is -1, stop is 0 and step is -1, so the loop does not
                ' run. The Descending case gives start 0, stop -1 and step 1, which also does not
                ' run.
                start = _leftCoordinates.Cells.Count - 1
                [stop] = 0
                [step] = -1
            Case GraphingOrderEnumeration.Descending
                start = 0
                [stop] = _leftCoordinates.Cells.Count - 1
                [step] = 1
        End Select
        Dim cell As Cell
        For i As Integer = start To [stop] Step [step]
            cell = _leftCoordinates.Cells(i)
            cell.Alignment = halignment
            cell.LineAlignment = valignment
            ' A style other than Numbers or Letters leaves the cell text unchanged.
            Select Case style
                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = CStr(value)
                Case GraphingCoordinateStyleEnumeration.Letters
                    ' For a start below 1, the values are shifted so the first label passes 1 to
                    ' GetLetterForNumber. With start -2 and increment 1, the values -2, -1 and 0
                    ' become 1, 2 and 3. With start 0, the shift is +1.
                    If startPoint < 1 Then
                        cell.Text = Math.Utilities.GetLetterForNumber(value + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = Math.Utilities.GetLetterForNumber(value)
                    End If
            End Select
            value += increment
        Next

        ' The value is reset before the mirror check, so the right band repeats exactly the left
        ' band's sequence in the same order.
        value = startPoint
        ' Without mirroring, the right band's text is not touched, although Draw still paints
        ' those cells.
        If mirrorCoordinates = False Then Exit Sub
        For i As Integer = start To [stop] Step [step]
            cell = _rightCoordinates.Cells(i)
            cell.Alignment = halignment
            cell.LineAlignment = valignment
            Select Case style
                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = CStr(value)
                Case GraphingCoordinateStyleEnumeration.Letters
                    If startPoint < 1 Then
                        cell.Text = Math.Utilities.GetLetterForNumber(value + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = Math.Utilities.GetLetterForNumber(value)
                    End If
            End Select
            value += increment
        Next
    End Sub

    ''' <summary>
    ''' Writes the bottom band labels and, if mirrored, the top band. The walk runs opposite to the
    ''' vertical one, because columns already grow left to right with their index.
    ''' </summary>
    Private Sub ApplyXCoordinates(ByVal style As GraphingCoordinateStyleEnumeration, _
                                 ByVal order As GraphingOrderEnumeration, _
                                 ByVal startPoint As Integer, ByVal increment As Integer, _
                                 ByVal mirrorCoordinates As Boolean)
        Dim value As Integer = startPoint
        Dim halignment As System.Drawing.StringAlignment = StringAlignment.Center
        Dim valignment As System.Drawing.StringAlignment = StringAlignment.Center
        Dim start As Integer
        Dim [stop] As Integer
        Dim [step] As Integer
        ' Ascending goes from index 0 upward, so the leftmost column gets startPoint. Descending
        ' with 3 columns, start 10 and increment 10 gives cell 2 "10", cell 1 "20" and cell 0
        ' "30".
        Select Case order
            Case GraphingOrderEnumeration.Ascending
                start = 0
                [stop] = _bottomCoordinates.Cells.Count - 1
                [step] = 1
            Case GraphingOrderEnumeration.Descending
                start = _bottomCoordinates.Cells.Count - 1
                [stop] = 0
                [step] = -1
        End Select
        Dim cell As Cell
        For i As Integer = start To [stop] Step [step]
            cell = _bottomCoordinates.Cells(i)
            cell.Alignment = halignment
            cell.LineAlignment = valignment
            Select Case style
                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = CStr(value)
                Case GraphingCoordinateStyleEnumeration.Letters
                    If startPoint < 1 Then
                        cell.Text = Math.Utilities.GetLetterForNumber(value + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = Math.Utilities.GetLetterForNumber(value)
                    End If
            End Select
            value += increment
        Next

        value = startPoint
        If mirrorCoordinates = False Then Exit Sub
        ' The top band reuses the same start, stop and step, so its labels match the bottom band
        ' column for column.
        For i As Integer = start To [stop] Step [step]
            cell = _topCoordinates.Cells(i)
            cell.Alignment = halignment
            cell.LineAlignment = valignment
            Select Case style
                Case GraphingCoordinateStyleEnumeration.Numbers
                    cell.Text = CStr(value)
                Case GraphingCoordinateStyleEnumeration.Letters
                    If startPoint < 1 Then
                        cell.Text = Math.Utilities.GetLetterForNumber(value + System.Math.Abs(startPoint) + 1)
                    Else
                        cell.Text = Math.Utilities.GetLetterForNumber(value)
                    End If
            End Select
            value += increment
        Next
    End Sub

    ''' <summary>
    ''' Changes the key color of the grid cells only. Band cells keep the key color that Refresh
    ''' gave them.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each cell As Cell In _cells
            cell.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' Places everything horizontally from the graph's left edge. It needs the widths from Refresh,
    ''' so call it after Refresh, and again after any later Refresh.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        _innerLeft = left + _coordinateWidth
        Dim location As Single = left + _coordinateWidth
        ' Every row begins at the inner left edge, because a row's line spans the full inner
        ' width.
        For Each row As Row In _rows
            row.SetLocationLeft(location)
        Next
        ' Columns step across by the column width. For example, with left 10, a band width of 20
        ' and a column width of 30, three columns land at 30, 60 and 90.
        For Each column As Column In _columns
            column.SetLocationLeft(location)
            location += _columnWidth
        Next
        ' This loop must follow the column loop, because each cell copies the Left of the column
        ' at its ColumnIndex.
        For Each cell As Cell In _cells
            cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
        Next
        For Each cell As Cell In _leftCoordinates.Cells
            cell.SetLocationLeft(left)
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            ' The right band starts just past the inner area: left + band width + inner width.
            cell.SetLocationLeft(left + _coordinateWidth + _innerWidth)
        Next
        ' Top and bottom band cells step exactly like the columns, so each label stays over or
        ' under its column.
        location = left + _coordinateWidth
        For Each cell As Cell In _topCoordinates.Cells
            cell.SetLocationLeft(location)
            location += _columnWidth
        Next
        location = left + _coordinateWidth
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.SetLocationLeft(location)
            location += _columnWidth
        Next
    End Sub

    ''' <summary>
    ''' Places everything vertically from the graph's top edge. It mirrors SetLocationLeft, with
    ''' rows stepping down by the row height and needing the heights from Refresh.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        _innerTop = top + _coordinateHeight
        Dim location As Single = top + _coordinateHeight
        ' Every column starts at the inner top, and its line runs down the full inner height.
        For Each column As Column In _columns
            column.SetLocationTop(location)
        Next
        For Each row As Row In _rows
            row.SetLocationTop(location)
            location += _rowHeight
        Next
        For Each cell As Cell In _cells
            ' Rows are positioned first, because each cell copies the Top of the row at its
            ' RowIndex.
            cell.SetLocationTop(_rows(cell.RowIndex).Top)
        Next
        For Each cell As Cell In _topCoordinates.Cells
            cell.SetLocationTop(top)
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            ' The bottom band sits just below the inner area: top + band height + inner height.
            cell.SetLocationTop(top + _coordinateHeight + _innerHeight)
        Next
        location = top + _coordinateHeight
        For Each cell As Cell In _leftCoordinates.Cells
            cell.SetLocationTop(location)
            location += _rowHeight
        Next
        location = top + _coordinateHeight
        For Each cell As Cell In _rightCoordinates.Cells
            cell.SetLocationTop(location)
            location += _rowHeight
        Next
    End Sub

    ''' <summary>
    ''' Moves the whole graph sideways by a delta without recomputing any size. It shifts the
    ''' positions already set, so SetLocationLeft must have run at least once. Fractional positions
    ''' stay fractional, because the whole-number delta is added to Single fields.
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
        For Each cell As Cell In _leftCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In _topCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.AdjustLocationLeft(leftAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Moves the whole graph vertically in the same way, keeping every relative position and the
    ''' border fields in step.
    ''' </summary>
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
        For Each cell As Cell In _leftCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In _topCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.AdjustLocationTop(topAdjustment)
        Next
    End Sub

    ''' <summary>
    ''' Changes only the text color, for the grid cells and all four bands. The font and the key
    ''' color stay as they are.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
        For Each cell As Cell In _cells
            cell.Color = color
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.Color = color
        Next
        For Each cell As Cell In _topCoordinates.Cells
            cell.Color = color
        Next
        For Each cell As Cell In _leftCoordinates.Cells
            cell.Color = color
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            cell.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Paints in layers: column and row lines first, then the grid texts, then the band texts, and
    ''' the border last so it lies on top. Every cell needs a font from Refresh. Each cell writes
    ''' its alignment into the shared stringFormat before drawing.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        For Each column As Column In _columns
            column.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each row As Row In _rows
            row.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each cell As Cell In _cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        For Each cell As Cell In _leftCoordinates.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        For Each cell As Cell In _rightCoordinates.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        For Each cell As Cell In _topCoordinates.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        For Each cell As Cell In _bottomCoordinates.Cells
            cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        Next
        ' Column lines mark only each column's left edge and row lines only each row's top edge,
        ' so the border adds the right and bottom edges that close the grid.
        Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    ''' <summary>
    ''' Maps layout units to the screen as value * zoom - offset. For example, an inner left of 30
    ''' and an inner width of 150 at zoom 2 with offsetLeft 10 put the right edge at x = 350.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim pen As Pen

        ' The pen width scales with the zoom, so lines keep their weight relative to the grid.
        Dim penWidth As Single = 1 * zoom

        pen = New Pen(Color.Black, penWidth)
        ' Both x values are equal, so this is a vertical line down the right edge of the inner
        ' area.
        Dim x1 As Single = (_innerLeft + _innerWidth) * zoom - offsetLeft
        Dim x2 As Single = (_innerLeft + _innerWidth) * zoom - offsetLeft
        Dim y1 As Single = (_innerTop) * zoom - offsetTop
        Dim y2 As Single = ((_innerTop) + _innerHeight) * zoom - offsetTop

        graphics.DrawLine(pen, x1, y1, x2, y2)
        ' Both y values are equal, so this is a horizontal line along the bottom edge of the inner
        ' area.
        x1 = (_innerLeft) * zoom - offsetLeft
        x2 = ((_innerLeft) + _innerWidth) * zoom - offsetLeft
        y1 = ((_innerTop) + _innerHeight) * zoom - offsetTop
        y2 = ((_innerTop) + _innerHeight) * zoom - offsetTop
        graphics.DrawLine(pen, x1, y1, x2, y2)
        pen.Dispose()
    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' Sizes, positions and the public properties are plain values copied by MemberwiseClone. Each
    ''' row and column clones its own cell list apart from _cells, so in the copy a grid cell in
    ''' _cells is not the same object as the one in its row's or column's list.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone shares every reference field. Columns, rows, grid cells and the four
        ' label bands are copied below.
        Dim copy As BarGraph = DirectCast(MyBase.MemberwiseClone, BarGraph)
        Dim columns As New TCollection(Of Column)
        For Each column As Column In _columns
            columns.Add(DirectCast(column.Clone, Column))
        Next
        copy._columns = columns

        Dim rows As New TCollection(Of Row)
        For Each row As Row In _rows
            rows.Add(DirectCast(row.Clone, Row))
        Next
        copy._rows = rows

        Dim cells As New TCollection(Of Cell)
        For Each cell As Cell In _cells
            cells.Add(DirectCast(cell.Clone, Cell))
        Next
        copy._cells = cells

        ' The band clones go through Column.Clone and Row.Clone, which also copy the band cells.
        copy._leftCoordinates = DirectCast(_leftCoordinates.Clone, Column)
        copy._rightCoordinates = DirectCast(_rightCoordinates.Clone, Column)
        copy._topCoordinates = DirectCast(_topCoordinates.Clone, Row)
        copy._bottomCoordinates = DirectCast(_bottomCoordinates.Clone, Row)

        Return copy
    End Function

    ''' <summary>
    ''' Holds one vertical grid line's position and length plus a list of cells. BarGraph also uses
    ''' it as a plain cell holder for the left and right label bands.
    ''' </summary>
    Private Class Column
        Implements ICloneable

        Private _height As Single
        Private _left As Single
        Private _top As Single
        Private _cells As New TCollection(Of Cell)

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

        Public Property Cells() As TCollection(Of Cell)
            Get
                Return _cells
            End Get
            Set(ByVal value As TCollection(Of Cell))
                _cells = value
            End Set
        End Property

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
        ''' Draws a single vertical line at Left from Top to Top + Height, scaled by the zoom and
        ''' shifted by the offsets.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            Dim pen As Pen

            Dim penWidth As Single = 1 * zoom

            pen = New Pen(Color.Black, penWidth)
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = Left * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)
            pen.Dispose()
        End Sub

        ''' <summary>
        ''' Position fields come across through MemberwiseClone. The cell list is replaced with
        ''' clones, so the copy does not share Cell objects with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As Column = DirectCast(MyBase.MemberwiseClone, Column)
            Dim cells As New TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                cells.Add(DirectCast(cell.Clone, Cell))
            Next
            copy.Cells = cells
            Return copy
        End Function

    End Class

    ''' <summary>
    ''' Holds one horizontal grid line's position and length plus a list of cells. It is also used
    ''' as the holder for the top and bottom label bands.
    ''' </summary>
    Private Class Row
        Implements ICloneable

        Private _width As Single
        Private _left As Single
        Private _top As Single
        Private _cells As New TCollection(Of Cell)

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
        ''' Draws a single horizontal line at Top from Left to Left + Width, scaled and offset like
        ''' the column lines.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            Dim pen As Pen
            Dim penWidth As Single = 1 * zoom

            pen = New Pen(Color.Black, penWidth)
            Dim x1 As Single = Left * zoom - offsetLeft
            Dim x2 As Single = (Left + Width) * zoom - offsetLeft
            Dim y1 As Single = Top * zoom - offsetTop
            Dim y2 As Single = Top * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)
            pen.Dispose()
        End Sub

        ''' <summary>
        ''' Copies the position fields and replaces the cell list with cloned cells, as Column.Clone
        ''' does.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As Row = DirectCast(MyBase.MemberwiseClone, Row)
            Dim cells As New TCollection(Of Cell)
            For Each cell As Cell In Me.Cells
                cells.Add(DirectCast(cell.Clone, Cell))
            Next
            copy.Cells = cells
            Return copy
        End Function

    End Class

    ''' <summary>
    ''' One text box in the grid or a band. BarGraph gives it its size, position, font and colors,
    ''' and it paints its text centered as its alignment says.
    ''' </summary>
    Private Class Cell
        Implements ICloneable

        ''' <summary>
        ''' Set in Build. The SetLocation methods use them to look up the column or row whose
        ''' position this cell copies.
        ''' </summary>
        Private _columnIndex As Integer
        Private _rowIndex As Integer
        Private _width As Single
        Private _height As Single
        Private _left As Single
        Private _top As Single
        Private _text As String = String.Empty
        ''' <summary>
        ''' Set by Refresh. Draw reads its name, size and style, so it must be set before drawing.
        ''' </summary>
        Private _font As Font
        Private _color As Color
        Private _keyColor As Color
        Private _alignment As StringAlignment
        Private _lineAlignment As StringAlignment
        ''' <summary>
        ''' Backs Answer, which Draw uses to choose between drawing the text in the key color only
        ''' when the key is requested and always drawing it in the normal color.
        ''' </summary>
        Private _answer As Boolean

        Public Property ColumnIndex As Integer
            Get
                Return _columnIndex
            End Get
            Set(value As Integer)
                _columnIndex = value
            End Set
        End Property

        Public Property RowIndex As Integer
            Get
                Return _rowIndex
            End Get
            Set(value As Integer)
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
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property KeyColor() As Color
            Get
                Return _keyColor
            End Get
            Set(ByVal value As Color)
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
        ''' Stores the font and both colors that Draw later uses. BarGraph.Refresh calls it for
        ''' every cell.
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
        ''' Scales the stored layout by zoom and subtracts the offsets to get the text bounds. It
        ''' builds brushes and a zoomed font for each call and disposes of them afterward. An Answer
        ''' cell is drawn only when drawKey is true, and then in KeyColor. Every other cell is drawn
        ''' in Color.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
            Dim brush As SolidBrush = New SolidBrush(Me.Color)
            Dim keyBrush As SolidBrush = New SolidBrush(Me.KeyColor)
            ' A new Font is made at the zoomed size: for example, 10 points at zoom 1.5 becomes 15
            ' points.
            Dim font As Font = New Font(Me.Font.Name, _
                 Me.Font.Size * zoom, Me.Font.Style)
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            Dim width As Single = Me.Width * zoom
            Dim height As Single = Me.Height * zoom
            Dim bounds As RectangleF = New RectangleF(x, y, width, height)
            ' Each cell sets both alignments before drawing, so the shared StringFormat never
            ' carries the previous cell's settings into this one.
            stringFormat.Alignment = Me.Alignment
            stringFormat.LineAlignment = Me.LineAlignment
            If Me.Answer = True Then
                If drawKey Then
                    graphics.DrawString(Me.Text, font, keyBrush, bounds, stringFormat)
                End If
            Else
                graphics.DrawString(Me.Text, font, brush, bounds, stringFormat)
            End If
            brush.Dispose()
            keyBrush.Dispose()
            font.Dispose()
        End Sub

        ''' <summary>
        ''' A shallow copy: value fields and the text are copied, and the Font reference is shared
        ''' with the original cell.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MyBase.MemberwiseClone, Cell)
        End Function

    End Class

#End Region

End Class
End Namespace
