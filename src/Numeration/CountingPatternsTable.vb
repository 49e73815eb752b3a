' Lays out and draws a rectangular grid of text cells with optional pictures, scaled by a zoom
' factor and shifted by scroll offsets. Build creates the columns, rows and cells, and each cell
' is held at once by its row, its column and the flat _cells list. ApplyValues fills the cell
' text, and ApplyHints or ApplyCountingHints decide which cells count as key entries. Refresh sets
' sizes, fonts and colors, and it has to run before SetLocationLeft and SetLocationTop, because
' those split Width and Height into per-column and per-row steps. Draw then renders the grid
' lines, the cell text and the outer border, and Clone deep-copies everything and re-links the
' shared cells.
Option Explicit On
Option Strict On
Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Numeration

    Public Class CountingPatternsTable : Implements ICloneable

        ''' <summary>
        ''' After Build, all three lists hold the same Cell objects. _cells is in row-major order,
        ''' so cell (r, c) sits at index r * column count + c.
        ''' </summary>
        Private _columns As New TCollection(Of Column)
        Private _rows As New TCollection(Of Row)
        Private _cells As New TCollection(Of Cell)


        Public Property Visible() As Boolean = True

        ''' <summary>
        ''' Only Refresh sets Width and Height, as column count and row count times cellSize.
        ''' SetLocationLeft and SetLocationTop read them, so the positions they compute depend on
        ''' Refresh having run.
        ''' </summary>
        Public Property Width() As Integer
        Public Property Height() As Integer
        Public Property Left() As Integer
        Public Property Top() As Integer
        Public Property MyColor() As Color

        ''' <summary>
        ''' Clears all three lists first, so a rebuild never appends to an old grid. With zero
        ''' columns or zero rows, the nested loop adds no cells. For example, 3 columns and 2 rows
        ''' give 6 cells, created in the order (0,0), (0,1), (0,2), (1,0), (1,1), (1,2).
        ''' </summary>
        Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)

            _columns.Clear()
            _rows.Clear()
            _cells.Clear()

            Dim cell As Cell
            Dim column As Column
            Dim cIndex As Integer
            Dim rIndex As Integer
            Dim row As Row

            'columns
            For index As Integer = 0 To numberOfColumns - 1
                column = New Column()
                _columns.Add(column)
            Next

            'rows
            For index As Integer = 0 To numberOfRows - 1
                row = New Row()
                _rows.Add(row)
            Next

            'cells
            For rIndex = 0 To _rows.Count - 1
                For cIndex = 0 To _columns.Count - 1

                    ' Each cell goes into its row, its column and _cells, so a change made through
                    ' any one list shows in the others. Clone rebuilds this same sharing.
                    cell = New Cell
                    cell.RowIndex = rIndex
                    _rows(rIndex).Cells.Add(cell)
                    cell.ColumnIndex = cIndex
                    _columns(cIndex).Cells.Add(cell)
                    _cells.Add(cell)

                Next
            Next

        End Sub

        ''' <summary>
        ''' Values are placed in _cells order, which is row by row: with 3 columns, values(4) lands
        ''' at row 1, column 1. Each filled cell is marked Answer. Cells past values.Count keep
        ''' their earlier text and Answer.
        ''' </summary>
        Public Sub ApplyValues(ByVal values As TCollection(Of Integer))

            For index As Integer = 0 To values.Count - 1

                _cells(index).Text = Math.Utilities.NumberToCurrentCultureFormat(values(index))
                _cells(index).Answer = True

            Next

        End Sub

        ''' <summary>
        ''' Every cell becomes a cellSize square: Width is column count times cellSize, so Width \
        ''' column count gives back cellSize. Column heights and row widths are set to the full
        ''' table so their lines span the grid. Font and colors are only stored on the cells here,
        ''' and Draw reads them later.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

            MyColor = color
            Height = _rows.Count * cellSize
            Width = _columns.Count * cellSize
            Dim cellWidth As Integer
            ' With no columns, Integer division by zero raises DivideByZeroException. Catching it
            ' leaves cellWidth at 0, so an empty table still refreshes.
            Try
                cellWidth = Width \ _columns.Count
            Catch ex As DivideByZeroException
                ' Do Nothing
            End Try

            Dim cellHeight As Integer
            Try
                cellHeight = Height \ _rows.Count
            Catch ex As DivideByZeroException
                ' Do Nothing
            End Try

            For Each column As Column In _columns
                column.Height = Height
            Next

            For Each row As Row In _rows
                row.Width = Width
            Next

            For Each cell As Cell In _cells

                cell.Width = cellWidth
                cell.Height = cellHeight
                cell.Refresh(font, color, keyColor)

            Next

        End Sub


        ''' <summary>
        ''' Walks the grid column by column, unlike ApplyValues, so hint k maps to column k \ row
        ''' count and row k Mod row count. With 2 rows, hint 3 is column 1, row 1. An active hint
        ''' clears Answer, so that cell's text is always drawn in its normal color; an inactive hint
        ''' sets Answer. Cells past the end of hints.Items are left unchanged while counter keeps
        ''' advancing.
        ''' </summary>
        Public Sub ApplyHints(ByVal hints As MySystem.Hints)

            Dim counter As Integer
            For cIndex As Integer = 0 To _columns.Count - 1
                For rIndex As Integer = 0 To _rows.Count - 1

                    If hints.Items.Count > counter Then
                        If hints.Items(counter).Active Then
                            _rows(rIndex).Cells(cIndex).Answer = False
                        Else
                            _rows(rIndex).Cells(cIndex).Answer = True
                        End If
                    End If

                    counter += 1
                Next
            Next

        End Sub

        ''' <summary>
        ''' Uses the same column-by-column mapping and the same Answer rule as ApplyHints.
        ''' </summary>
        Public Sub ApplyCountingHints(ByVal hints As MySystem.Hints)

            Dim counter As Integer
            For cIndex As Integer = 0 To _columns.Count - 1
                For rIndex As Integer = 0 To _rows.Count - 1

                    If hints.Items.Count > counter Then
                        If hints.Items(counter).Active Then
                            _rows(rIndex).Cells(cIndex).Answer = False
                        Else
                            _rows(rIndex).Cells(cIndex).Answer = True
                        End If
                    End If

                    counter += 1
                Next
            Next

        End Sub

        ''' <summary>
        ''' Changes only the key color and keeps the font and normal color from the last Refresh.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)

            For Each cell As Cell In _cells

                cell.RefreshKeyColor(keyColor)

            Next

        End Sub

        ''' <summary>
        ''' Places the table 4 units right of the given left, puts the columns side by side
        ''' cellWidth apart, and moves each cell to its column's left. Example: left 10, Width 90
        ''' and 3 columns give Me.Left 14 and column lefts 14, 44 and 74. If Width is still 0,
        ''' cellWidth is 0 and every column gets the same left.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer)

            Dim temp As Integer
            temp = 4
            Me.Left = left + temp

            For Each row As Row In _rows
                row.SetLocationLeft(Me.Left)
            Next

            Dim cellLeft As Integer = Me.Left
            Dim cellWidth As Integer
            Try
                cellWidth = Me.Width \ _columns.Count
            Catch ex As DivideByZeroException
                ' Do Nothing
            End Try


            For Each column As Column In _columns
                column.SetLocationLeft(cellLeft)
                cellLeft += cellWidth
            Next

            ' Each cell takes its column's left rather than a running sum, found through the
            ' ColumnIndex set by Build.
            For Each cell As Cell In _cells
                cell.SetLocationLeft(_columns(cell.ColumnIndex).Left)
            Next

        End Sub

        ''' <summary>
        ''' Unlike SetLocationLeft, this adds no margin. Rows are stacked cellHeight apart starting
        ''' at Me.Top, and each cell takes its row's top. With Top 20, Height 60 and 2 rows, the
        ''' rows start at 20 and 50.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)

            Me.Top = top

            For Each column As Column In _columns
                column.SetLocationTop(Me.Top)
            Next

            Dim cellTop As Integer = Me.Top
            Dim cellHeight As Integer
            Try
                cellHeight = Me.Height \ _rows.Count
            Catch ex As DivideByZeroException
                ' Do Nothing
            End Try

            For Each row As Row In _rows
                row.SetLocationTop(cellTop)
                cellTop += cellHeight
            Next

            For Each cell As Cell In _cells
                cell.SetLocationTop(_rows(cell.RowIndex).Top)
            Next

        End Sub

        ''' <summary>
        ''' Moves the table and every row, column and cell by the same amount, so their spacing
        ''' stays as it was. Nothing is recomputed from Width or Height.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

            Me.Left += leftAdjustment

            For Each row As Row In _rows
                row.AdjustLocationLeft(leftAdjustment)
            Next

            For Each column As Column In _columns
                column.AdjustLocationLeft(leftAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationLeft(leftAdjustment)
            Next

        End Sub

        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

            Me.Top += topAdjustment

            For Each row As Row In _rows
                row.AdjustLocationTop(topAdjustment)
            Next

            For Each column As Column In _columns
                column.AdjustLocationTop(topAdjustment)
            Next

            For Each cell As Cell In _cells
                cell.AdjustLocationTop(topAdjustment)
            Next

        End Sub

        ''' <summary>
        ''' Updates only the normal text color; the key color and font stay as they were.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)

            MyColor = newColor

            For Each cell As Cell In _cells
                cell.Color = newColor
            Next

        End Sub

        ''' <summary>
        ''' Columns draw only their left line and rows only their top line, so DrawBorder adds the
        ''' right and bottom edges to close the grid. Every screen position is the stored value
        ''' times zoom minus the offset: Left 14, zoom 2 and offsetLeft 10 give x = 18.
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

            DrawBorder(graphics, offsetLeft, offsetTop, zoom)

        End Sub

        ''' <summary>
        ''' Returns without drawing when graphics is Nothing, whereas Cell.Draw throws in that case.
        ''' The pen width scales with zoom, so lines keep their thickness relative to the grid.
        ''' </summary>
        Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

            If graphics Is Nothing Then Exit Sub

            Dim pen As Pen

            'pen
            Dim penWidth As Single
            penWidth = 1.0F * zoom
            pen = New Pen(Color.Black, penWidth)

            Dim x1 As Single
            Dim y1 As Single
            Dim x2 As Single
            Dim y2 As Single

            'border: right
            x1 = (Left + Width) * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = Top * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            'border: bottom
            x1 = Left * zoom - offsetLeft
            x2 = (Left + Width) * zoom - offsetLeft
            y1 = (Top + Height) * zoom - offsetTop
            y2 = (Top + Height) * zoom - offsetTop
            graphics.DrawLine(pen, x1, y1, x2, y2)

            pen.Dispose()

        End Sub


        ''' <summary>
        ''' Clones this object's values.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' MemberwiseClone copies the size, position and color but shares the collection
            ' references, so each collection is replaced with a new one below.
            Dim newInstance As CountingPatternsTable = CType(Me.MemberwiseClone(), CountingPatternsTable)

            'Create new _columns and add clones of the old object to new object._columns
            Dim newColumns As New TCollection(Of Column)
            For Each column As Column In _columns
                newColumns.Add(CType(column.Clone(), Column))
            Next
            newInstance._columns = newColumns

            'Create new _rows and add clones of the old object to new object._rows
            Dim newRows As New TCollection(Of Row)
            For Each row As Row In _rows
                newRows.Add(CType(row.Clone(), Row))
            Next
            newInstance._rows = newRows

            Dim newCells As New TCollection(Of Cell)
            For Each cell As Cell In _cells
                newCells.Add(CType(cell.Clone(), Cell))
            Next
            newInstance._cells = newCells

            ' Rows and columns share the cloned cells in _cells, as Build arranges them.
            For Each row As Row In newRows
                ' Row.Clone and Column.Clone give each row and column its own cell copies,
                ' separate from newCells. These lists are emptied and refilled through each cell's
                ' RowIndex and ColumnIndex, so rows, columns and _cells again share one set of
                ' cells.
                row.Cells = New TCollection(Of Cell)
            Next
            For Each column As Column In newColumns
                column.Cells = New TCollection(Of Cell)
            Next
            For Each cell As Cell In newCells
                newRows(cell.RowIndex).Cells.Add(cell)
                newColumns(cell.ColumnIndex).Cells.Add(cell)
            Next

            Return newInstance

        End Function


        ''' <summary>
        ''' Holds one grid column's left position and full height; it draws only its own left edge.
        ''' </summary>
        Friend Class Column : Implements ICloneable

            Public Property Height() As Integer
            Public Property Left() As Integer
            Public Property Top() As Integer
            ''' <summary>
            ''' Build fills this with the column's cells in row order.
            ''' </summary>
            Public Property Cells() As New TCollection(Of Cell)

            Public Sub SetLocationLeft(ByVal left As Integer)

                Me.Left = left

            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)

                Me.Top = top

            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

                Me.Left += leftAdjustment

            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

                Me.Top += topAdjustment

            End Sub

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

                Dim pen As Pen

                'pen
                Dim penWidth As Single
                penWidth = 1.0F * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single

                'border: left
                x1 = Left * zoom - offsetLeft
                x2 = Left * zoom - offsetLeft
                y1 = Top * zoom - offsetTop
                y2 = (Top + Height) * zoom - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()

            End Sub

            ''' <summary>
            ''' Deep-copies the cells, so a cloned column shares no cells with the source.
            ''' CountingPatternsTable.Clone replaces this list afterwards.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone

                Dim copy As Column = CType(Me.MemberwiseClone(), Column)

                Dim newCells As New TCollection(Of Cell)
                For Each cell As Cell In Cells
                    newCells.Add(CType(cell.Clone(), Cell))
                Next
                copy.Cells = newCells

                Return copy

            End Function

        End Class

        ''' <summary>
        ''' Holds one grid row's top position and full width; it draws only its own top edge.
        ''' </summary>
        Friend Class Row : Implements ICloneable

            Public Property Width() As Integer
            Public Property Left() As Integer
            Public Property Top() As Integer
            ''' <summary>
            ''' Build fills this with the row's cells in column order.
            ''' </summary>
            Public Property Cells() As New TCollection(Of Cell)

            Public Sub SetLocationLeft(ByVal left As Integer)

                Me.Left = left

            End Sub

            Public Sub SetLocationTop(ByVal top As Integer)

                Me.Top = top

            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

                Me.Left += leftAdjustment

            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

                Me.Top += topAdjustment

            End Sub

            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

                Dim pen As Pen

                'pen
                Dim penWidth As Single
                penWidth = 1.0F * zoom
                pen = New Pen(Color.Black, penWidth)

                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single

                'border: top
                x1 = Left * zoom - offsetLeft
                x2 = (Left + Width) * zoom - offsetLeft
                y1 = Top * zoom - offsetTop
                y2 = Top * zoom - offsetTop
                graphics.DrawLine(pen, x1, y1, x2, y2)

                pen.Dispose()

            End Sub

            Public Function Clone() As Object Implements System.ICloneable.Clone

                Dim copy As Row = CType(Me.MemberwiseClone(), Row)

                Dim newCells As New TCollection(Of Cell)
                For Each cell As Cell In Cells
                    newCells.Add(CType(cell.Clone(), Cell))
                Next
                copy.Cells = newCells

                Return copy

            End Function

        End Class

        ''' <summary>
        ''' ColumnIndex and RowIndex record the cell's place from Build. The table uses them to find
        ''' the owning column and row when placing and cloning.
        ''' </summary>
        Friend Class Cell : Implements ICloneable

            Public Property ColumnIndex() As Integer
            Public Property RowIndex() As Integer

            Public Property Width() As Integer
            Public Property Height() As Integer
            Public Property Left() As Integer
            Public Property Top() As Integer

            Public Property Text() As String = String.Empty
            Public Property Picture() As New Components.XPicture
            Public Property Font() As Font
            Public Property Color() As Color
            Public Property KeyColor() As Color

            ''' <summary>
            ''' When True, Draw shows the text only if drawKey is True, and then in KeyColor.
            ''' </summary>
            Public Property Answer() As Boolean

            ''' <summary>
            ''' Keeps a picture centered horizontally in the cell: with Left 14, Width 30 and
            ''' picture width 10, the picture's left is 24. This uses Width, so Refresh has to have
            ''' set it first.
            ''' </summary>
            Public Sub SetLocationLeft(ByVal left As Integer)

                Me.Left = left

                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Left = Me.Left + Me.Width \ 2 - Me.Picture.Width \ 2
                End If

            End Sub

            ''' <summary>
            ''' Centers the picture vertically in the same way, using Height.
            ''' </summary>
            Public Sub SetLocationTop(ByVal top As Integer)

                Me.Top = top

                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Top = Me.Top + Me.Height \ 2 - Me.Picture.Height \ 2
                End If

            End Sub

            Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

                Me.Left += leftAdjustment
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Left += leftAdjustment
                End If

            End Sub

            Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

                Me.Top += topAdjustment
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Top += topAdjustment
                End If

            End Sub

            Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

                Me.Font = font
                Me.Color = color
                Me.KeyColor = keyColor

            End Sub

            Public Sub RefreshKeyColor(ByVal keyColor As Color)

                Me.KeyColor = keyColor

            End Sub

            ''' <summary>
            ''' The font size is multiplied by zoom so the text scales with the grid. Font is read
            ''' here, so it must already be set through Refresh. The caller's stringFormat is set to
            ''' center both ways and stays changed after the call.
            ''' </summary>
            Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

                If graphics Is Nothing Then
                    Throw New ArgumentNullException("graphics")
                End If

                If stringFormat Is Nothing Then
                    Throw New ArgumentNullException("stringFormat")
                End If

                Dim brush As Brush
                Dim keyBrush As Brush
                brush = New SolidBrush(Me.Color)
                keyBrush = New SolidBrush(Me.KeyColor)

                Dim drawFont As Font
                drawFont = New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

                Dim rectangleF As RectangleF
                Dim x As Single = Me.Left * zoom - offsetLeft
                Dim y As Single = Me.Top * zoom - offsetTop
                Dim rectWidth As Single = Me.Width * zoom
                Dim rectHeight As Single = Me.Height * zoom
                rectangleF = New RectangleF(x, y, rectWidth, rectHeight)

                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                ' Answer cells appear only when drawKey is True, in the key color. All other cells
                ' are always drawn in the normal color.
                If Me.Answer Then
                    If drawKey Then
                        graphics.DrawString(Me.Text, drawFont, keyBrush, rectangleF, stringFormat)
                    End If
                Else
                    graphics.DrawString(Me.Text, drawFont, brush, rectangleF, stringFormat)
                End If

                ' The picture is drawn whatever Answer is.
                If Not Me.Picture.Image Is Nothing Then
                    Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
                End If

                brush.Dispose()
                keyBrush.Dispose()
                drawFont.Dispose()

            End Sub

            ''' <summary>
            ''' MemberwiseClone shares the Font reference. Picture is cloned so that moving the
            ''' copy's picture leaves the original's in place.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone

                Dim copy As Cell = CType(Me.MemberwiseClone(), Cell)

                copy.Picture = CType(Me.Picture.Clone(), Components.XPicture)

                Return copy

            End Function

        End Class

    End Class

End Namespace
