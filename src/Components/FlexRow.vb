Imports ZallaLor.MathResourceStudio.MyCollections

Namespace Components
	''' <summary>
	''' A row keeps its own list of the cells Build placed in it, in column order. FlexTable sets
	''' its size and place, and it draws only its top edge.
	''' </summary>
	Public Class FlexRow : Implements ICloneable

#Region "Member Variables"

		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer
		Private _cells As New TCollection(Of FlexCell)()

#End Region

#Region "Methods and Properties"

#Region "Properties"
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

	Public ReadOnly Property Cells() As TCollection(Of FlexCell)
		Get
			Return Me._cells
		End Get
	End Property

#End Region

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

    ''' <summary>
    ''' This draws one horizontal line at Top, from Left across to Left + Width. The pen width grows
    ''' with zoom. Left 14, Top 70, Width 120, zoom 2 and zero offsets give a line at y 140 from x
    ''' 28 to 268.
    ''' </summary>
    Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim borderPen As Drawing.Pen
        Dim borderWidth As Single

        ' New pen object for drawing - draw black lines
        borderWidth = 1 * zoom
        borderPen = New System.Drawing.Pen(System.Drawing.Color.Black, borderWidth)

        Dim x1, y1, x2, y2 As Single
        x1 = Me.Left * zoom - offsetLeft
        x2 = (Me.Left + Me.Width) * zoom - offsetLeft
        y1 = Me.Top * zoom - offsetTop
        y2 = Me.Top * zoom - offsetTop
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
		Dim cloneRow As FlexRow = CType(MemberwiseClone(), FlexRow)

		' Clone the cells
		Dim clonedCells As TCollection(Of FlexCell)
		Dim clonedCell As FlexCell

		clonedCells = New TCollection(Of FlexCell)()

		' Each cell is copied through FlexCell.Clone, so changing a cell in the copy leaves the
		' source row's cells untouched.
		For Each cell As FlexCell In Cells
			clonedCell = CType(cell.Clone(), FlexCell)
			clonedCells.Add(clonedCell)
		Next
		cloneRow._cells = clonedCells

		Return cloneRow
	End Function


#End Region

#End Region
	End Class
End Namespace
