Namespace Components
	''' <summary>
	''' A cell shows Text and an optional Picture. When Answer is True its text is left out, unless
	''' the key is drawn, and then it is drawn in KeyColor.
	''' </summary>
	Public Class FlexCell : Implements ICloneable

#Region "Member Variables"
		Private _columnIndex As Integer
		Private _rowIndex As Integer
		Private _width As Integer
		Private _height As Integer
		Private _left As Integer
		Private _top As Integer

		Private _text As String = String.Empty
		Private _picture As New XPicture()
		Private _font As System.Drawing.Font
		Private _color As System.Drawing.Color
		Private _keyColor As System.Drawing.Color
		Private _alignment As System.Drawing.StringAlignment
		Private _lineAlignment As Drawing.StringAlignment
		Private _drawInRectangle As Boolean
		Private _answer As Boolean

#End Region

#Region "Methods and Properties"

#Region "Properties"

		Public Property ColumnIndex() As Integer
			Get
				Return Me._columnIndex
			End Get
			Set
				Me._columnIndex = Value
			End Set
		End Property
		Public Property RowIndex() As Integer
			Get
				Return Me._rowIndex
			End Get
			Set
				Me._rowIndex = Value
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

		Public Property Text() As String
			Get
				Return Me._text
			End Get
			Set
				Me._text = Value
			End Set
		End Property

		Public Property Picture() As XPicture
			Get
				Return Me._picture
			End Get
			Set
				Me._picture = Value
			End Set
		End Property
		Public Property Font() As System.Drawing.Font
			Get
				Return Me._font
			End Get
			Set
				Me._font = Value
			End Set
		End Property

		Public Property Color() As System.Drawing.Color
			Get
				Return Me._color
			End Get
			Set
				Me._color = Value
			End Set
		End Property

		Public Property KeyColor() As System.Drawing.Color
			Get
				Return Me._keyColor
			End Get
			Set
				Me._keyColor = Value
			End Set
		End Property
		Public Property Alignment() As System.Drawing.StringAlignment
			Get
				Return Me._alignment
			End Get
			Set
				Me._alignment = Value
			End Set
		End Property

		Public Property LineAlignment() As Drawing.StringAlignment
			Get
				Return Me._lineAlignment
			End Get
			Set
				Me._lineAlignment = Value
			End Set
		End Property

		Public Property DrawInRectangle() As Boolean
			Get
				Return Me._drawInRectangle
			End Get
			Set
				Me._drawInRectangle = Value
			End Set
		End Property

		Public Property Answer() As Boolean
			Get
				Return Me._answer
			End Get
			Set
				Me._answer = Value
			End Set
		End Property
#End Region

		''' <summary>
		''' Set origin
		''' </summary>
		''' <param name="left"></param>
		''' <remarks>Nothing to else to do here, just calculate the origin</remarks>
		Public Sub SetLocationLeft(ByVal left As Integer)
			' The picture is centred across the cell, so Width must already be set. A cell at left
			' 14 with width 40 and a 20-wide picture puts the picture at 24.
			Me.Left = left

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Left = Me.Left + ((Me.Width \ 2) - (Me.Picture.Width \ 2))
			End If
		End Sub

		''' <summary>
		''' Set origin
		''' </summary>
		''' <param name="top"></param>
		''' <remarks>Nothing to else to do here, just calculate the origin if we need to</remarks>
		Public Sub SetLocationTop(ByVal top As Integer)
			' The picture is centred down the cell, so Height must already be set. The picture is
			' only placed while it holds an image.
			Me.Top = top

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Top = Me.Top + ((Me.Height \ 2) - (Me.Picture.Height \ 2))
			End If
		End Sub

		Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
			Me.Left += leftAdjustment
			If Me.Picture.Image IsNot Nothing Then
				' The picture moves by the same amount, which keeps its centring without
				' recomputing it.
				Me.Picture.Left += leftAdjustment
			End If
		End Sub

		Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
			Me.Top += topAdjustment
			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Top += topAdjustment
			End If
		End Sub

		''' <summary>
		''' Add a picture
		''' </summary>
		''' <param name="newImage"></param>
		''' <remarks></remarks>
		Public Sub AddPicture(ByVal newImage As Drawing.Image)
			If newImage Is Nothing Then
				Throw New ArgumentNullException("newImage")
			End If

			' AddPicture only sizes the picture. It gets its place at the next SetLocationLeft/Top
			' call.
			Me.Picture.Width = newImage.Width
			Me.Picture.Height = newImage.Height
			Me.Picture.Image = newImage
		End Sub

		''' <summary>
		''' Refresh the font and color for the cell
		''' </summary>
		''' <param name="font"></param>
		''' <param name="color"></param>
		''' <remarks></remarks>
		Public Sub Refresh(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
			Me.Font = font
			Me.Color = color
			Me.KeyColor = keyColor
		End Sub

		Public Sub RefreshKeyColor(ByVal keyColor As Drawing.Color)
			Me.KeyColor = keyColor
		End Sub

		''' <summary>
		''' Draw the cell - Text is centered by default
		''' </summary>
		''' <param name="graphics"></param>
		''' <param name="offsetLeft"></param>
		''' <param name="offsetTop"></param>
		''' <param name="zoom"></param>
		''' <param name="stringFormat"></param>
		''' <remarks></remarks>
		Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As Drawing.StringFormat, ByVal drawKey As Boolean)
			' Font must already be set by Refresh, since its name, size and style are read to
			' build the zoomed font.
			If graphics Is Nothing Then
				Throw New ArgumentNullException("graphics")
			End If
			If stringFormat Is Nothing Then
				Throw New ArgumentNullException("stringFormat")
			End If

			' Create a brush with the color of this cell
			Dim fontBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Me.Color)
			Dim keyBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Me.KeyColor)
			' Create a new font that is zoomed
			Dim newFont As New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
			' Position and size are scaled by zoom, and then the device offset is taken off the
			' position.
			Dim drawRect As Drawing.RectangleF = New System.Drawing.RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)

			' Set string format on cell
			stringFormat.Alignment = Drawing.StringAlignment.Center
			' This writes into the caller's StringFormat, so anything drawn later with the same
			' object also gets centred text.
			stringFormat.LineAlignment = Drawing.StringAlignment.Center
			' An answer cell draws no text at all when the key is off.
			If Me.Answer Then
				If drawKey Then
					graphics.DrawString(Me.Text, newFont, keyBrush, drawRect, stringFormat)
				End If
			Else
				graphics.DrawString(Me.Text, newFont, fontBrush, drawRect, stringFormat)
			End If

			If Me.Picture.Image IsNot Nothing Then
				Me.Picture.Draw(graphics, zoom, offsetLeft, offsetTop)
			End If


			' The brushes and the zoomed font are made on every draw and released here.
			fontBrush.Dispose()
			keyBrush.Dispose()
			newFont.Dispose()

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
		Dim cloneCell As FlexCell = CType(MemberwiseClone(), FlexCell)

		'Clone all the objects that this object  contains.
		cloneCell.Picture = CType(Me.Picture.Clone(), XPicture)

		' Only Picture is copied again. Font comes over by reference from MemberwiseClone, so the
		' copy and the source share the same Font object.
		Return cloneCell
	End Function


#End Region

#End Region
	End Class
End Namespace
