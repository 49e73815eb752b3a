' Builds a square grid of column lines, row lines and text cells, labels one row and one column as
' the axes of an XY graph, and paints it all onto a Graphics at a given zoom and scroll offset.
' Build creates the Column, Row and Cell objects, and each new cell is placed in its row, its
' column and the graph's flat cell list. Refresh then fixes the size, the cell width and height,
' the fonts and the axis labels. SetLocationLeft and SetLocationTop place every part using the
' widths from Refresh, so they must run after it. Draw reads only the stored positions, so the
' calls go Build, Refresh, placement, then Draw.
Option Strict On
Option Explicit On 

Imports System.Drawing.Drawing2D

Namespace Graphing
  Public Class XYGraph
    Implements ICloneable

#Region " Fields "

    ''' <summary>
    ''' Width of one column and height of one row in model units. Refresh sets them, and placement
    ''' and DrawXY read them; both stay zero until Refresh has run with at least one column or row.
    ''' </summary>
    Private _columnWidth As Single
    Private _rowHeight As Single

    ''' <summary>
    ''' The inner area matches the graph's own size and position but is kept as Single. DrawBorder
    ''' and DrawXY read only these, so they must follow every move or resize.
    ''' </summary>
    Private _innerWidth As Single
    Private _innerHeight As Single
    Private _innerLeft As Single
    Private _innerTop As Single

#End Region

#Region " Inner Classes "

    ''' <summary>
    ''' One vertical grid line. It keeps its own position and height and holds the cells of its
    ''' column.
    ''' </summary>
    Private Class Column
      Implements ICloneable

#Region " Fields "

      Private _height As Single
      Private _left As Single
      Private _top As Single

      ''' <summary>
      ''' After Build these are the same Cell objects as in the graph's flat list and the matching
      ''' row, so a change made through one collection shows in the others.
      ''' </summary>
      Private _cells As New MyCollections.TCollection(Of Cell)

#End Region

#Region " Properties "

      Public Property Height() As Single
        Get
          Return Me._height
        End Get
        Set(ByVal value As Single)
          Me._height = value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return Me._left
        End Get
        Set(ByVal value As Single)
          Me._left = value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return Me._top
        End Get
        Set(ByVal value As Single)
          Me._top = value
        End Set
      End Property

      Public Property Cells() As MyCollections.TCollection(Of Cell)
        Get
          Return Me._cells
        End Get
        Set(ByVal value As MyCollections.TCollection(Of Cell))
          Me._cells = value
        End Set
      End Property

#End Region

#Region " Methods "

      Public Sub SetLocationLeft(ByVal left As Single)
        Me.Left = left
      End Sub

      Public Sub SetLocationTop(ByVal top As Single)
        Me.Top = top
      End Sub

      ''' <summary>
      ''' The Integer shift is widened and added to the Single position, so repeated shifts keep the
      ''' layout relative to the graph.
      ''' </summary>
      Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
      End Sub

      Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
      End Sub

      ''' <summary>
      ''' Draws only the column's left edge, from Top down to Top + Height. The grid's right edge
      ''' comes from XYGraph.DrawBorder.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '-incorrect argument value-
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        ' The line width scales with zoom, so it stays one model unit thick: zoom 2 gives a
        ' 2-pixel pen.
        Dim innerBorderWeight As Single = 1.0F * zoom
        Dim borderPen As New Pen(Color.Black, innerBorderWeight)

        ' Model to screen is value * zoom - offset. With Left 50, zoom 2 and offsetLeft 30, the
        ' line is drawn at x 70.
        Dim x1 As Single = Me.Left * zoom - offsetLeft
        Dim x2 As Single = Me.Left * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = (Me.Top + Me.Height) * zoom - offsetTop

        graphics.DrawLine(borderPen, x1, y1, x2, y2)

        borderPen.Dispose()
      End Sub

      ' Shallow clone... reference copy for all fields except the collections
      Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the position values, then each cell is cloned into a new
        ' collection so the copy does not share Cell objects with this column.
        Dim columnClone As Column = CType(Me.MemberwiseClone(), Column)

        ' Replace column collections with new column collections
        Dim cellsClone As New MyCollections.TCollection(Of Cell)
        For Each cell As Cell In Me.Cells
          cellsClone.Add(CType(cell.Clone(), Cell))
        Next
        columnClone.Cells = cellsClone

        Return columnClone
      End Function

#End Region

    End Class

    ''' <summary>
    ''' One horizontal grid line. It keeps its own position and width and holds the cells of its
    ''' row.
    ''' </summary>
    Private Class Row
      Implements ICloneable

#Region " Fields "

      Private _width As Single
      Private _left As Single
      Private _top As Single

      Private _cells As New MyCollections.TCollection(Of Cell)

#End Region

#Region " Properties "

      Public Property Width() As Single
        Get
          Return Me._width
        End Get
        Set(ByVal value As Single)
          Me._width = value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return Me._left
        End Get
        Set(ByVal value As Single)
          Me._left = value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return Me._top
        End Get
        Set(ByVal value As Single)
          Me._top = value
        End Set
      End Property

      Public Property Cells() As MyCollections.TCollection(Of Cell)
        Get
          Return Me._cells
        End Get
        Set(ByVal value As MyCollections.TCollection(Of Cell))
          Me._cells = value
        End Set
      End Property

#End Region

#Region " Methods "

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
      ''' Draws only the row's top edge, from Left to Left + Width. The grid's bottom edge comes
      ''' from XYGraph.DrawBorder.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        '-incorrect argument value-
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim innerBorderWeight As Single = 1.0F * zoom
        Dim borderPen As New Pen(Color.Black, innerBorderWeight)

        Dim x1 As Single = Me.Left * zoom - offsetLeft
        ' With Left 50, Width 200, zoom 1 and offset 0, the line runs from x 50 to x 250.
        Dim x2 As Single = (Me.Left + Me.Width) * zoom - offsetLeft
        Dim y1 As Single = Me.Top * zoom - offsetTop
        Dim y2 As Single = Me.Top * zoom - offsetTop

        graphics.DrawLine(borderPen, x1, y1, x2, y2)

        borderPen.Dispose()
      End Sub

      ' Shallow clone... reference copy for all fields except the collections
      Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim rowClone As Row = CType(Me.MemberwiseClone(), Row)

        ' Replace row collections with new row collections
        Dim cellsClone As New MyCollections.TCollection(Of Cell)
        For Each cell As Cell In Me.Cells
          cellsClone.Add(CType(cell.Clone(), Cell))
        Next
        rowClone.Cells = cellsClone

        Return rowClone
      End Function

#End Region

    End Class

    ''' <summary>
    ''' One text box in the grid, holding its grid indices, its bounds and how its label is painted.
    ''' </summary>
    Private Class Cell
      Implements ICloneable

#Region " Fields "

      ''' <summary>
      ''' Build sets these indices. SetLocationLeft and SetLocationTop use them to look up the
      ''' cell's column and row, so they must stay inside those collections.
      ''' </summary>
      Private _columnIndex As Integer
      Private _rowIndex As Integer
      Private _width As Single
      Private _height As Single
      Private _left As Single
      Private _top As Single
      Private _text As String = String.Empty
      Private _font As Font
      Private _color As Color
      Private _keyColor As Color
      Private _alignment As StringAlignment
      Private _lineAlignment As StringAlignment

      ''' <summary>
      ''' Chooses in Draw whether the text uses the key color and is shown only on request, or
      ''' always uses the normal color.
      ''' </summary>
      Private _answer As Boolean

#End Region

#Region " Properties "

      Public Property ColumnIndex() As Integer
        Get
          Return Me._columnIndex
        End Get
        Set(ByVal value As Integer)
          Me._columnIndex = value
        End Set
      End Property

      Public Property RowIndex() As Integer
        Get
          Return Me._rowIndex
        End Get
        Set(ByVal value As Integer)
          Me._rowIndex = value
        End Set
      End Property

      Public Property Width() As Single
        Get
          Return Me._width
        End Get
        Set(ByVal value As Single)
          Me._width = value
        End Set
      End Property

      Public Property Height() As Single
        Get
          Return Me._height
        End Get
        Set(ByVal value As Single)
          Me._height = value
        End Set
      End Property

      Public Property Left() As Single
        Get
          Return Me._left
        End Get
        Set(ByVal value As Single)
          Me._left = value
        End Set
      End Property

      Public Property Top() As Single
        Get
          Return Me._top
        End Get
        Set(ByVal value As Single)
          Me._top = value
        End Set
      End Property

      Public Property Text() As String
        Get
          Return Me._text
        End Get
        Set(ByVal value As String)
          Me._text = value
        End Set
      End Property

      Public Property Font() As Font
        Get
          Return Me._font
        End Get
        Set(ByVal value As Font)
          Me._font = value
        End Set
      End Property

      Public Property Color() As Color
        Get
          Return Me._color
        End Get
        Set(ByVal value As Color)
          Me._color = value
        End Set
      End Property

      Public Property KeyColor() As Color
        Get
          Return Me._keyColor
        End Get
        Set(ByVal value As Color)
          Me._keyColor = value
        End Set
      End Property

      Public Property Alignment() As StringAlignment
        Get
          Return Me._alignment
        End Get
        Set(ByVal value As StringAlignment)
          Me._alignment = value
        End Set
      End Property

      Public Property LineAlignment() As StringAlignment
        Get
          Return Me._lineAlignment
        End Get
        Set(ByVal value As StringAlignment)
          Me._lineAlignment = value
        End Set
      End Property

      Public ReadOnly Property Answer() As Boolean
        Get
          Return Me._answer
        End Get
      End Property

#End Region

#Region " Methods "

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
      ''' Sets all three drawing attributes at once. Draw reads Font.Name, so this has to run before
      ''' the first Draw.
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
      ''' Paints the cell's text clipped to its scaled rectangle. The brushes and the scaled font
      ''' are created for each call and disposed before it returns.
      ''' </summary>
      Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
        '-incorrect argument value-
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        '-incorrect argument value-
        If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim textBrush As New SolidBrush(Me.Color)
        Dim keyBrush As New SolidBrush(Me.KeyColor)
        ' The font is rebuilt at the zoomed size: a 10-point font at zoom 1.5 is drawn at 15.
        Dim drawFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

        ' The 2-unit shift left is not scaled by zoom, so right-aligned labels sit the same screen
        ' distance from the grid line at any zoom.
        Dim x As Single = Me.Left * zoom - offsetLeft - 2
        Dim y As Single = Me.Top * zoom - offsetTop
        Dim cellWidth As Single = Me.Width * zoom
        Dim cellHeight As Single = Me.Height * zoom
        Dim currentLocation As New RectangleF(x, y, cellWidth, cellHeight)

        ' The caller's StringFormat is changed in place, so after a full graph draw it holds the
        ' last cell's alignment.
        stringFormat.Alignment = Me.Alignment
        stringFormat.LineAlignment = Me.LineAlignment

        ' Answer cells are drawn in the key color only when drawKey is set and are otherwise left
        ' blank. All other cells always draw in the text color.
        If Me.Answer Then
          If drawKey Then
            graphics.DrawString(Me.Text, drawFont, keyBrush, currentLocation, stringFormat)
          End If
        Else
          graphics.DrawString(Me.Text, drawFont, textBrush, currentLocation, stringFormat)
        End If

        textBrush.Dispose()
        keyBrush.Dispose()
        drawFont.Dispose()
      End Sub

      ' Shallow clone... reference copy for all fields
      Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is copied, so the clone and the source point to the same Font object.
        Return CType(Me.MemberwiseClone(), Cell)
      End Function

#End Region

    End Class

#End Region

#Region " Fields "

    ''' <summary>
    ''' The three collections share Cell objects after Build: each cell appears once in _cells and
    ''' once in both its row and its column.
    ''' </summary>
    Private _columns As New MyCollections.TCollection(Of Column)
    Private _rows As New MyCollections.TCollection(Of Row)
    Private _cells As New MyCollections.TCollection(Of Cell)

    ''' <summary>
    ''' Draw does not read this flag, so hiding the graph is up to the caller.
    ''' </summary>
    Private _visible As Boolean = True

    ''' <summary>
    ''' Outer size and position in whole model units. The inner fields mirror them as Single for the
    ''' drawing math.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer

#End Region

#Region " Properties "

    Public Property Visible() As Boolean
      Get
        Return Me._visible
      End Get
      Set(ByVal value As Boolean)
        Me._visible = value
      End Set
    End Property

    Public Property Width() As Integer
      Get
        Return Me._width
      End Get
      Set(ByVal value As Integer)
        Me._width = value
      End Set
    End Property

    Public Property Height() As Integer
      Get
        Return Me._height
      End Get
      Set(ByVal value As Integer)
        Me._height = value
      End Set
    End Property

    Public Property Left() As Integer
      Get
        Return Me._left
      End Get
      Set(ByVal value As Integer)
        Me._left = value
      End Set
    End Property

    Public Property Top() As Integer
      Get
        Return Me._top
      End Get
      Set(ByVal value As Integer)
        Me._top = value
      End Set
    End Property

#End Region

#Region " Create & Cleanup "

    Public Sub New()

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Clears any earlier grid and creates the given number of columns and rows, then one cell for
    ''' each pair. Zero or a negative count makes no items of that kind and so no cells.
    ''' </summary>
    Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
      Me._columns.Clear()
      Me._rows.Clear()
      Me._cells.Clear()

      ' Create the columns
      For i As Integer = 0 To numberOfColumns - 1
        Dim column As New Column
        Me._columns.Add(column)
      Next

      ' Create the rows
      For i As Integer = 0 To numberOfRows - 1
        Dim row As New Row
        Me._rows.Add(row)
      Next

      ' Cells are added row by row, so row r, column c sits at index r * columns + c in _cells.
      ' ApplyYCoordinates and ApplyXCoordinates depend on this order.
      For r As Integer = 0 To Me._rows.Count - 1
        For c As Integer = 0 To Me._columns.Count - 1
          Dim cell As New Cell
          cell.RowIndex = r
          Me._rows(r).Cells.Add(cell)
          cell.ColumnIndex = c
          Me._columns(c).Cells.Add(cell)
          Me._cells.Add(cell)
        Next
      Next
    End Sub

    ''' <summary>
    ''' The graph is always square: graphSize sets both sides. Each cell's size comes from dividing
    ''' that square evenly among the columns and rows.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal graphSize As Integer, ByVal horizontalVisible As Boolean, ByVal horizontalIncrement As Integer, ByVal verticalVisible As Boolean, ByVal verticalIncrement As Integer)
      Me.Height = graphSize
      Me.Width = graphSize

      ' Only the size is set here. The inner left and top change only through the placement
      ' methods.
      Me._innerWidth = graphSize
      Me._innerHeight = graphSize

      ' Adjust the column widths
      Try
        ' With graphSize 200 and 10 columns, each column is 20 wide. With no columns the width
        ' from an earlier call is kept.
        If Me._columns.Count > 0 Then Me._columnWidth = Me._innerWidth / Me._columns.Count
      Catch ex As DivideByZeroException
      End Try

      ' Adjust the row lengths
      Try
        If Me._rows.Count > 0 Then Me._rowHeight = Me._innerHeight / Me._rows.Count
      Catch ex As DivideByZeroException
      End Try

      ' Change every column's height
      For Each column As Column In Me._columns
        ' Every column line spans the full height and every row line the full width, so the lines
        ' meet at the border.
        column.Height = Me._innerHeight
      Next

      ' Change every row's width
      For Each row As Row In Me._rows
        row.Width = Me._innerWidth
      Next

      ' Each cell takes its size from the column and row values just computed, and gets the shared
      ' font and colors.
      For Each cell As Cell In Me._cells
        cell.Width = Me._columnWidth
        cell.Height = Me._rowHeight
        cell.Refresh(font, color, keyColor)
      Next

      ' Labels are only written here, never cleared, so turning a flag off leaves earlier labels
      ' until Build makes fresh cells. When both are on, the X labels are written last and
      ' overwrite the shared origin cell with the same 0.
      If verticalVisible Then
        ApplyYCoordinates(verticalIncrement)
      End If

      If horizontalVisible Then
        ApplyXCoordinates(horizontalIncrement)
      End If

    End Sub

    ''' <summary>
    ''' Writes the y-axis numbers top to bottom in the column left of the axis. Each label is
    ''' right-aligned and top-aligned, so it sits against the axis at its row's top edge.
    ''' </summary>
    Private Sub ApplyYCoordinates(ByVal increment As Integer)
      Dim cellAlignment As StringAlignment = StringAlignment.Far
      Dim lineAlignment As StringAlignment = StringAlignment.Near
      Dim cellIndex As Integer
      ' With 10 rows and increment 1 the labels run 5, 4, ... -4. Row 5 gets 0, and its top edge
      ' is where DrawXY puts the x axis.
      Dim number As Integer = (Me._rows.Count \ 2) * increment

      ' With fewer than two columns there is no column left of the axis, so no labels are set.
      If Me._columns.Count < 2 Then Return

      For r As Integer = 0 To Me._rows.Count - 1
        ' Cells are stored row by row in Build, so row r, column c sits at r * columns + c. The
        ' label goes in the column just left of the y axis. With 10 columns this is r * 10 + 4,
        ' column 4, whose right edge is the axis drawn by DrawXY. With fewer than two columns there
        ' is no such column, so no labels are set.
        cellIndex = r * Me._columns.Count + (Me._columns.Count \ 2) - 1
        Dim cell As Cell = Me._cells(cellIndex)
        cell.Alignment = cellAlignment
        cell.LineAlignment = lineAlignment
        cell.Text = CStr(number)
        number -= increment
      Next
    End Sub

    ''' <summary>
    ''' Writes the x-axis numbers left to right in the row just under the axis. Each label is
    ''' right-aligned, so it sits at its column's right edge, and the value is that edge's distance
    ''' from the y axis in increments.
    ''' </summary>
    Private Sub ApplyXCoordinates(ByVal increment As Integer)
      Dim cellAlignment As StringAlignment = StringAlignment.Far
      Dim lineAlignment As StringAlignment = StringAlignment.Near
      Dim cellIndex As Integer
      ' With 10 columns and increment 1 this gives 5 - 9 = -4, so columns 0..9 read -4..5 and
      ' column 4, whose right edge is the axis, reads 0.
      Dim number As Integer = (Me._columns.Count \ 2) * increment - ((Me._columns.Count - 1) * increment)

      ' With an odd count the axis lies one column further left in proportion. For 9 columns the
      ' start is 4 - 8 + 1 = -3, so column 3, the one left of the axis, reads 0.
      If Not Math.Utilities.IsEven(Me._columns.Count) Then
        number += increment
      End If

      ' Needs at least one row to hold the labels.
      If Me._rows.Count < 1 Then Return

      For c As Integer = 0 To Me._columns.Count - 1
        ' Row rows \ 2 is the row whose top edge is the x axis. With 10 columns and 10 rows this
        ' is indices 50 to 59.
        cellIndex = Me._columns.Count * (Me._rows.Count \ 2) + c
        Dim cell As Cell = Me._cells(cellIndex)
        cell.Alignment = cellAlignment
        cell.LineAlignment = lineAlignment
        cell.Text = CStr(number)
        number += increment
      Next
    End Sub

    ''' <summary>
    ''' Changes only the key color, so answer cells can be recolored without touching the font or
    ''' text color.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
      For Each cell As Cell In Me._cells
        cell.RefreshKeyColor(keyColor)
      Next
    End Sub

    ''' <summary>
    ''' Rows start at the graph's left edge. Columns are laid out one column width apart, and each
    ''' cell copies its own column's left. _columnWidth must already be set by Refresh, or every
    ''' column lands at the same x.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left
      Me._innerLeft = left

      Dim subLeft As Single = Me.Left
      ' With left 50 and a column width of 20, the columns sit at 50, 70, 90 and onward.
      Dim subLeftIncrease As Single = Me._columnWidth

      For Each row As Row In Me._rows
        row.SetLocationLeft(subLeft)
      Next

      For Each column As Column In Me._columns
        column.SetLocationLeft(subLeft)
        subLeft += subLeftIncrease
      Next

      For Each cell As Cell In Me._cells
        ' The cell's position is read from its column, so the columns must be placed first.
        cell.SetLocationLeft(Me._columns(cell.ColumnIndex).Left)
      Next
    End Sub

    ''' <summary>
    ''' The same scheme vertically: columns start at the top, rows step down by the row height, and
    ''' cells take their row's top.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)
      Me.Top = top
      Me._innerTop = top

      Dim subTop As Single = Me.Top
      Dim subTopIncrease As Single = Me._rowHeight

      For Each column As Column In Me._columns
        column.SetLocationTop(subTop)
      Next

      For Each row As Row In Me._rows
        row.SetLocationTop(subTop)
        subTop += subTopIncrease
      Next

      For Each cell As Cell In Me._cells
        cell.SetLocationTop(Me._rows(cell.RowIndex).Top)
      Next
    End Sub

    ''' <summary>
    ''' Moves the graph, its inner area, and every row, column and cell by the same amount, so the
    ''' layout keeps its shape without recomputing it. The AdjustLocationTop below works the same
    ''' way vertically.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      Me.Left += leftAdjustment
      Me._innerLeft += leftAdjustment

      For Each row As Row In Me._rows
        row.AdjustLocationLeft(leftAdjustment)
      Next

      For Each column As Column In Me._columns
        column.AdjustLocationLeft(leftAdjustment)
      Next

      For Each cell As Cell In Me._cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      Me.Top += topAdjustment
      Me._innerTop += topAdjustment

      For Each row As Row In Me._rows
        row.AdjustLocationTop(topAdjustment)
      Next

      For Each column As Column In Me._columns
        column.AdjustLocationTop(topAdjustment)
      Next

      For Each cell As Cell In Me._cells
        cell.AdjustLocationTop(topAdjustment)
      Next
    End Sub

    ''' <summary>
    ''' Changes only the normal text color. Fonts and key colors stay as the last Refresh left them.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal color As Color)
      For Each cell As Cell In Me._cells
        cell.Color = color
      Next
    End Sub

    ''' <summary>
    ''' Paints in layers: grid lines first, then the cell text over them, then the border, and last
    ''' the thicker axes so they stay on top.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
      For Each column As Column In Me._columns
        column.Draw(graphics, offsetLeft, offsetTop, zoom)
      Next

      For Each row As Row In Me._rows
        row.Draw(graphics, offsetLeft, offsetTop, zoom)
      Next

      For Each cell As Cell In Me._cells
        cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
      Next

      DrawBorder(graphics, offsetLeft, offsetTop, zoom)
      DrawXY(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    ''' <summary>
    ''' Draws only the right and bottom edges of the inner area. The left and top edges are the
    ''' first column's and first row's own lines.
    ''' </summary>
    Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      '-incorrect argument value-
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim x1, x2 As Single
      Dim y1, y2 As Single

      Dim innerBorderWeight As Single = 1.0F * zoom
      Dim borderPen As New Pen(Color.Black, innerBorderWeight)

      ' The right edge, a vertical line at innerLeft + innerWidth.
      x1 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
      x2 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
      y1 = Me._innerTop * zoom - offsetTop
      y2 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop

      graphics.DrawLine(borderPen, x1, y1, x2, y2)

      ' The bottom edge, a horizontal line at innerTop + innerHeight.
      x1 = Me._innerLeft * zoom - offsetLeft
      x2 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
      y1 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop
      y2 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop

      graphics.DrawLine(borderPen, x1, y1, x2, y2)

      borderPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the two axes with a pen twice as thick as the grid lines, each placed on the grid line
    ''' after the first half of the columns or rows.
    ''' </summary>
    Public Sub DrawXY(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
      '-incorrect argument value-
      If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

      Dim x1, x2 As Single
      Dim y1, y2 As Single

      Dim xyWeight As Single = 2.0F * zoom
      Dim xyPen As New Pen(Color.Black, xyWeight)

      Dim halfColumnWidth, halfRowHeight As Single
      ' Whole columns only: with 10 columns of width 20 the y axis is 100 in from the left, and
      ' with 9 columns it is 80.
      halfColumnWidth = Me._columnWidth * (Me._columns.Count \ 2)
      halfRowHeight = Me._rowHeight * (Me._rows.Count \ 2)

      x1 = (Me._innerLeft + halfColumnWidth) * zoom - offsetLeft
      x2 = (Me._innerLeft + halfColumnWidth) * zoom - offsetLeft
      y1 = Me._innerTop * zoom - offsetTop
      y2 = (Me._innerTop + Me._innerHeight) * zoom - offsetTop

      graphics.DrawLine(xyPen, x1, y1, x2, y2)

      x1 = Me._innerLeft * zoom - offsetLeft
      x2 = (Me._innerLeft + Me._innerWidth) * zoom - offsetLeft
      y1 = (Me._innerTop + halfRowHeight) * zoom - offsetTop
      y2 = (Me._innerTop + halfRowHeight) * zoom - offsetTop

      graphics.DrawLine(xyPen, x1, y1, x2, y2)

      xyPen.Dispose()
    End Sub

    ' Shallow clone... reference copy for all fields except graph collections
    Public Function Clone() As Object Implements System.ICloneable.Clone
      ' MemberwiseClone copies the sizes and positions, then each collection is filled with fresh
      ' clones so the copy draws and moves on its own.
      Dim graphClone As XYGraph = CType(Me.MemberwiseClone(), XYGraph)

      ' Replace graph collections with new graph collections
      Dim columnsClone As New MyCollections.TCollection(Of Column)
      Dim rowsClone As New MyCollections.TCollection(Of Row)
      Dim cellsClone As New MyCollections.TCollection(Of Cell)

      ' Each collection is cloned on its own, so in the copy the cell in _cells and the matching
      ' cell in a row or column are different objects.
      For Each column As Column In Me._columns
        columnsClone.Add(CType(column.Clone(), Column))
      Next
      graphClone._columns = columnsClone

      For Each row As Row In Me._rows
        rowsClone.Add(CType(row.Clone(), Row))
      Next
      graphClone._rows = rowsClone

      For Each cell As Cell In Me._cells
        cellsClone.Add(CType(cell.Clone(), Cell))
      Next
      graphClone._cells = cellsClone

      Return graphClone
    End Function

#End Region

  End Class
End Namespace
