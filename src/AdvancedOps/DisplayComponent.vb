' Holds one piece of text together with its component type, font, colour, position, size and
' grouping numbers, and paints that text at a zoom factor. Refresh stores a font and colour, then
' measures Value through Utilities to set Width and Height. Draw reads Me.Font, so a font must be
' set first, normally through Refresh. Draw scales the stored position, size and font by zoom and
' shifts the position by the offsets. Clone returns a shallow copy.
Imports System.Drawing

Namespace AdvancedOps
Public Class DisplayComponent
    Implements ICloneable

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the type and text are set here; font, colour, position and size keep their defaults
    ''' until Refresh or the setters change them.
    ''' </summary>
    Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)
        Me.DisplayType = type
        Me.Value = value
    End Sub

#End Region

#Region "Properties"

    Public Property DisplayType() As AdvancedOpsComponentTypeEnumeration
        Get
            Return _displayType
        End Get
        Set(ByVal Value As AdvancedOpsComponentTypeEnumeration)
            _displayType = Value
        End Set
    End Property
    Private _displayType As AdvancedOpsComponentTypeEnumeration

    Public Property Symbol() As Boolean
        Get
            Return _symbol
        End Get
        Set(ByVal value As Boolean)
            _symbol = value
        End Set
    End Property
    Private _symbol As Boolean

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property
    Private _value As String = String.Empty

    ''' <summary>
    ''' Nothing here reads this text; Refresh measures Value and Draw paints Value.
    ''' </summary>
    Public Property DisplayValue() As String
        Get
            Return _displayValue
        End Get
        Set(ByVal Value As String)
            _displayValue = Value
        End Set
    End Property
    Private _displayValue As String = String.Empty

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property
    Private _font As Font

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
    Private _color As Color

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property
    Private _width As Integer

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property
    Private _height As Integer

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property
    Private _left As Integer

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property
    Private _top As Integer

    Public Property Group() As Integer
        Get
            Return _group
        End Get
        Set(ByVal Value As Integer)
            _group = Value
        End Set
    End Property
    Private _group As Integer

    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal Value As Integer)
            _level = Value
        End Set
    End Property
    Private _level As Integer

#End Region

#Region "Methods"

    ''' <summary>
    ''' The font and colour must be stored before measuring, because CalculateDimensions reads
    ''' Me.Font.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)
        Me.Font = font
        Me.Color = color

        Me.CalculateDimensions()
    End Sub

    ''' <summary>
    ''' Width is the exact measured width of Value. Height is measured against a layout width of
    ''' twice that width, so a width of 40 gives a layout width of 80.
    ''' </summary>
    Private Sub CalculateDimensions()
        Me.Width = Utilities.GetStringWidthExact(Value, Me.Font)
        Me.Height = Utilities.GetStringHeight(Value, Me.Font, Me.Width * 2)
    End Sub

    ''' <summary>
    ''' Both graphics and stringFormat must not be Nothing, or an ArgumentNullException is thrown.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                    ByVal zoom As Single, ByVal stringFormat As StringFormat)
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If stringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        Dim foreBrush As New SolidBrush(Me.Color)
        Dim newLeft, newTop, newWidth, newHeight As Single
        ' A temporary font scaled by zoom is built on each call and disposed at the end. For
        ' example, size 10 at zoom 1.5 draws at 15.
        Dim font As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim rect As RectangleF

        ' Position is zoomed first, then shifted by the offsets. For example, Left 100 at zoom 2
        ' with offsetLeft 50 gives x = 150.
        newLeft = (Me.Left * zoom) - offsetLeft
        newTop = (Me.Top * zoom) - offsetTop
        newWidth = Me.Width * zoom
        newHeight = Me.Height * zoom

        rect = New RectangleF(newLeft, newTop, newWidth, newHeight)
        ' These alignments are written onto the caller's StringFormat, so they remain set after
        ' Draw returns.
        stringFormat.Alignment = StringAlignment.Near
        stringFormat.LineAlignment = StringAlignment.Near

        ' Text is drawn from its top-left point, so only the location of the scaled box is used.
        graphics.DrawString(Me.Value, font, foreBrush, newLeft, newTop, stringFormat)

        foreBrush.Dispose()
        font.Dispose()
    End Sub

#End Region

#Region "Methods - ICloneable Member"

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the clone shares the same Font object with the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedObject As DisplayComponent

        clonedObject = CType(Me.MemberwiseClone(), DisplayComponent)

        Return clonedObject
    End Function

#End Region

End Class
End Namespace
