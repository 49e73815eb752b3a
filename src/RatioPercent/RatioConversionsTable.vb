' Lays out and paints a grid of ratio conversions: a stub column of index values, then ratio,
' fraction, percent and decimal columns under a header row. Build creates the row, column and cell
' objects and links each cell into its row's list, its column's list and the flat cell list, so
' all three hold the same objects. ApplyItems then fills in text and answer flags from ratio
' values. Refresh must run before the location methods and before Draw, because it sets the widths
' and heights they stack positions from and the font that cell drawing reads. Draw paints the
' column and row rules, then cell text and pictures, then the right and bottom edges.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Components

Namespace RatioPercent
Public Class RatioConversionsTable
	Implements ICloneable


#Region "Declarations"

	''' <summary>
	''' Flat list of every cell, holding the same Cell objects as the rows' and columns' lists;
	''' ApplyItems writes through the rows while Refresh and Draw go through this list, so Build and
	''' Clone must keep them in step.
	''' </summary>
	Private _columns As New TCollection(Of Column)
	Private _rows As New TCollection(Of Row)
	Private _cells As New TCollection(Of Cell)
	Private _visible As Boolean = True
	Private _width As Integer
	Private _height As Integer
	Private _left As Integer
	Private _top As Integer
	''' <summary>
	''' Set by Refresh and ApplyFontColorChange to the text color most recently applied.
	''' </summary>
	Private _myColor As Color

#End Region 'Declarations

#Region "Properties"

	Public Property Visible() As Boolean
		Get
			Return Me._visible
		End Get
		Set(ByVal Value As Boolean)
			Me._visible = Value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return Me._width
		End Get
		Set(ByVal Value As Integer)
			Me._width = Value
		End Set
	End Property

	Public Property Height() As Integer
		Get
			Return Me._height
		End Get
		Set(ByVal Value As Integer)
			Me._height = Value
		End Set
	End Property

	Public Property Left() As Integer
		Get
			Return Me._left
		End Get
		Set(ByVal Value As Integer)
			Me._left = Value
		End Set
	End Property

	Public Property Top() As Integer
		Get
			Return Me._top
		End Get
		Set(ByVal Value As Integer)
			Me._top = Value
		End Set
	End Property

	Public Property MyColor() As Color
		Get
			Return Me._myColor
		End Get
		Set(ByVal Value As Color)
			Me._myColor = Value
		End Set
	End Property

#End Region 'Properties 

#Region "Methods"

	''' <summary>
	''' A vertical band of the grid that draws only its left rule, so neighbouring columns share one
	''' line and the table's right edge comes from DrawBorder.
	''' </summary>
	Private Class Column
		Implements ICloneable

		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _cells As New TCollection(Of Cell)

		Public Property Width() As Integer
			Get
				Return Me._width
			End Get
			Set(ByVal Value As Integer)
				Me._width = Value
			End Set
		End Property

		Public Property Height() As Integer
			Get
				Return Me._height
			End Get
			Set(ByVal Value As Integer)
				Me._height = Value
			End Set
		End Property

		Public Property Left() As Integer
			Get
				Return Me._left
			End Get
			Set(ByVal Value As Integer)
				Me._left = Value
			End Set
		End Property

		Public Property Top() As Integer
			Get
				Return Me._top
			End Get
			Set(ByVal Value As Integer)
				Me._top = Value
			End Set
		End Property

		Public Property Cells() As TCollection(Of Cell)
			Get
				Return _cells
			End Get
			Set(ByVal Value As TCollection(Of Cell))
				_cells = Value
			End Set
		End Property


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

			If graphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			End If


			' The pen width scales with zoom, so at zoom 1.5 the rule is 1.5 units wide.
			Dim borderWidth As Single = 1 * zoom
			Dim borderPen As New Pen(Color.Black, borderWidth)


			' Model coordinates are scaled by zoom and then shifted by the scroll offset: Left 74
			' at zoom 2 with offsetLeft 20 lands at x 128. Equal start and end x give a vertical
			' line from Top to Top + Height.
			Dim startX As Single = (Me.Left) * zoom - offsetLeft
			Dim endX As Single = (Me.Left) * zoom - offsetLeft
			Dim startY As Single = Me.Top * zoom - offsetTop
			Dim endY As Single = (Me.Top + Me.Height) * zoom - offsetTop

			graphics.DrawLine(borderPen, startX, startY, endX, endY)


			borderPen.Dispose()
		End Sub


		''' <summary>
		''' MemberwiseClone alone would leave the copy sharing this column's cell list, so each cell
		''' is cloned into a fresh list; the table's Clone later swaps these copies for cells that
		''' are shared with the rows.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Dim column As Column = CType(Me.MemberwiseClone, Column)

			Dim cloneCells As New TCollection(Of Cell)

			For Each cell As Cell In Me.Cells
				cloneCells.Add(CType(cell.Clone, Cell))
			Next cell


			column.Cells = cloneCells

			Return column

		End Function


	End Class 'Column

	''' <summary>
	''' A horizontal band with no height of its own; it draws only its top rule across its width and
	''' leaves the table's bottom edge to DrawBorder.
	''' </summary>
	Private Class Row
		Implements ICloneable

		Private _width As Integer
		Private _left As Integer
		Private _top As Integer
		Private _cells As New TCollection(Of Cell)

		Public Property Width() As Integer
			Get
				Return Me._width
			End Get
			Set(ByVal Value As Integer)
				Me._width = Value
			End Set
		End Property

		Public Property Left() As Integer
			Get
				Return Me._left
			End Get
			Set(ByVal Value As Integer)
				Me._left = Value
			End Set
		End Property

		Public Property Top() As Integer
			Get
				Return Me._top
			End Get
			Set(ByVal Value As Integer)
				Me._top = Value
			End Set
		End Property

		Public Property Cells() As TCollection(Of Cell)
			Get
				Return _cells
			End Get
			Set(ByVal Value As TCollection(Of Cell))
				_cells = Value
			End Set
		End Property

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

			If graphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			End If


			Dim borderWidth As Single = 1 * zoom
			Dim borderPen As New Pen(Color.Black, borderWidth)


			' Equal start and end y give a horizontal line at Top, running from Left to Left +
			' Width in zoomed, offset coordinates.
			Dim startX As Single = (Me.Left) * zoom - offsetLeft
			Dim endX As Single = (Me.Left + Me.Width) * zoom - offsetLeft
			Dim startY As Single = Me.Top * zoom - offsetTop
			Dim endY As Single = Me.Top * zoom - offsetTop

			graphics.DrawLine(borderPen, startX, startY, endX, endY)


			borderPen.Dispose()
		End Sub

		Public Function Clone() As Object Implements ICloneable.Clone
			Dim row As Row = CType(Me.MemberwiseClone, Row)

			Dim cloneCells As New TCollection(Of Cell)

			For Each cell As Cell In Me.Cells
				cloneCells.Add(CType(cell.Clone, Cell))
			Next cell


			row.Cells = cloneCells

			Return row

		End Function


	End Class 'Row

	''' <summary>
	''' One grid cell holding text, an optional picture and its row and column positions; a cell
	''' whose Answer flag is set is drawn only when the key is requested.
	''' </summary>
	Private Class Cell
		Implements ICloneable

		''' <summary>
		''' These are the cell's positions in the rows and columns lists. Refresh, the location
		''' methods and Clone use them to look up the owning row and column, so they must match what
		''' Build assigned.
		''' </summary>
		Private _columnIndex As Integer
		Private _rowIndex As Integer
		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _text As String = String.Empty
		Private _picture As New XPicture
		Private _font As Font
		Private _color As Color
		Private _keyColor As Color
		Private _answer As Boolean

		Public Property ColumnIndex() As Integer
			Get
				Return Me._columnIndex
			End Get
			Set(ByVal Value As Integer)
				Me._columnIndex = Value
			End Set
		End Property

		Public Property RowIndex() As Integer
			Get
				Return Me._rowIndex
			End Get
			Set(ByVal Value As Integer)
				Me._rowIndex = Value
			End Set
		End Property

		Public Property Width() As Integer
			Get
				Return Me._width
			End Get
			Set(ByVal Value As Integer)
				Me._width = Value
			End Set
		End Property

		Public Property Height() As Integer
			Get
				Return Me._height
			End Get
			Set(ByVal Value As Integer)
				Me._height = Value
			End Set
		End Property

		Public Property Left() As Integer
			Get
				Return Me._left
			End Get
			Set(ByVal Value As Integer)
				Me._left = Value
			End Set
		End Property

		Public Property Top() As Integer
			Get
				Return Me._top
			End Get
			Set(ByVal Value As Integer)
				Me._top = Value
			End Set
		End Property

		Public Property Text() As String
			Get
				Return Me._text
			End Get
			Set(ByVal Value As String)
				Me._text = Value
			End Set
		End Property

		Public Property Picture() As XPicture
			Get
				Return Me._picture
			End Get
			Set(ByVal Value As XPicture)
				Me._picture = Value
			End Set
		End Property

		Public Property Font() As Font
			Get
				Return Me._font
			End Get
			Set(ByVal Value As Font)
				Me._font = Value
			End Set
		End Property

		Public Property Color() As Color
			Get
				Return Me._color
			End Get
			Set(ByVal Value As Color)
				Me._color = Value
			End Set
		End Property

		Public Property KeyColor() As Color
			Get
				Return Me._keyColor
			End Get
			Set(ByVal Value As Color)
				Me._keyColor = Value
			End Set
		End Property

		Public Property Answer() As Boolean
			Get
				Return Me._answer
			End Get
			Set(ByVal Value As Boolean)
				Me._answer = Value
			End Set
		End Property


		''' <summary>
		''' When the picture has an image, it is centered in the cell using integer division: Left
		''' 74, Width 110 and a 30-wide picture give 74 + 55 - 15 = 114.
		''' </summary>
		Public Sub SetLocationLeft(ByVal left As Integer)
			Me.Left = left

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Left = Me.Left + (Me.Width) \ 2 - Me.Picture.Width \ 2
			End If
		End Sub

		Public Sub SetLocationTop(ByVal top As Integer)
			Me.Top = top

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Top = Me.Top + (Me.Height) \ 2 - Me.Picture.Height \ 2
			End If
		End Sub

		''' <summary>
		''' Shifts move the picture by the same amount rather than centering it again, so its offset
		''' within the cell is kept.
		''' </summary>
		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Me.Left += leftAdjustment

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Left += leftAdjustment
			End If
		End Sub

		Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			Me.Top += topAdjustment

			If Me.Picture.Image IsNot Nothing Then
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

		Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

			If graphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			End If
			If stringFormat Is Nothing Then
				Throw New ArgumentNullException("stringFormat")
			End If


			' The brushes and the zoom-scaled font are created on each call and disposed at the
			' end. Me.Font must already have been set by Refresh, because its name, size and style
			' are read here.
			Dim textBrush As New SolidBrush(Me.Color)
			Dim textKeyBrush As New SolidBrush(Me.KeyColor)
			Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)

			Dim layoutTextRectangleX As Single = (Me.Left) * zoom - offsetLeft
			Dim layoutTextRectangleY As Single = (Me.Top) * zoom - offsetTop
			Dim layoutTextRectangleWidth As Single = (Me.Width) * zoom
			Dim layoutTextRectangleHeight As Single = (Me.Height) * zoom

			Dim layoutTextRectangle As New RectangleF(layoutTextRectangleX, layoutTextRectangleY, layoutTextRectangleWidth, layoutTextRectangleHeight)

			' These settings are written onto the caller's StringFormat, so the object passed in
			' stays center-aligned after the call.
			stringFormat.Alignment = StringAlignment.Center
			stringFormat.LineAlignment = StringAlignment.Center

			' Answer cells show their text only when drawKey is true, and then in KeyColor; other
			' cells always use Color.
			If Me.Answer Then
				If drawKey = True Then
					graphics.DrawString(Me.Text, myFont, textKeyBrush, layoutTextRectangle, stringFormat)
				End If
			Else
				graphics.DrawString(Me.Text, myFont, textBrush, layoutTextRectangle, stringFormat)
			End If


			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
			End If

			textBrush.Dispose()
			textKeyBrush.Dispose()
			myFont.Dispose()
		End Sub

		Public Function Clone() As Object Implements ICloneable.Clone
			' MemberwiseClone copies the Font reference and the value fields; the picture is
			' cloned separately so the copy does not share the original XPicture.
			Dim cell As Cell = CType(Me.MemberwiseClone, Cell)

			cell.Picture = CType(Me.Picture.Clone, XPicture)

			Return cell

		End Function


	End Class 'Cell


#End Region 'Methods

#Region "Interface Implimentations"


	''' <summary>
	''' Clears any previous grid, then creates the columns and the rows. Each cell is created once,
	''' row by row, and added to its row, its column and the flat list. Counts of zero or less leave
	''' the grid empty.
	''' </summary>
	Public Sub Build(ByVal numberOfColumns As Integer, ByVal numberOfRows As Integer)

		Me._columns.Clear()
		Me._rows.Clear()
		Me._cells.Clear()


		Dim temp1 As Cell
		Dim temp3 As Column
		Dim temp5 As Integer
		Dim temp6 As Integer

		'build the columns
		For temp5 = 0 To numberOfColumns - 1
			temp3 = New Column
			Me._columns.Add(temp3)
		Next


		Dim temp7 As Row
		'build the rows
		For temp6 = 0 To numberOfRows - 1
			temp7 = New Row
			Me._rows.Add(temp7)
		Next


		'build the cells
		For temp6 = 0 To Me._rows.Count - 1
			For temp5 = 0 To Me._columns.Count - 1
				temp1 = New Cell
				temp1.RowIndex = temp6
				Me._rows(temp6).Cells.Add(temp1)
				temp1.ColumnIndex = temp5
				Me._columns(temp5).Cells.Add(temp1)
				Me._cells.Add(temp1)
			Next
		Next

	End Sub 'Build


	''' <summary>
	''' Writes the header captions into row 0, columns 1 to 4, and writes ratio value i into row i +
	''' 1, columns 0 to 4. The grid must already have at least five columns and one more row than
	''' there are values. Column 0 holds the index and never gets an Answer flag.
	''' </summary>
	Public Sub ApplyItems(ByVal ratioValues As TCollection(Of RatioValue))

		Me._rows(0).Cells(1).Text = ("Ratio")
		Me._rows(0).Cells(2).Text = ("Fraction")
		Me._rows(0).Cells(3).Text = ("Percent")
		Me._rows(0).Cells(4).Text = ("Decimal")

		Dim temp1 As Integer
		Dim temp2 As Integer

		'fill the rows with the ratio values
		For temp1 = 0 To ratioValues.Count - 1
			For temp2 = 0 To 4
				Select Case temp2
					Case 0
						Me._rows(temp1 + 1).Cells(temp2).Text = ratioValues(temp1).IndexValue
					Case 1
						Me._rows(temp1 + 1).Cells(temp2).Text = ratioValues(temp1).RatioValue
						Me._rows(temp1 + 1).Cells(temp2).Answer = ratioValues(temp1).RatioHidden
					Case 2
						Me._rows(temp1 + 1).Cells(temp2).Text = ratioValues(temp1).FractionValue
						Me._rows(temp1 + 1).Cells(temp2).Answer = ratioValues(temp1).FractionHidden
					Case 3
						Me._rows(temp1 + 1).Cells(temp2).Text = ratioValues(temp1).PercentValue
						Me._rows(temp1 + 1).Cells(temp2).Answer = ratioValues(temp1).PercentHidden
					Case 4
						Me._rows(temp1 + 1).Cells(temp2).Text = ratioValues(temp1).DecimalValue
						Me._rows(temp1 + 1).Cells(temp2).Answer = ratioValues(temp1).DecimalHidden
				End Select
			Next
		Next

	End Sub 'ApplyItems


	Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableWidth As Integer)
		Me.MyColor = color
		Me.Width = tableWidth

		Dim tempColumnWidth As Integer
		Dim tempStubWidth As Integer
		' The stub column gets 60 percent of a fifth of the width, and the other four columns
		' split the rest: a width of 500 gives a stub of 60 and columns of (500 - 60) \ 4 = 110.
		tempStubWidth = CInt(Me.Width / 5 * 0.6)

		Try
			tempColumnWidth = (Me.Width - tempStubWidth) \ 4
		Catch ex As DivideByZeroException

		End Try


		' Each row is 2.4 times the font size tall. The total is rounded to an integer and then
		' trimmed to a whole multiple of the row height, so 6 rows at size 11 give 158, a row
		' height of 26 and a final height of 156.
		Me.Height = CInt(Me._rows.Count * (font.Size * 2.4))
		Dim TempRowHeight As Integer
		Try
			' With no rows, integer division throws DivideByZeroException, which is caught; the
			' row height stays 0 and so does the table height.
			TempRowHeight = Me.Height \ Me._rows.Count
		Catch ex As DivideByZeroException

		End Try
		'Match the total height with the sum of the rows
		Me.Height = Me._rows.Count * TempRowHeight


		'size the columns
		Me._columns(0).Width = tempStubWidth
		Dim temp As Integer
		For temp = 1 To Me._columns.Count - 1
			Me._columns(temp).Width = tempColumnWidth
		Next

		Dim column As Column
		For Each column In Me._columns
			column.Height = Me.Height
		Next


		'size the rows
		Dim row As Row
		For Each row In Me._rows
			row.Width = Me.Width
		Next

		Dim Cell As Cell
		For Each Cell In Me._cells
			' Cell sizes come from the column widths and the common row height computed above, so
			' the columns must be sized before this loop.
			Cell.Width = Me._columns(Cell.ColumnIndex).Width
			Cell.Height = TempRowHeight

			Cell.Refresh(font, color, keyColor)
		Next


	End Sub 'Refresh

	Public Sub RefreshKeyColor(ByVal keyColor As Color)

		Dim Cell As Cell
		For Each Cell In Me._cells
			Cell.RefreshKeyColor(keyColor)
		Next

	End Sub 'RefreshKeyColor

	''' <summary>
	''' Needs Refresh to have set the column widths. The table is placed 4 units right of the
	''' requested left, and columns are laid end to end: left 10 with widths 60 and 110 gives column
	''' lefts 14, 74, 184, 294 and 404. Each cell then takes its column's left.
	''' </summary>
	Public Sub SetLocationLeft(ByVal left As Integer)

		Dim TempColumnLeft As Integer

		'LEFT
		Const TEMP_STUB_OFFSET As Integer = 4
		Me.Left = left + TEMP_STUB_OFFSET

		Dim row As Row
		For Each row In Me._rows
			row.SetLocationLeft(Me.Left)
		Next

		TempColumnLeft = Me.Left
		Dim column As Column
		For Each column In Me._columns
			column.SetLocationLeft(TempColumnLeft)
			TempColumnLeft += column.Width
		Next

		Dim cell As Cell
		For Each cell In Me._cells
			cell.SetLocationLeft(Me._columns(cell.ColumnIndex).Left)
		Next

	End Sub 'SetLocationLeft

	''' <summary>
	''' Every column starts at the table top. Rows are stacked using Height divided by the row
	''' count, which Refresh made an exact multiple, so each step equals the row height given to the
	''' cells; each cell then takes its row's top.
	''' </summary>
	Public Sub SetLocationTop(ByVal top As Integer)

		Dim TempColumnLeft As Integer
		Dim TempRowHeight As Integer

		'TOP
		Me.Top = top

		Dim column As Column
		For Each column In Me._columns
			column.SetLocationTop(Me.Top)
		Next

		' This running value holds the top of the next row, not a column position.
		TempColumnLeft = Me.Top
		Try
			TempRowHeight = Me.Height \ Me._rows.Count
		Catch ex As DivideByZeroException

		End Try

		Dim row As Row
		For Each row In Me._rows
			row.SetLocationTop(TempColumnLeft)
			TempColumnLeft += TempRowHeight
		Next

		Dim cell As Cell
		For Each cell In Me._cells
			cell.SetLocationTop(Me._rows(cell.RowIndex).Top)
		Next

	End Sub 'SetLocationTop

	''' <summary>
	''' Moves the table, rows, columns and cells by the same delta without laying anything out
	''' again, so sizes and relative positions are kept.
	''' </summary>
	Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		Me.Left += leftAdjustment

		Dim row As Row
		For Each row In Me._rows
			row.AdjustLocationLeft(leftAdjustment)
		Next

		Dim column As Column
		For Each column In Me._columns
			column.AdjustLocationLeft(leftAdjustment)
		Next

		Dim cell As Cell
		For Each cell In Me._cells
			cell.AdjustLocationLeft(leftAdjustment)
		Next

	End Sub 'AdjustLocationLeft

	''' <summary>
	''' The vertical counterpart of AdjustLocationLeft.
	''' </summary>
	Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		Me.Top += topAdjustment

		Dim row As Row
		For Each row In Me._rows
			row.AdjustLocationTop(topAdjustment)
		Next

		Dim column As Column
		For Each column In Me._columns
			column.AdjustLocationTop(topAdjustment)
		Next

		Dim cell As Cell
		For Each cell In Me._cells
			cell.AdjustLocationTop(topAdjustment)
		Next

	End Sub 'AdjustLocationTop

	''' <summary>
	''' Changes the normal text color of every cell; the key color used for Answer cells is left
	''' unchanged.
	''' </summary>
	Public Sub ApplyFontColorChange(ByVal newColor As Color)

		Me.MyColor = newColor
		Dim cell As Cell
		For Each cell In Me._cells
			cell.Color = newColor
		Next

	End Sub 'ApplyFontColorChange

	''' <summary>
	''' Column rules come first, then row rules, then cells, so text is painted over the grid lines;
	''' DrawBorder adds the right and bottom edges that no column or row draws.
	''' </summary>
	Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

		Dim column As Column
		For Each column In Me._columns
			column.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next

		Dim row As Row
		For Each row In Me._rows
			row.Draw(graphics, offsetLeft, offsetTop, zoom)
		Next

		Dim cell As Cell
		For Each cell In Me._cells
			cell.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat, drawKey)
		Next


		Me.DrawBorder(graphics, offsetLeft, offsetTop, zoom)
	End Sub 'Draw

	''' <summary>
	''' Draws only the right and bottom edges of the table; the left and top edges come from the
	''' first column's and first row's rules.
	''' </summary>
	Public Sub DrawBorder(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

		If graphics Is Nothing Then
			Throw New ArgumentNullException("graphics")
		End If


		Dim borderWidth As Single = 1 * zoom
		Dim borderPen As New Pen(Color.Black, borderWidth)


		Dim startX As Single = (Me.Left + Me.Width) * zoom - offsetLeft
		Dim endX As Single = (Me.Left + Me.Width) * zoom - offsetLeft
		Dim startY As Single = Me.Top * zoom - offsetTop
		Dim endY As Single = (Me.Top + Me.Height) * zoom - offsetTop

		graphics.DrawLine(borderPen, startX, startY, endX, endY)


		startX = Me.Left * zoom - offsetLeft
		endX = (Me.Left + Me.Width) * zoom - offsetLeft
		startY = (Me.Top + Me.Height) * zoom - offsetTop
		endY = (Me.Top + Me.Height) * zoom - offsetTop

		graphics.DrawLine(borderPen, startX, startY, endX, endY)


		borderPen.Dispose()
	End Sub 'DrawBorder

	Public Function Clone() As Object Implements ICloneable.Clone
		' Columns, rows and the flat cell list are cloned into new collections that share the cloned
		' cells.
		Dim table As RatioConversionsTable = CType(Me.MemberwiseClone, RatioConversionsTable)

		Dim cloneColumns As New TCollection(Of Column)

		For Each column As Column In Me._columns
			cloneColumns.Add(CType(column.Clone, Column))
		Next column

		table._columns = cloneColumns

		Dim cloneRows As New TCollection(Of Row)

		For Each row As Row In Me._rows
			cloneRows.Add(CType(row.Clone, Row))
		Next row

		table._rows = cloneRows

		' The Column and Row clones each made their own cell copies. Those lists are emptied so
		' that each cloned cell can be added once to the flat list and to its row and column. This
		' restores the one shared object per cell that Build sets up, which ApplyItems and Refresh
		' rely on.
		For Each column As Column In cloneColumns
			column.Cells.Clear()
		Next column
		For Each row As Row In cloneRows
			row.Cells.Clear()
		Next row

		Dim cloneCells As New TCollection(Of Cell)

		For Each cell As Cell In Me._cells
			Dim cellCopy As Cell = CType(cell.Clone, Cell)
			cloneCells.Add(cellCopy)
			' RowIndex and ColumnIndex are used as list positions, so they must match the
			' positions Build gave.
			cloneRows(cell.RowIndex).Cells.Add(cellCopy)
			cloneColumns(cell.ColumnIndex).Cells.Add(cellCopy)
		Next cell

		table._cells = cloneCells

		Return table
	End Function

#End Region 'Interface Implimentations

End Class
End Namespace
