' Lays out and draws a seven-by-seven grid puzzle exercise whose cells show text from a value set,
' with answer cells showing their text only when the key is drawn. AcrossDownsExercise owns one
' AcrossDownsTable and passes building, formatting, positioning, colour changes, cloning and
' drawing on to it, leaving room on the left for the exercise number. The table holds columns,
' rows and cells. Each cell is placed in one row's list, one column's list and a flat cell list
' ordered row by row. The expected order is CreateStructure, then RefreshStructureFormat to size
' the cells, then CalculateDimensions and the SetLocation calls, because those compute from the
' widths and heights that Refresh sets.
Namespace Puzzles

    Public Class AcrossDownsExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' Created empty here; Build clears and refills its contents, so repeated CreateStructure
        ''' calls reuse the same table object.
        ''' </summary>
        Private _table As New AcrossDownsTable
        ''' <summary>
        ''' Overwritten by the constructor with the caller's value set.
        ''' </summary>
        Private _valueSet As New AcrossDownsValueSet

        Public Sub New(ByVal valueSet As AcrossDownsValueSet)
            _valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Builds a fixed 7 by 7 grid and fills its 49 cells from the value set, so the value set
        ''' must supply at least 49 items because ApplyItems indexes positions 0 through 48
        ''' directly.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _table.Build(7, 7)
            _table.ApplyItems(_valueSet.Items)
        End Sub

        ''' <summary>
        ''' Sets font, colours and cell size for every cell and derives the table's width and
        ''' height; must run before CalculateDimensions and the SetLocation calls, which read those
        ''' sizes.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            _table.Refresh(font, color, keyColor, cellSize)
        End Sub

        ''' <summary>
        ''' Reads the table size set by RefreshStructureFormat; the outer width adds the numbering
        ''' area to the left of the grid, so a 210 pixel grid gives an outer width of 210 plus
        ''' ExerciseNumberingAreaWidth.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerHeight = _table.Height
            InnerWidth = _table.Width
            OuterWidth = _table.Width + ExerciseNumberingAreaWidth
        End Sub 'CalculateDimensions

        ''' <summary>
        ''' The grid starts after the numbering area, and the table adds its own 4 pixel inset, so
        ''' with left 100 the first column lands at 104 plus ExerciseNumberingAreaWidth.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub

        ''' <summary>
        ''' Passes the base class's resulting Top rather than newTop, so the grid aligns with
        ''' whatever top the base class settles on.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal newTop As Integer)
            MyBase.SetLocationTop(newTop)
            _table.SetLocationTop(Top)
        End Sub

        ''' <summary>
        ''' Only the cells' key colour changes; answer cells use it when drawn with the key.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            _table.RefreshKeyColor(keyColor)
        End Sub 'ApplyKeyColorChange

        Public Overrides Function Edit() As Boolean
            'user input is not possible for this puzzle.
            MessageBox.Show(My.Resources.MessageNoEditor, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Utilities.GetMessageBoxOptions)
            ' Nothing returned from a Boolean function converts to False, which is the value
            ' callers receive.
            Return Nothing
        End Function 'Edit

        Public Overrides Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            _table.ApplyFontColorChange(newColor)
        End Sub 'ApplyFontColorChange

        ''' <summary>
        ''' Shifts the base position and every table part by the same relative amount, keeping the
        ''' grid's offset from the numbering area unchanged.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _table.AdjustLocationTop(topAdjustment)
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies field references, so the value set, table and exercise number
        ''' label are each replaced with their own clones to keep the copy from sharing them with
        ''' the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(MemberwiseClone(), AcrossDownsExercise)
            copy._valueSet = DirectCast(_valueSet.Clone(), AcrossDownsValueSet)
            copy._table = DirectCast(_table.Clone(), AcrossDownsTable)
            copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)
            Return copy
        End Function

        ''' <summary>
        ''' The number label is drawn first, then the grid; drawKey decides whether answer cells
        ''' show their text.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _table.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
        End Sub 'Draw

        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function

    End Class
    ''' <summary>
    ''' Grid of columns and rows that share Cell objects: each cell appears in its row's list, its
    ''' column's list and the flat _cells list, and carries its row and column index so its position
    ''' can be looked up from them.
    ''' </summary>
    Public Class AcrossDownsTable
        Implements System.ICloneable

        Private _columns As New MyCollections.TCollection(Of Column)
        Private _rows As New MyCollections.TCollection(Of Row)
        ''' <summary>
        ''' Filled row by row, so the cell at row r and column c sits at index r times the column
        ''' count plus c.
        ''' </summary>
        Private _cells As New MyCollections.TCollection(Of Cell)
        Private _visible As Boolean = True
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        ''' <summary>
        ''' Holds the last text colour given by Refresh or ApplyFontColorChange; each cell keeps its
        ''' own colour as well.
        ''' </summary>
        Private _myColor As Color

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal value As Integer)
                _height = value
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

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        ''' <summary>
        ''' Clears any previous grid, creates the given number of columns and rows, then one cell
        ''' per row and column pair. In the nested loop c walks rows and r walks columns, so cells
        ''' are created row by row; with 7 by 7, the cell at row 2, column 3 is created eighteenth,
        ''' at index 17.
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            Dim newCell As Cell
            Dim newColumn As Column
            Dim r, c As Integer
            Dim newRow As Row

            For r = 0 To numberOfColumns - 1
                newColumn = New Column
                _columns.Add(newColumn)
            Next

            For r = 0 To numberOfRows - 1
                newRow = New Row
                _rows.Add(newRow)
            Next

            For c = 0 To _rows.Count - 1
                For r = 0 To _columns.Count - 1
                    newCell = New Cell
                    newCell.RowIndex = c
                    _rows(c).Cells.Add(newCell)
                    newCell.ColumnIndex = r
                    _columns(r).Cells.Add(newCell)
                    _cells.Add(newCell)
                Next r
            Next c
        End Sub 'Build

        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            MyColor = color

            ' Table size is a whole number of cells: 7 rows at a cell size of 30 give a height of
            ' 210.
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize

            Dim columnWidth, rowHeight As Integer

            Try
                ' Dividing back by the count gives each column's width; with no columns the
                ' integer division throws, the exception is caught and the width stays 0.
                columnWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException
            End Try

            Try
                rowHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException
            End Try

            ' Columns span the whole table height and rows the whole width, because their Draw
            ' methods use these lengths for the grid lines.
            For Each c In _columns
                c.Height = Height
            Next

            For Each r In _rows
                r.Width = Width
            Next

            ' Every cell gets the same width, height, font and colours; Cell.Draw depends on the
            ' font set here.
            For Each tableCell In _cells
                tableCell.Width = columnWidth
                tableCell.Height = rowHeight
                tableCell.Refresh(font, color, keyColor)
            Next
        End Sub

        ''' <summary>
        ''' Copies the text and answer flag from item i to cell i for a fixed 49 positions, which
        ''' assumes a 7 by 7 grid and at least 49 items. Because cells are ordered row by row, item
        ''' 10 goes to row 1, column 3.
        ''' </summary>
        Public Sub ApplyItems(ByVal items As MyCollections.TCollection(Of AcrossDownItem))
            For i = 0 To 48
                _cells(i).Text = items(i).StringValue
                _cells(i).Answer = items(i).Answer
            Next
        End Sub

        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each tableCell As Cell In _cells
                tableCell.RefreshKeyColor(keyColor)
            Next
        End Sub

        Public Sub SetLocationLeft(ByVal newLeft As Integer)
            ' A fixed 4 pixel inset separates the grid from the given left edge.
            Dim leftInset As Integer = 4
            Left = newLeft + leftInset

            ' All rows start at the table's left because they run the full width.
            For Each r In _rows
                r.SetLocationLeft(Left)
            Next

            Dim currentLeft As Integer = Left
            Dim columnWidth As Integer

            Try
                ' With Width 210 and 7 columns each column is 30 wide; with no columns the
                ' exception is caught and the width stays 0.
                columnWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException
            End Try

            ' Columns are placed left to right: with Left 104 and width 30 they start at 104, 134,
            ' 164 and so on up to 284.
            For Each c In _columns
                c.SetLocationLeft(currentLeft)
                currentLeft += columnWidth
            Next

            ' Each cell takes the left edge of its column, found through ColumnIndex, so the
            ' columns must be positioned first.
            For Each tableCell In _cells
                tableCell.SetLocationLeft(_columns(tableCell.ColumnIndex).Left)
            Next
        End Sub

        ''' <summary>
        ''' Unlike SetLocationLeft, no inset is added at the top.
        ''' </summary>
        Public Sub SetLocationTop(ByVal newTop As Integer)
            Top = newTop

            ' Columns run the full height, so they all start at the table's top.
            For Each c In _columns
                c.SetLocationTop(Top)
            Next

            Dim currentTop As Integer = Top
            Dim rowHeight As Integer

            Try
                rowHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException
            End Try

            ' Rows are stacked downward by the row height; a top of 50 with a height of 30 gives
            ' 50, 80, 110 and so on.
            For Each r In _rows
                r.SetLocationTop(currentTop)
                currentTop += rowHeight
            Next

            For Each tableCell In _cells
                ' Cells take their row's top through RowIndex, which is why the rows are
                ' positioned before this loop.
                tableCell.SetLocationTop(_rows(tableCell.RowIndex).Top)
            Next
        End Sub

        ''' <summary>
        ''' Moves the table, its rows, columns and cells by the same relative amount, keeping their
        ''' spacing without recomputing it.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment

            For Each r In _rows
                r.AdjustLocationLeft(leftAdjustment)
            Next

            For Each c In _columns
                c.AdjustLocationLeft(leftAdjustment)
            Next

            For Each tableCell In _cells
                tableCell.AdjustLocationLeft(leftAdjustment)
            Next
        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment

            For Each r In _rows
                r.AdjustLocationTop(topAdjustment)
            Next

            For Each c In _columns
                c.AdjustLocationTop(topAdjustment)
            Next

            For Each tableCell In _cells
                tableCell.AdjustLocationTop(topAdjustment)
            Next
        End Sub

        ''' <summary>
        ''' Only the text colour changes; the font and key colour stay as Refresh set them.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            MyColor = newColor

            For Each tableCell In _cells
                tableCell.Color = newColor
            Next
        End Sub 'ApplyFontColorChange

        ''' <summary>
        ''' Cells are drawn before the lines so the gray fill of blank cells does not cover the grid
        ''' lines. Columns draw their left edges and rows their top edges, and DrawBorder then adds
        ''' the right and bottom edges to close the grid.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each tableCell In _cells
                tableCell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
            Next

            For Each c In _columns
                c.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            For Each r In _rows
                r.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)
        End Sub

        ''' <summary>
        ''' Draws only the right and bottom edges of the table, because the column and row lines
        ''' already supply the left and top edges. Coordinates are scaled by zoom and then shifted
        ''' by the offsets.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            'create pen
            Dim linePen As Pen
            Dim strokeWidth As Single

            'set pen
            strokeWidth = 1 * zoom
            ' Line width grows with zoom, so the grid keeps its proportion at any magnification.
            linePen = New Pen(Color.Black, strokeWidth)
            Dim x1, x2, y1, y2 As Single

            x1 = (Left + Width) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(linePen, x1, y1, x2, y2)

            x1 = (Left) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top + Height) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(linePen, x1, y1, x2, y2)

            'release
            linePen.Dispose()
        End Sub 'DrawBorder

        ''' <summary>
        ''' The copy gets new lists holding clones of each column, row and cell; MemberwiseClone
        ''' alone would leave the copy sharing the original's lists.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim table = DirectCast(MemberwiseClone(), AcrossDownsTable)

            Dim columns = New MyCollections.TCollection(Of Column)
            For Each c In _columns
                columns.Add(DirectCast(c.Clone(), Column))
            Next
            table._columns = columns

            Dim rows = New MyCollections.TCollection(Of Row)
            For Each r In _rows
                rows.Add(DirectCast(r.Clone(), Row))
            Next
            table._rows = rows

            Dim cells = New MyCollections.TCollection(Of Cell)
            For Each tableCell In _cells
                cells.Add(DirectCast(tableCell.Clone(), Cell))
            Next
            table._cells = cells

            Return table
        End Function


        ''' <summary>
        ''' One vertical line of the grid, positioned by its left and top edges and spanning Height.
        ''' </summary>
        Private Class Column
            Implements System.ICloneable

            Private _height As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New MyCollections.TCollection(Of Cell)

            Property Height() As Integer
                Get
                    Return _height
                End Get

                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property
            Property Left() As Integer
                Get
                    Return _left
                End Get

                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property
            Property Top() As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property
            Property Cells() As MyCollections.TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As MyCollections.TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

            Public Sub SetLocationLeft(ByVal newLeft As Integer)
                Left = newLeft
            End Sub

            Public Sub SetLocationTop(ByVal newTop As Integer)
                Top = newTop
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Draws the column's left edge as a vertical line from Top to Top plus Height, scaled
            ''' by zoom and shifted by the offsets.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                'create pen
                Dim linePen As Pen
                Dim strokeWidth As Single

                'set pen
                strokeWidth = 1 * zoom
                linePen = New Pen(Color.Black, strokeWidth)
                Dim x1, x2, y1, y2 As Single

                x1 = (Left) * zoom - offsetLeft
                x2 = (Left) * zoom - offsetLeft
                y1 = (Top) * zoom - offsetTop
                y2 = (Top + Height) * zoom - offsetTop
                graphics.DrawLine(linePen, x1, y1, x2, y2)

                'release
                linePen.Dispose()
            End Sub

            ''' <summary>
            ''' Clones its cell list so the copy does not share the original's list.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim copy = DirectCast(MemberwiseClone(), Column)

                Dim clonedCells = New MyCollections.TCollection(Of Cell)
                For Each currentCell In Me.Cells
                    clonedCells.Add(DirectCast(currentCell.Clone(), Cell))
                Next
                copy.Cells = clonedCells

                Return copy
            End Function
        End Class

        ''' <summary>
        ''' One horizontal line of the grid, positioned by its left and top edges and spanning
        ''' Width.
        ''' </summary>
        Private Class Row
            Implements System.ICloneable

            Private _width As Integer
            Private _left As Integer
            Private _top As Integer
            Private _cells As New MyCollections.TCollection(Of Cell)

            Property Width() As Integer
                Get
                    Return _width
                End Get

                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property
            Property Left() As Integer
                Get
                    Return _left
                End Get
                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property
            Property Top() As Integer
                Get
                    Return _top
                End Get
                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property
            Property Cells() As MyCollections.TCollection(Of Cell)
                Get
                    Return _cells
                End Get
                Set(ByVal value As MyCollections.TCollection(Of Cell))
                    _cells = value
                End Set
            End Property

            Public Sub SetLocationLeft(ByVal newLeft As Integer)
                Left = newLeft
            End Sub

            Public Sub SetLocationTop(ByVal newTop As Integer)
                Top = newTop
            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment
            End Sub

            ''' <summary>
            ''' Draws the row's top edge as a horizontal line from Left to Left plus Width, scaled
            ''' by zoom and shifted by the offsets.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

                'create pen
                Dim linePen As Pen
                Dim strokeWidth As Single

                'set pen
                strokeWidth = 1 * zoom
                linePen = New Pen(Color.Black, strokeWidth)
                Dim x1, x2, y1, y2 As Single

                x1 = (Left) * zoom - offsetLeft
                x2 = (Left + Width) * zoom - offsetLeft
                y1 = (Top) * zoom - offsetTop
                y2 = (Top) * zoom - offsetTop
                graphics.DrawLine(linePen, x1, y1, x2, y2)

                'release
                linePen.Dispose()
            End Sub

            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim copy = DirectCast(MemberwiseClone(), Row)

                Dim clonedCells = New MyCollections.TCollection(Of Cell)
                For Each currentCell In Me.Cells
                    clonedCells.Add(DirectCast(currentCell.Clone(), Cell))
                Next
                copy.Cells = clonedCells

                Return copy
            End Function
        End Class

        ''' <summary>
        ''' One square of the grid: its text, whether it holds an answer, the font and colours to
        ''' draw with, and an optional picture centred in the cell.
        ''' </summary>
        Private Class Cell
            Implements ICloneable

            Private _columnIndex As Integer
            Private _rowIndex As Integer
            Private _width, _height, _left, _top As Integer
            Private _text As String = String.Empty
            ''' <summary>
            ''' Starts as an empty picture; positioning and drawing act on it only once it has an
            ''' Image.
            ''' </summary>
            Private _picture As New Components.XPicture
            Private _font As Font
            Private _color As Color
            Private _keyColor As Color
            Private _answer As Boolean

            Property ColumnIndex() As Integer
                Get
                    Return _columnIndex
                End Get
                Set(ByVal value As Integer)
                    _columnIndex = value
                End Set
            End Property
            Property RowIndex() As Integer
                Get
                    Return _rowIndex
                End Get
                Set(ByVal value As Integer)
                    _rowIndex = value
                End Set
            End Property
            Property Width() As Integer
                Get
                    Return _width
                End Get
                Set(ByVal value As Integer)
                    _width = value
                End Set
            End Property
            Property Height() As Integer
                Get
                    Return _height
                End Get

                Set(ByVal value As Integer)
                    _height = value
                End Set
            End Property

            Property Left() As Integer
                Get
                    Return _left
                End Get

                Set(ByVal value As Integer)
                    _left = value
                End Set
            End Property

            Property Top() As Integer
                Get
                    Return _top
                End Get

                Set(ByVal value As Integer)
                    _top = value
                End Set
            End Property

            Property Text() As String
                Get
                    Return _text
                End Get

                Set(ByVal value As String)
                    _text = value
                End Set
            End Property

            Property Picture() As Components.XPicture
                Get
                    Return _picture
                End Get
                Set(ByVal value As Components.XPicture)
                    _picture = value
                End Set
            End Property

            Property Font() As Font
                Get
                    Return _font
                End Get
                Set(ByVal value As Font)
                    _font = value
                End Set
            End Property

            Property Color() As Color
                Get
                    Return _color
                End Get
                Set(ByVal value As Color)
                    _color = value
                End Set
            End Property
            Property KeyColor() As Color
                Get
                    Return _keyColor
                End Get
                Set(ByVal value As Color)
                    _keyColor = value
                End Set
            End Property

            Property Answer() As Boolean
                Get
                    Return _answer
                End Get
                Set(ByVal value As Boolean)
                    _answer = value
                End Set
            End Property

            ''' <summary>
            ''' Centres the picture horizontally: a cell at left 104 and 30 wide with a 20 wide
            ''' picture puts the picture at 104 plus 15 minus 10, which is 109. Width must already
            ''' be set by Refresh for this to centre correctly.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal newLeft As Integer)
                Left = newLeft

                If Picture.Image IsNot Nothing Then
                    Picture.Left = Me.Left + Me.Width \ 2 - Picture.Width \ 2
                End If
            End Sub

            ''' <summary>
            ''' Centres the picture vertically the same way, using the cell height.
            ''' </summary>
            Public Sub SetLocationTop(ByVal newTop As Integer)
                Top = newTop

                If Picture.Image IsNot Nothing Then
                    Picture.Top = Me.Top + Me.Height \ 2 - Picture.Height \ 2
                End If
            End Sub

            ''' <summary>
            ''' Shifts the picture by the same amount so it keeps its place inside the cell.
            ''' </summary>
            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
                Left += leftAdjustment

                If Picture.Image IsNot Nothing Then
                    Picture.Left += leftAdjustment
                End If
            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
                Top += topAdjustment

                If Picture.Image IsNot Nothing Then
                    Picture.Top += topAdjustment
                End If
            End Sub

            Public Sub Refresh(ByVal newFont As Font, ByVal newColor As Color, ByVal newKeyColor As Color)
                Font = newFont
                Color = newColor
                KeyColor = newKeyColor
            End Sub

            Public Sub RefreshKeyColor(ByVal newKeyColor As Color)
                KeyColor = newKeyColor
            End Sub

            ''' <summary>
            ''' Requires Refresh to have set Font, since a font scaled by zoom is built from it; a
            ''' 12 point font at zoom 1.5 is drawn at 18.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
                If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
                If stringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

                ' Brushes and the scaled font are created on each call and disposed at the end.
                Dim textBrush As New SolidBrush(Color)
                Dim keyBrush As New SolidBrush(KeyColor)
                Dim keyBox As New SolidBrush(Drawing.Color.DarkGray)

                Dim textFont As New Font(Font.Name, Font.Size * zoom, Font.Style)

                Dim rectangleFloat As RectangleF
                rectangleFloat = New RectangleF((Left) * zoom - offsetLeft, (Top) * zoom - offsetTop, Width * zoom, Height * zoom)

                'shade blank cells
                If Text.Trim = String.Empty Then
                    ' Text that is empty or only whitespace counts as blank and is shaded dark
                    ' gray.
                    graphics.FillRectangle(keyBox, rectangleFloat)
                End If
                ' These settings are written onto the caller's StringFormat and stay on it after
                ' the call.
                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                ' Answer text appears only when the key is drawn, and then in the key colour;
                ' other text always appears in the normal colour. A blank answer cell is shaded
                ' either way.
                If Answer Then
                    If drawKey Then
                        'draw the text
                        graphics.DrawString(Text, textFont, keyBrush, rectangleFloat, stringFormat)
                    End If
                Else
                    'draw the text
                    graphics.DrawString(Text, textFont, textBrush, rectangleFloat, stringFormat)
                End If


                If Picture.Image IsNot Nothing Then
                    Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                End If

                'dispose
                textBrush.Dispose()
                keyBrush.Dispose()
                keyBox.Dispose()
                textFont.Dispose()
            End Sub

            ''' <summary>
            ''' The picture is cloned so the copy can be moved without moving the original's
            ''' picture; other reference fields, such as Font, are shared between the two.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim copy = DirectCast(MemberwiseClone(), Cell)
                copy.Picture = DirectCast(Me.Picture.Clone, Components.XPicture)

                Return copy
            End Function
        End Class
    End Class
End Namespace
