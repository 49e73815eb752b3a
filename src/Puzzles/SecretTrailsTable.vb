' Lays out and paints a puzzle grid whose cells hold numbers, an operation picture and a solution,
' with an optional line drawn through the cells of a trail. ApplyValues rebuilds the grid through
' Build and marks the special bottom-row cells. Refresh then fills cell text and sizes every cell,
' SetLocationLeft and SetLocationTop place columns, rows and cells from those sizes, and Draw
' paints the result, so each step reads state the one before it sets. After Build, the same Cell
' objects are held by the table's cell list and by their row and column. Positions are stored
' unzoomed and are converted to screen coordinates only while drawing.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports mrsMath =ZallaLor.MathResourceStudio.Math

Namespace Puzzles

 Public Class SecretTrailsTable
  Implements ICloneable

#Region " Private "

   ''' <summary>
   ''' Holds a column's position and the cells in it; the table places each cell from its column's
   ''' Left, so this value is what cell left edges copy.
   ''' </summary>
   Private Class Column
    Implements ICloneable
    Public Sub New()
    End Sub

    Private _left As Integer
    Property Left() As Integer
     Get
      Return _left
     End Get
     Set(ByVal value As Integer)
      _left = value
     End Set
    End Property

    Private _top As Integer
    Property Top() As Integer
     Get
      Return _top
     End Get
     Set(ByVal value As Integer)
      _top = value
     End Set
    End Property

    ''' <summary>
    ''' Build fills this list with the same Cell objects that the table and the matching row also
    ''' hold.
    ''' </summary>
    Private _cells As New TCollection(Of Cell)
    Property Cells() As TCollection(Of Cell)
     Get
      Return _cells
     End Get
     Set(ByVal value As TCollection(Of Cell))
      _cells = value
     End Set
    End Property

    Public Overloads Sub SetLocationLeft(ByVal left As Integer)
     Me.Left = left
    End Sub
    Public Overloads Sub SetLocationTop(ByVal top As Integer)
     Me.Top = top
    End Sub
    Public Overloads Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
     Me.Left += leftAdjustment
    End Sub
    Public Overloads Sub AdjustLocationTop(ByVal topAdjustment As Integer)
     Me.Top += topAdjustment
    End Sub

     ''' <summary>
     ''' MemberwiseClone copies Left and Top, then the cell list is replaced with a copy of each
     ''' cell, so the clone and the original share no cell objects.
     ''' </summary>
     Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim newColumn As SecretTrailsTable.Column = DirectCast(Me.MemberwiseClone(), SecretTrailsTable.Column)
      Dim newCells As New TCollection(Of Cell)
      For Each currentCell As Cell In Me.Cells
       newCells.Add(DirectCast(currentCell.Clone(), Cell))
      Next
      newColumn.Cells = newCells
      Return newColumn
     End Function
   End Class

#End Region

   ''' <summary>
   ''' Horizontal counterpart of Column; the table copies each row's Top into the cells of that row.
   ''' </summary>
   Private Class Row
    Implements ICloneable
    Public Sub New()
    End Sub

    Private _left As Integer
    Property Left() As Integer
     Get
      Return _left
     End Get
     Set(ByVal value As Integer)
      _left = value
     End Set
    End Property

    Private _top As Integer
    Property Top() As Integer
     Get
      Return _top
     End Get
     Set(ByVal value As Integer)
      _top = value
     End Set
    End Property

    Private _cells As New TCollection(Of Cell)
    Property Cells() As TCollection(Of Cell)
     Get
      Return _cells
     End Get
     Set(ByVal value As TCollection(Of Cell))
      _cells = value
     End Set
    End Property

    Public Overloads Sub SetLocationLeft(ByVal left As Integer)
     Me.Left = left
    End Sub
    Public Overloads Sub SetLocationTop(ByVal top As Integer)
     Me.Top = top
    End Sub
    Public Overloads Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
     Me.Left += leftAdjustment
    End Sub
    Public Overloads Sub AdjustLocationTop(ByVal topAdjustment As Integer)
     Me.Top += topAdjustment
    End Sub

     ''' <summary>
     ''' Copies the same way Column.Clone does: position through MemberwiseClone, then one new Cell
     ''' copy per cell in the row.
     ''' </summary>
     Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim newRow As SecretTrailsTable.Row = DirectCast(Me.MemberwiseClone(), SecretTrailsTable.Row)
      Dim newCells As New TCollection(Of Cell)
      For Each currentCell As Cell In Me.Cells
       newCells.Add(DirectCast(currentCell.Clone(), Cell))
      Next
      newRow.Cells = newCells
      Return newRow
     End Function
   End Class

   ''' <summary>
   ''' One grid square, with its grid indexes, unzoomed box, text or picture, styling flags and its
   ''' own drawing code.
   ''' </summary>
   Private Class Cell
    Implements ICloneable
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Index into the table's column list; the table's SetLocationLeft uses it to pick the column
    ''' whose Left this cell takes.
    ''' </summary>
    Private _columnIndex As Integer
    Property ColumnIndex() As Integer
     Get
      Return _columnIndex
     End Get
     Set(ByVal value As Integer)
      _columnIndex = value
     End Set
    End Property

    ''' <summary>
    ''' Index into the table's row list; the table's SetLocationTop uses it to pick the row whose
    ''' Top this cell takes.
    ''' </summary>
    Private _rowIndex As Integer
    Property RowIndex() As Integer
     Get
      Return _rowIndex
     End Get
     Set(ByVal value As Integer)
      _rowIndex = value
     End Set
    End Property

    Private _width As Integer
    Property Width() As Integer
     Get
      Return _width
     End Get
     Set(ByVal value As Integer)
      _width = value
     End Set
    End Property

    Private _height As Integer
    Property Height() As Integer
     Get
      Return _height
     End Get
     Set(ByVal value As Integer)
      _height = value
     End Set
    End Property

    Private _left As Integer
    Property Left() As Integer
     Get
      Return _left
     End Get
     Set(ByVal value As Integer)
      _left = value
     End Set
    End Property

    Private _top As Integer
    Property Top() As Integer
     Get
      Return _top
     End Get
     Set(ByVal value As Integer)
      _top = value
     End Set
    End Property

    ''' <summary>
    ''' Shown centred in the cell only while no picture image is set; AddPicture clears it.
    ''' </summary>
    Private _text As String = String.Empty
    Property Text() As String
     Get
      Return _text
     End Get
     Set(ByVal value As String)
      _text = value
     End Set
    End Property

    Private _font As System.Drawing.Font
    Property Font() As System.Drawing.Font
     Get
      Return _font
     End Get
     Set(ByVal value As System.Drawing.Font)
      _font = value
     End Set
    End Property

    Private _color As System.Drawing.Color
    Property Color() As System.Drawing.Color
     Get
      Return _color
     End Get
     Set(ByVal value As System.Drawing.Color)
      _color = value
     End Set
    End Property

    ''' <summary>
    ''' When set, Draw returns before painting anything, borders included, so the square leaves a
    ''' gap in the grid lines.
    ''' </summary>
    Private _cellHidden As Boolean
    Property CellHidden() As Boolean
     Get
      Return _cellHidden
     End Get
     Set(ByVal value As Boolean)
      _cellHidden = value
     End Set
    End Property

    ''' <summary>
    ''' Suppresses only this cell's left and bottom lines; text, picture and circle are still drawn.
    ''' </summary>
    Private _borderHidden As Boolean
    Property BorderHidden() As Boolean
     Get
      Return _borderHidden
     End Get
     Set(ByVal value As Boolean)
      _borderHidden = value
     End Set
    End Property

    Private _hasCircle As Boolean
    Property HasCircle() As Boolean
     Get
      Return _hasCircle
     End Get
     Set(ByVal value As Boolean)
      _hasCircle = value
     End Set
    End Property

    ''' <summary>
    ''' Draw shows this picture instead of the text whenever its Image is set.
    ''' </summary>
    Private _picture As New XPicture
    Property Picture() As XPicture
     Get
      Return _picture
     End Get
     Set(ByVal value As XPicture)
      _picture = value
     End Set
    End Property

    ''' <summary>
    ''' Recentres the picture horizontally inside the cell. For example, cell Left 54, Width 40 and
    ''' picture width 20 give picture Left 54 + 20 - 10 = 64. Width must already be set, or the
    ''' picture lands half its width left of the cell.
    ''' </summary>
    Public Overloads Sub SetLocationLeft(ByVal left As Integer)
     Me.Left = left
     ' If an image has been assigned, it should also be relocated
     ' based on the movement of the cell.
     If Me.Picture.Image IsNot Nothing Then
      Me.Picture.Left = Me.Left + Me.Width \ 2 - Me.Picture.Width \ 2
     End If
    End Sub
    ''' <summary>
    ''' Recentres the picture vertically with the same arithmetic as SetLocationLeft, so Height must
    ''' be set beforehand.
    ''' </summary>
    Public Overloads Sub SetLocationTop(ByVal top As Integer)
     Me.Top = top
     ' If an image has been assigned, it should also be relocated
     ' based on the movement of the cell.
     If Me.Picture.Image IsNot Nothing Then
      Me.Picture.Top = Me.Top + Me.Height \ 2 - Me.Picture.Height \ 2
     End If
    End Sub
    ''' <summary>
    ''' Shifts the picture by the same amount rather than recentring it, so a picture that was
    ''' centred stays centred.
    ''' </summary>
    Public Overloads Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
     Me.Left += leftAdjustment
     ' If an image has been assigned, it should also be relocated
     ' based on the movement of the cell.
     If Me.Picture.Image IsNot Nothing Then
      Me.Picture.Left += leftAdjustment
     End If
    End Sub
    Public Overloads Sub AdjustLocationTop(ByVal topAdjustment As Integer)
     Me.Top += topAdjustment
     ' If an image has been assigned, it should also be relocated
     ' based on the movement of the cell.
     If Me.Picture.Image IsNot Nothing Then
      Me.Picture.Top += topAdjustment
     End If
    End Sub

    ''' <summary>
    ''' Draw and DrawCircle use the font and colour saved here; Draw reads Font.Name, so a cell must
    ''' be refreshed before it is drawn.
    ''' </summary>
    Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color)
     Me.Font = font
     Me.Color = color
    End Sub
    ''' <summary>
    ''' The picture takes the image's own pixel size and the text is cleared. The picture is
    ''' positioned only by the next SetLocationLeft or SetLocationTop, which centre it in the cell.
    ''' </summary>
    Public Sub AddPicture(ByVal newImage As Image)
     Me.Picture.Width = newImage.Width
     Me.Picture.Height = newImage.Height
     Me.Picture.Image = newImage
     Me.Text = String.Empty
    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat)

     If graphics Is Nothing Then
      Throw New ArgumentNullException("graphics")
     End If
     If stringFormat Is Nothing Then
      Throw New ArgumentNullException("stringFormat")
     End If

     If Me.CellHidden = True Then
      Exit Sub
     End If

     If Me.BorderHidden = False Then
      ' Draw left and bottom borders, top and right borders are handled by adjacent cells.
      Me.DrawLeftBorder(graphics, offsetLeft, offsetTop, zoom)
      Me.DrawBottomBorder(graphics, offsetLeft, offsetTop, zoom)
     End If

     If Me.HasCircle = True Then
      'Draw circle if desired
      Me.DrawCircle(graphics, offsetLeft, offsetTop, zoom)
     End If

     If Me.Picture.Image IsNot Nothing Then
      Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
     Else
      ' This can probably be more efficient but time is limited.
      Dim myBrush As New SolidBrush(Me.Color)
      ' Brush and font are created per call and disposed after drawing. The font size scales with
      ' zoom, so 12 at zoom 1.5 becomes 18.
      Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
      Dim myRectangleF As RectangleF
      ' Screen rectangle is the unzoomed box times zoom, minus the offset; for example, Left 54 at
      ' zoom 2 with offsetLeft 10 gives x 98.
      With Me
       myRectangleF = New RectangleF(.Left * zoom - offsetLeft, .Top * zoom - offsetTop, _
        .Width * zoom, .Height * zoom)
      End With
      ' Overwrites the caller's StringFormat alignment, so it stays centred after this call
      ' returns.
      stringFormat.Alignment = StringAlignment.Center
      stringFormat.LineAlignment = StringAlignment.Center
      graphics.DrawString(Me.Text, myFont, myBrush, myRectangleF, stringFormat)
      myBrush.Dispose()
      myFont.Dispose()
     End If

    End Sub

    ''' <summary>
    ''' Draws the vertical line at the cell's left edge from top to bottom, with a pen width that
    ''' scales with zoom (1 at zoom 1, 2 at zoom 2).
    ''' </summary>
    Public Sub DrawLeftBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

     If graphics Is Nothing Then
      Throw New ArgumentNullException("graphics")
     End If

     Dim myPen As System.Drawing.Pen
     Dim x1 As Single
     Dim x2 As Single
     Dim y1 As Single
     Dim y2 As Single
     Dim penWidth As Single
     penWidth = 1 * zoom
     myPen = New System.Drawing.Pen(System.Drawing.Color.Black, penWidth)
     x1 = (Me.Left * zoom) - offsetLeft
     x2 = (Me.Left * zoom) - offsetLeft
     y1 = (Me.Top * zoom) - offsetTop
     y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
     graphics.DrawLine(myPen, x1, y1, x2, y2)
     myPen.Dispose()

    End Sub

    ''' <summary>
    ''' A cell's left line is its left neighbour's right edge, and its bottom line is the top edge
    ''' of the cell below. With the table's DrawBorder adding the outer right and top edges, these
    ''' per-cell lines complete the grid.
    ''' </summary>
    Public Sub DrawBottomBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

     If graphics Is Nothing Then
      Throw New ArgumentNullException("graphics")
     End If

     Dim myPen As System.Drawing.Pen
     Dim x1 As Single
     Dim x2 As Single
     Dim y1 As Single
     Dim y2 As Single
     Dim penWidth As Single
     penWidth = 1 * zoom
     myPen = New System.Drawing.Pen(System.Drawing.Color.Black, penWidth)
     x1 = (Me.Left * zoom) - offsetLeft
     x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
     y1 = ((Me.Top + Me.Height) * zoom) - offsetTop
     y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
     graphics.DrawLine(myPen, x1, y1, x2, y2)
     myPen.Dispose()

    End Sub

    ''' <summary>
    ''' Ellipse is inset by 3 units on each side and drawn in the cell's text colour; a 40 by 40
    ''' cell at zoom 1 gets a 34 by 34 ellipse starting 3 units in from its corner. Unlike the
    ''' borders, the pen stays 1 pixel wide at any zoom.
    ''' </summary>
    Public Sub DrawCircle(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

     If graphics Is Nothing Then
      Throw New ArgumentNullException("graphics")
     End If

     Dim x As Integer
     Dim y As Integer
     Dim circleWidth As Integer
     Dim circleHeight As Integer
     Dim margin As Integer
     Dim myRectangle As Rectangle
     Dim myPen As New System.Drawing.Pen(Me.Color, 1)
     margin = 3
     ' CInt rounds after zoom and offset are applied, so the ellipse snaps to whole pixels.
     x = CInt((Me.Left + margin) * zoom - offsetLeft)
     y = CInt((Me.Top + margin) * zoom - offsetTop)
     circleWidth = CInt((Me.Width - (margin * 2)) * zoom)
     circleHeight = CInt((Me.Height - (margin * 2)) * zoom)
     myRectangle = New Rectangle(x, y, circleWidth, circleHeight)
     graphics.DrawEllipse(myPen, myRectangle)
     myPen.Dispose()

    End Sub

     ''' <summary>
     ''' The picture gets its own copy, but Font is a reference copied by MemberwiseClone, so the
     ''' original and the clone share one Font object.
     ''' </summary>
     Public Function Clone() As Object Implements System.ICloneable.Clone
      Dim newCell As SecretTrailsTable.Cell = DirectCast(Me.MemberwiseClone(), SecretTrailsTable.Cell)
      newCell.Picture = DirectCast(Me.Picture.Clone(), XPicture)
      Return newCell
     End Function
   End Class


#Region " Properties "

   ''' <summary>
   ''' Build fills all three lists, and each Cell is referenced from _cells, from its row's list and
   ''' from its column's list. _cells is ordered row by row, which the fixed indexes in ApplyValues
   ''' rely on.
   ''' </summary>
   Private _columns As New TCollection(Of SecretTrailsTable.Column)()
   Private _rows As New TCollection(Of SecretTrailsTable.Row)()
   Private _cells As New TCollection(Of SecretTrailsTable.Cell)()

   Private _visible As Boolean = True
   Property Visible() As Boolean
    Get
     Return _visible
    End Get
    Set(ByVal value As Boolean)
     _visible = value
    End Set
   End Property

   Private _width As Integer
   Property Width() As Integer
    Get
     Return _width
    End Get
    Set(ByVal value As Integer)
     _width = value
    End Set
   End Property

   Private _height As Integer
   Property Height() As Integer
    Get
     Return _height
    End Get
    Set(ByVal value As Integer)
     _height = value
    End Set
   End Property

   Private _left As Integer
   Property Left() As Integer
    Get
     Return _left
    End Get
    Set(ByVal value As Integer)
     _left = value
    End Set
   End Property

   Private _top As Integer
   Property Top() As Integer
    Get
     Return _top
    End Get
    Set(ByVal value As Integer)
     _top = value
    End Set
   End Property

    ''' <summary>
    ''' Stored colour for cell text; ApplyFontColorChange also pushes it to every cell, while
    ''' Refresh stores it alongside passing it to each cell.
    ''' </summary>
    Private _myColor As Color
    Property MyColor() As Color
     Get
      Return _myColor
     End Get
     Set(ByVal value As Color)
      _myColor = value
     End Set
    End Property

    ''' <summary>
    ''' Pen colour of the trail line drawn by DrawTrail.
    ''' </summary>
    Private _keyColor As Color
    Property KeyColor() As Color
     Get
      Return _keyColor
     End Get
     Set(ByVal value As Color)
      _keyColor = value
     End Set
    End Property

#End Region

   ''' <summary>
   ''' Discards any previous grid, then creates cells row by row, so a cell's index in _cells is
   ''' rowIndex * numberOfColumns + columnIndex; with 3 columns, row 2 column 1 is index 7. A count
   ''' of zero for either dimension leaves no cells. Cells get no size or position here, since
   ''' Refresh and the SetLocation methods supply those.
   ''' </summary>
   Private Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
    _columns.Clear()
    _rows.Clear()
    _cells.Clear()

    Dim columnIndex As Integer
    Dim rowIndex As Integer
    Dim newCell As Cell
    Dim newColumn As Column
    Dim newRow As Row

    ' We start with creating our columns
    For columnIndex = 0 To (numberOfColumns - 1)
     newColumn = New Column
     _columns.Add(newColumn)
    Next

    ' We start with creating our rows
    For rowIndex = 0 To (numberOfRows - 1)
     newRow = New Row
     _rows.Add(newRow)
    Next

    ' Now, we create the cells between our columns and rows.
    For rowIndex = 0 To _rows.Count - 1
     For columnIndex = 0 To _columns.Count - 1
      newCell = New Cell
      newCell.RowIndex = rowIndex
      _rows(rowIndex).Cells.Add(newCell)
      newCell.ColumnIndex = columnIndex
      _columns(columnIndex).Cells.Add(newCell)
      _cells.Add(newCell)
     Next
    Next

   End Sub


   ''' <summary>
   ''' Cell indexes in trail order, set by ApplyValues and read by DrawTrail, which needs it set
   ''' first.
   ''' </summary>
   Private _trail As Integer()

   ''' <summary>
   ''' Chooses the grid shape from the trail size, with one extra row below the trail area. For 3x3,
   ''' Build(3,4) makes 12 cells whose bottom row is indexes 9 to 11: 9 is hidden, 10 shows the
   ''' operation picture without borders, and 11 shows the solution, circled. Any other size leaves
   ''' the table as it was.
   ''' </summary>
   Public Sub ApplyValues(ByVal valueSet As SecretTrailsValueSet)
    Select Case valueSet.TrailSize
     Case SecretTrailsTrailSizeEnumeration.ThreeXThree
      Me.Build(3, 4)
      ' This hides unwanted cells
      Me._cells(9).CellHidden = True
      Me._cells(10).BorderHidden = True
      ' This fetches the trail puzzle
      Me._trail = valueSet.AcquireTrail
      ' This displays the solution
      Me._cells(11).Text = CStr(valueSet.Solution)
      ' This hightlights the start number and description of the secret mathematical rule
      Me._cells(valueSet.AcquireTrail(0)).HasCircle = True
      Me._cells(11).HasCircle = True
      If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
       Me._cells(10).AddPicture(My.Resources.addition)
      Else
       Me._cells(10).AddPicture(My.Resources.subtraction)
      End If
     ' 4x4 uses Build(4,5), giving 20 cells with bottom row 16 to 19: 16 and 17 are hidden, 18
     ' holds the picture and 19 holds the solution.
     Case SecretTrailsTrailSizeEnumeration.FourXFour
      Me.Build(4, 5)
      ' This hides unwanted cells
      Me._cells(16).CellHidden = True
      Me._cells(17).CellHidden = True
      Me._cells(18).BorderHidden = True
      ' This fetches the trail puzzle
      Me._trail = valueSet.AcquireTrail
      Me._cells(19).Text = CStr(valueSet.Solution)
      ' The first trail entry is used as a cell index, and that cell is circled along with the
      ' solution cell.
      Me._cells(valueSet.AcquireTrail(0)).HasCircle = True
      Me._cells(19).HasCircle = True
      If valueSet.Operation = SecretTrailsOperationEnumeration.Addition Then
       Me._cells(18).AddPicture(My.Resources.addition)
      Else
       Me._cells(18).AddPicture(My.Resources.subtraction)
      End If
      End Select
   End Sub

   ''' <summary>
   ''' Must follow ApplyValues, since it writes into the cells Build created. Text is set only for
   ''' the first Values.Count cells, so solution text in a later cell is kept. For example, cellSize
   ''' 40 on the 3x3 grid gives Height 4*40 = 160, Width 3*40 = 120, and every cell 40 by 40.
   ''' </summary>
   Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal cellSize As Integer, ByVal valueSet As SecretTrailsValueSet)
    Me.MyColor = color
    Me.KeyColor = keyColor
    For x As Integer = 0 To valueSet.Values.Count - 1
     Me._cells(x).Text = mrsMath.Utilities.NumberToCurrentCultureFormat(valueSet.Values(x))
    Next
    Me.Height = _rows.Count * cellSize
    Me.Width = _columns.Count * cellSize

    Dim columnWidth As Integer
    Dim rowHeight As Integer
    ' With no columns, the integer division by zero throws and is caught, leaving columnWidth at 0
    ' so cells get zero width instead of the call failing.
    Try
     columnWidth = Me.Width \ _columns.Count
    Catch ex As DivideByZeroException
    End Try
    Try
     rowHeight = Me.Height \ _rows.Count
    Catch ex As DivideByZeroException
    End Try
    For Each currentCell As Cell In Me._cells
     currentCell.Width = columnWidth
     currentCell.Height = rowHeight
     currentCell.Refresh(font, color)
    Next
   End Sub

   ''' <summary>
   ''' Adds a fixed 4-unit margin, then steps columns across by Width divided by the column count,
   ''' and cells copy their column's Left. For example, left 10 and Width 120 over 3 columns give
   ''' Me.Left 14 and column lefts 14, 54 and 94. Needs Refresh first, since Width and cell widths
   ''' drive both spacing and picture centring.
   ''' </summary>
   Public Sub SetLocationLeft(ByVal left As Integer)
    Const borderedTableMargin As Integer = 4
    Me.Left = left + borderedTableMargin
    For Each currentRow As Row In _rows
     currentRow.SetLocationLeft(Me.Left)
    Next
    Dim currentLeft As Integer = Me.Left
    Dim columnWidth As Integer
    Try
     columnWidth = Me.Width \ _columns.Count
    Catch ex As DivideByZeroException
    End Try
    For Each currentColumn As Column In _columns
     currentColumn.SetLocationLeft(currentLeft)
     currentLeft += columnWidth
    Next
    For Each currentCell As Cell In _cells
     currentCell.SetLocationLeft(_columns(currentCell.ColumnIndex).Left)
    Next
   End Sub
   ''' <summary>
   ''' Works like SetLocationLeft but without a margin; for example, top 0 and Height 160 over 4
   ''' rows give row tops 0, 40, 80 and 120.
   ''' </summary>
   Public Sub SetLocationTop(ByVal top As Integer)
    Me.Top = top
    For Each currentColumn As Column In _columns
     currentColumn.SetLocationTop(Me.Top)
    Next
    Dim currentTop As Integer = Me.Top
    Dim rowHeight As Integer
    Try
     rowHeight = Me.Height \ _rows.Count
    Catch ex As DivideByZeroException
    End Try
    For Each currentRow As Row In _rows
     currentRow.SetLocationTop(currentTop)
     currentTop += rowHeight
    Next
    For Each currentCell As Cell In _cells
     currentCell.SetLocationTop(_rows(currentCell.RowIndex).Top)
    Next
   End Sub
   ''' <summary>
   ''' Moves the table, rows, columns and cells by the same amount without recomputing layout, and
   ''' cells shift their pictures too, so relative placement is kept.
   ''' </summary>
   Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    Me.Left += leftAdjustment
    For Each currentRow As Row In _rows
     currentRow.AdjustLocationLeft(leftAdjustment)
    Next
    For Each currentColumn As Column In _columns
     currentColumn.AdjustLocationLeft(leftAdjustment)
    Next
    For Each currentCell As Cell In _cells
     currentCell.AdjustLocationLeft(leftAdjustment)
    Next
   End Sub
   Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    Me.Top += topAdjustment
    For Each currentRow As Row In _rows
     currentRow.AdjustLocationTop(topAdjustment)
    Next
    For Each currentColumn As Column In _columns
     currentColumn.AdjustLocationTop(topAdjustment)
    Next
    For Each currentCell As Cell In _cells
     currentCell.AdjustLocationTop(topAdjustment)
    Next
   End Sub

   ''' <summary>
   ''' Updates the text and circle colour of every cell at once and leaves the cells' fonts as they
   ''' are.
   ''' </summary>
   Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
    Me.MyColor = newColor
    For Each currentCell As Cell In _cells
     currentCell.Color = newColor
    Next
   End Sub
    ''' <summary>
    ''' Only stores the colour, which shows up on the next DrawTrail.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal newColor As System.Drawing.Color)
        Me.KeyColor = newColor
    End Sub

   ''' <summary>
   ''' The trail is drawn first so that cell text, pictures and borders paint over the line. The
   ''' outer right and top edges come last, from DrawBorder.
   ''' </summary>
   Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
    If drawKey = True Then
      DrawTrail(graphics, offsetLeft, offsetTop, zoom)
    End If

    For Each currentCell As Cell In _cells
     currentCell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
    Next

    DrawBorder(graphics, offsetLeft, offsetTop, zoom)
   End Sub
   ''' <summary>
   ''' Draws only the table's right and top edges, which no cell draws because cells paint their own
   ''' left and bottom lines.
   ''' </summary>
   Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

    If graphics Is Nothing Then
     Throw New ArgumentNullException("graphics")
    End If

    Dim myPen As System.Drawing.Pen
    Dim x1 As Single
    Dim x2 As Single
    Dim y1 As Single
    Dim y2 As Single
    Dim penWidth As Single
    penWidth = 1 * zoom
    myPen = New System.Drawing.Pen(System.Drawing.Color.Black, penWidth)
    x1 = ((Me.Left + Me.Width) * zoom) - offsetLeft
    x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
    y1 = (Me.Top * zoom) - offsetTop
    y2 = ((Me.Top + Me.Height) * zoom) - offsetTop
    graphics.DrawLine(myPen, x1, y1, x2, y2)
    x1 = (Me.Left * zoom) - offsetLeft
    x2 = ((Me.Left + Me.Width) * zoom) - offsetLeft
    y1 = (Me.Top * zoom) - offsetTop
    y2 = (Me.Top * zoom) - offsetTop
    graphics.DrawLine(myPen, x1, y1, x2, y2)
    myPen.Dispose()

   End Sub
   ''' <summary>
   ''' Joins cell centres in trail order with one polyline in KeyColor. The pen is 2 wide scaled by
   ''' zoom, with round anchors marking both ends. Needs ApplyValues for _trail and the SetLocation
   ''' calls for cell positions.
   ''' </summary>
   Public Sub DrawTrail(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
     If graphics Is Nothing Then
     Throw New ArgumentNullException("graphics")
     End If

    Dim pointX As Integer
    Dim pointY As Integer
    Dim trailCell As Cell
    ' Create array of points for the drawing path
    Dim trailPoints() As Point = Nothing
    ' Fill the points array with coordinates for the drawing path
    For index As Integer = 0 To Me._trail.Length - 1
     trailCell = _cells(Me._trail(index))
     ' For example, Left 54, Width 40, zoom 1 and offset 0 give a centre x of 74; rounding happens
     ' before the offset is subtracted.
     pointX = CInt((trailCell.Left + (trailCell.Width \ 2)) * zoom) - offsetLeft
     pointY = CInt((trailCell.Top + (trailCell.Height \ 2)) * zoom) - offsetTop
     Dim newPoint As New Point(pointX, pointY)
     ' The array grows by one slot per point and keeps the earlier points.
     ReDim Preserve trailPoints(index)
     trailPoints(index) = newPoint
    Next
    ' Create path for the trail
    Dim path As New GraphicsPath()
    path.AddLines(trailPoints)
    Dim myPen As New System.Drawing.Pen(Me.KeyColor, 2 * zoom)
    myPen.StartCap = LineCap.RoundAnchor
    myPen.EndCap = LineCap.RoundAnchor
    ' Draw the trail to the screen
    graphics.DrawPath(myPen, path)
    myPen.Dispose()
    path.Dispose()
   End Sub

   ''' <summary>
   ''' MemberwiseClone copies sizes, positions and colours, and since _trail is an array the clone
   ''' shares it. Columns, rows and cells are then copied separately, and because Column and Row
   ''' clone their own cells, the clone's _cells and its row and column lists hold different Cell
   ''' objects. Layout still works, because cells are placed from _cells using only the rows' Top
   ''' and the columns' Left.
   ''' </summary>
   Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim newTable As SecretTrailsTable = DirectCast(Me.MemberwiseClone(), SecretTrailsTable)
    Dim newCells As TCollection(Of SecretTrailsTable.Cell)
    Dim newColumns As TCollection(Of SecretTrailsTable.Column)
    Dim newRows As TCollection(Of SecretTrailsTable.Row)

    newColumns = New TCollection(Of SecretTrailsTable.Column)
    For Each currentColumn As SecretTrailsTable.Column In Me._columns
     newColumns.Add(DirectCast(currentColumn.Clone(), SecretTrailsTable.Column))
    Next
    newTable._columns = newColumns

    newRows = New TCollection(Of SecretTrailsTable.Row)
    For Each currentRow As SecretTrailsTable.Row In Me._rows
     newRows.Add(DirectCast(currentRow.Clone(), SecretTrailsTable.Row))
    Next
    newTable._rows = newRows

    newCells = New TCollection(Of SecretTrailsTable.Cell)
    For Each currentCell As SecretTrailsTable.Cell In Me._cells
     newCells.Add(DirectCast(currentCell.Clone(), SecretTrailsTable.Cell))
    Next
    newTable._cells = newCells
    Return newTable
   End Function


  End Class
 End Namespace
