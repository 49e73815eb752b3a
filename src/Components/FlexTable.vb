Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.MySystem

Namespace Components
	''' --------------------------------------------------------------------------------
	''' <summary>
	'''     FlexTable holds a collection of columns/rows that contain cells of data.
	'''     Each cell can contain text or a picture
	'''     These generic classes can be used to store any kind of data. In this domain, we'll use it to take a sequence of numbers and hide various cells as answers
	''' </summary>
	''' --------------------------------------------------------------------------------
	Public Class FlexTable
		Implements ICloneable

#Region "Member Variables"


		Private _labelInstructions As XLabel = New XLabel()
		''' <summary>
		''' Build fills these three lists with the same cell objects, so each cell sits in its row,
		''' in its column and in the flat Cells list at once.
		''' </summary>
		Private _columns As New TCollection(Of FlexColumn)()
		Private _rows As New TCollection(Of FlexRow)()
		Private _cells As New TCollection(Of FlexCell)()

		Private _visible As Boolean = True
		Private _width As Integer
		Private _height As Integer
		Private _tableHeight As Integer
		Private _left As Integer
		Private _top As Integer
		Private _myColor As System.Drawing.Color


#End Region

#Region "Methods and Properties"

#Region "Properties"
	Public ReadOnly Property Columns() As TCollection(Of FlexColumn)
		Get
			Return Me._columns
		End Get
	End Property

	Public ReadOnly Property Rows() As TCollection(Of FlexRow)
		Get
			Return Me._rows
		End Get
	End Property

	Public ReadOnly Property Cells() As TCollection(Of FlexCell)
		Get
			Return Me._cells
		End Get
	End Property

	Public Property Visible() As Boolean
		Get
			Return Me._visible
		End Get
		Set
			Me._visible = Value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return Me._width
		End Get
		Set
			Me._width = Value
		End Set
	End Property

	Public Property Height() As Integer
		Get
			Return Me._height
		End Get
		Set
			Me._height = Value
		End Set
	End Property
	Public Property TableHeight() As Integer
		Get
			Return Me._tableHeight
		End Get
		Set
			Me._tableHeight = Value
		End Set
	End Property

	Public Property Left() As Integer
		Get
			Return Me._left
		End Get
		Set
			Me._left = Value
		End Set
	End Property

	Public Property Top() As Integer
		Get
			Return Me._top
		End Get
		Set
			Me._top = Value
		End Set
	End Property

	Public Property MyColor() As System.Drawing.Color
		Get
			Return Me._myColor
		End Get
		Set
			Me._myColor = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Create a flex table with the specified number of columns and rows
	''' </summary>
	''' <param name="numberOfColumns"></param>
	''' <param name="numberOfRows"></param>
	''' <remarks></remarks>
	Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)
		' Build throws away any previous cells. Sizes and positions stay zero until Refresh and
		' SetLocationLeft/Top run. Zero or negative counts leave an empty grid, since the loops
		' never run.
		Dim newCell As FlexCell
		Dim newColumn As FlexColumn
		Dim newRow As FlexRow

		' Clear all existing data
		Columns.Clear()
		Rows.Clear()
		Cells.Clear()

		' Build the columns
		For columnIndex As Integer = 0 To numberOfColumns - 1
			newColumn = New FlexColumn()
			Columns.Add(newColumn)
		Next

		' Build the rows
		For rowIndex As Integer = 0 To numberOfRows - 1
			newRow = New FlexRow()
			Rows.Add(newRow)
		Next

		' Wire the table together
		For rowIndex As Integer = 0 To Rows.Count - 1
			' Cells end up in row-major order, so Cells(row * Columns.Count + column) is the cell
			' at that spot. With 3 columns, row 1 column 2 is Cells(5). Rows(r).Cells(c) only
			' works because each row gets its cells in column order.
			For columnIndex As Integer = 0 To Columns.Count - 1

				' Create a new cell
				newCell = New FlexCell()

				' Set the row/column association
				newCell.RowIndex = rowIndex
				Rows(rowIndex).Cells.Add(newCell)

				newCell.ColumnIndex = columnIndex
				Columns(columnIndex).Cells.Add(newCell)

				' Add the cell to the grid as well
				Cells.Add(newCell)
			Next
		Next

	End Sub


	''' <summary>
	''' Refresh sets sizes only. Call it before SetLocationLeft/Top, which divide Width and
	''' TableHeight and read the label height. For example, 3 columns, 5 rows and cellSize 40 give
	''' Width 120 and TableHeight 200.
	''' </summary>
	Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color, ByVal cellSize As Integer, ByVal instructions As String)
		Dim cellWidth As Integer

		Dim cellHeight As Integer

		MyColor = color
		Me.TableHeight = Rows.Count * cellSize
		Me.Width = Columns.Count * cellSize

		Try
			' Because Width is Columns.Count * cellSize, this always gives cellSize back. With no
			' columns the exception is swallowed and cellWidth stays 0.
			cellWidth = Me.Width \ Columns.Count
		Catch ex As DivideByZeroException
			' do nothing
		End Try

		Try
			cellHeight = Me.TableHeight \ Rows.Count
		Catch ex As DivideByZeroException
			' do nothing
		End Try

		For Each column As FlexColumn In Columns
			column.Width = cellWidth
			column.Height = Me.TableHeight
		Next

		For Each row As FlexRow In Rows
			row.Height = cellHeight
			row.Width = Me.Width
		Next

		For Each cell As FlexCell In Cells
			cell.Width = cellWidth
			cell.Height = cellHeight

			' Refresh each cell
			cell.Refresh(font, color, keyColor)
		Next

		Me._labelInstructions.Text = instructions
		Me._labelInstructions.Font = font
		Me._labelInstructions.Color = color
		Me._labelInstructions.CalculateDimensions()

		' The 2 matches the gap SetLocationTop leaves under a non-blank label. With a label height
		' of 18, Height is 200 + 18 + 2 = 220. The label height is counted here even when its text
		' is blank.
		Me.Height = Me.TableHeight + Me._labelInstructions.Height + 2

	End Sub

	Public Sub ApplyHints(ByVal hints As Hints)
		Dim counter As Integer
		counter = 0
		' Row 0 and column 0 are never changed. Hints are read column by column, top to bottom, so
		' hints needs at least (Columns.Count - 1) * (Rows.Count - 1) items, which is 12 for 4
		' columns by 5 rows.
		For columnIndex As Integer = 1 To Columns.Count - 1
			For rowIndex As Integer = 1 To Rows.Count - 1
				' An active hint shows the cell, and an inactive one hides it as an answer.
				If hints.Items(counter).Active Then
					Rows(rowIndex).Cells(columnIndex).Answer = False
				Else
					Rows(rowIndex).Cells(columnIndex).Answer = True
				End If
				counter = counter + 1
			Next
		Next
	End Sub

	Public Sub ApplyCountingHints(ByVal hints As Hints)
		Dim counter As Integer
		counter = 0
		' This works like ApplyHints but covers every cell, so hints needs Columns.Count *
		' Rows.Count items.
		For columnIndex As Integer = 0 To Columns.Count - 1
			For rowIndex As Integer = 0 To Rows.Count - 1
				If hints.Items(counter).Active Then
					Rows(rowIndex).Cells(columnIndex).Answer = False
				Else
					Rows(rowIndex).Cells(columnIndex).Answer = True
				End If
				counter = counter + 1
			Next
		Next
	End Sub

	Public Sub RefreshKeyColor(ByVal keyColor As Drawing.Color)
		'Loop through each cell and set the key color
		For Each cell As FlexCell In Cells
			cell.RefreshKeyColor(keyColor)
		Next
	End Sub

	''' <summary>
	''' This changes the origin of the table and applies an offset to each cell.
	''' </summary>
	''' <param name="left">This is the new origin</param>
	''' <remarks></remarks>
	Public Sub SetLocationLeft(ByVal left As Integer)
		Dim offsetX As Integer = 4
		Dim xLocation As Integer
		Dim columnWidth As Integer

		' The grid sits 4 units right of left, while the instructions label stays at left itself.
		Me.Left = left + offsetX

		' Set the origin of each row
		For Each row As FlexRow In Rows
			row.SetLocationLeft(Me.Left)
		Next

		' Set the origin of each column
		xLocation = Me.Left
		Try
			columnWidth = Width \ Columns.Count
		Catch ex As DivideByZeroException
			' do nothing
		End Try

		' Columns must be placed before the cells, which copy Columns(cell.ColumnIndex).Left. For
		' example, left 10, Width 120 and 3 columns give column lefts 14, 54 and 94.
		For Each column As FlexColumn In Columns
			column.SetLocationLeft(xLocation)
			xLocation += columnWidth
		Next

		' Set each cells position
		For Each cell As FlexCell In Cells
			' Apply the new column location to each cell
			cell.SetLocationLeft(Columns(cell.ColumnIndex).Left)
		Next

		_labelInstructions.Left = left

	End Sub

	''' <summary>
	''' this changes the origin of the table and applies an offset to each cell
	''' </summary>
	''' <param name="top">This is the new origin</param>
	''' <remarks></remarks>
	Public Sub SetLocationTop(ByVal top As Integer)
		Dim yLocation As Integer = top
		Dim rowHeight As Integer

		'Set the origin of the label
		_labelInstructions.Top = yLocation
		' The table only moves down by the label height + 2 when the text is not blank. A blank
		' label shares its top with the table.
		If _labelInstructions.Text.Trim <> String.Empty Then
			'If no label draw, move down, otherwise move table down a line
			yLocation += _labelInstructions.Height + 2
		End If
		Me.Top = yLocation

		' Set the origin of each column
		For Each column As FlexColumn In Columns
			column.SetLocationTop(yLocation)
		Next

		' Set the origin of each row
		Try
			rowHeight = TableHeight \ Rows.Count
		Catch ex As DivideByZeroException
			' do nothing
		End Try
		' Rows must be placed before the cells, which copy Rows(cell.RowIndex).Top. With top 50, a
		' label height of 18 and rowHeight 40, the rows start at 70, 110, 150 and so on.
		For Each row As FlexRow In Rows
			row.SetLocationTop(yLocation)
			yLocation += rowHeight
		Next

		' Set each cells position
		For Each cell As FlexCell In Cells
			' Apply the new row location to each cell
			cell.SetLocationTop(Rows(cell.RowIndex).Top)
		Next

	End Sub

	Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		' This shifts every part by the same amount, label included, without recomputing from
		' sizes, so the current layout is kept. SetLocationLeft rebuilds positions from Width
		' instead.
		Me.Left += leftAdjustment

		'Adjust columns and rows
		For Each row As FlexRow In Rows
			row.AdjustLocationLeft(leftAdjustment)
		Next

		For Each column As FlexColumn In Columns
			column.AdjustLocationLeft(leftAdjustment)
		Next

		For Each cell As FlexCell In Cells
			cell.AdjustLocationLeft(leftAdjustment)
		Next

		Me._labelInstructions.Left += leftAdjustment
	End Sub

	Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		' This shifts every part by the same amount, keeping the layout. SetLocationTop recomputes
		' from TableHeight and the label instead.
		Me.Top += topAdjustment

		'Adjust columns and rows
		For Each row As FlexRow In Rows
			row.AdjustLocationTop(topAdjustment)
		Next

		For Each column As FlexColumn In Columns
			column.AdjustLocationTop(topAdjustment)
		Next

		For Each cell As FlexCell In Cells
			cell.AdjustLocationTop(topAdjustment)
		Next

		Me._labelInstructions.Top += topAdjustment
	End Sub

	Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
		' KeyColor is left alone, so answer cells keep their key colour.
		Me.MyColor = newColor
		For Each cell As FlexCell In Cells
			cell.Color = newColor
		Next
		Me._labelInstructions.Color = newColor
	End Sub

	Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
		' Columns draw only their left edges and rows only their top edges. DrawBorder adds the
		' right and bottom lines that close the grid. All lines are drawn before any cell text.
		For Each column As FlexColumn In Columns
			column.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next

		For Each row As FlexRow In Rows
			row.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next

		For Each cell As FlexCell In Cells
			cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
		Next
		' The label is drawn after the cells with the same stringFormat, which FlexCell.Draw has
		' already set to centred.
		If _labelInstructions.Text.Trim <> String.Empty Then
			_labelInstructions.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
		End If

		Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)

	End Sub

	Public Sub DrawBorder(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
		If graphics Is Nothing Then
			Throw New ArgumentNullException("graphics")
		End If

		Dim borderPen As Drawing.Pen
		Dim borderWidth As Single

		' New pen object for drawing - draw black lines
		borderWidth = 1 * zoom
		borderPen = New System.Drawing.Pen(System.Drawing.Color.Black, borderWidth)

		'Draw last right line first
		Dim x1, y1, x2, y2 As Single
		' Logical values are scaled by zoom and then the device offset is taken off. Left 14,
		' Width 120, zoom 2 and offsetLeft 10 give x = 258.
		x1 = (Me.Left + Me.Width) * zoom - offsetLeft
		x2 = (Me.Left + Me.Width) * zoom - offsetLeft
		y1 = (Me.Top) * zoom - offsetTop
		y2 = (Me.Top + Me.TableHeight) * zoom - offsetTop
		graphics.DrawLine(borderPen, x1, y1, x2, y2)

		'Draw last bottom line
		x1 = (Me.Left) * zoom - offsetLeft
		x2 = (Me.Left + Me.Width) * zoom - offsetLeft
		y1 = (Me.Top + Me.TableHeight) * zoom - offsetTop
		y2 = (Me.Top + Me.TableHeight) * zoom - offsetTop
		graphics.DrawLine(borderPen, x1, y1, x2, y2)

		borderPen.Dispose()
	End Sub


#Region "Clone"

	''' ----------------------------------------------------------------------------------------------------
	''' <summary>
	'''     Creates a deep copy of the current M.R.S. object.
	'''     A new instance.
	'''     Needed for undo/redo functionality.
	''' </summary>
	''' ----------------------------------------------------------------------------------------------------
	Public Function Clone() As Object Implements ICloneable.Clone
		'This call performs a shallow copy of all of the primitive value 
		'type members and all of the System.String object member variables. 
		'These data types are immutable, so we don't need to create a clone
		'of the actual object.
		Dim cloneFlexTable As FlexTable = CType(MemberwiseClone(), FlexTable)

		' Clone the cells, columns and rows
		cloneFlexTable._columns = CType(Columns.Clone(), TCollection(Of FlexColumn))
		cloneFlexTable._rows = CType(Rows.Clone(), TCollection(Of FlexRow))
		cloneFlexTable._cells = CType(Cells.Clone(), TCollection(Of FlexCell))

		' Refill the cloned rows and columns with the cloned cells, so all three lists share them
		For Each row As FlexRow In cloneFlexTable._rows
			row.Cells.Clear()
		Next
		For Each column As FlexColumn In cloneFlexTable._columns
			column.Cells.Clear()
		Next
		For Each cell As FlexCell In cloneFlexTable._cells
			cloneFlexTable._rows(cell.RowIndex).Cells.Add(cell)
			cloneFlexTable._columns(cell.ColumnIndex).Cells.Add(cell)
		Next

		'Clone all the objects that this object  contains.
		cloneFlexTable._labelInstructions = CType(_labelInstructions.Clone(), XLabel)

		' All four reference fields are replaced above. A field left out would be shared between
		' the live table and the undo copy.
		Return cloneFlexTable
	End Function


#End Region

#End Region
	End Class
End Namespace
