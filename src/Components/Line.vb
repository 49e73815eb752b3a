Imports System.Math
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Collections.ObjectModel

Namespace Components

''' <summary>
''' Represents a line
''' </summary>
Public Class XLine
    Implements ICloneable

#Region " Field Declarations "

    ''' <summary>
    ''' Defaults: black, 1 pixel thick, style "normal", solid dash. XFraction also uses Width as the
    ''' divider's thickness when stacking the numerator and denominator.
    ''' </summary>
    Private _key As String = String.Empty
    Private _Visible As Boolean = True
    Private _Active As Boolean = True
    Private _X1 As Integer
    Private _X2 As Integer
    Private _Y1 As Integer
    Private _Y2 As Integer
    Private _Color As Color = System.Drawing.Color.Black
    Private _Width As Integer = 1
    Private _Style As String = "normal"
    Private _ArmHeight As Integer
    Private _ArmDepth As Integer
    Private _Dashstyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid

#End Region

#Region " Property Declarations "

    ''' <summary>
    ''' Gets or sets a key to identify the line
    ''' </summary>
    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the visibility of the line.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return _Visible
        End Get
        Set(ByVal value As Boolean)
            _Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the line is active.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the starting X coordinate for this line.
    ''' </summary>
    Public Property X1() As Integer
        Get
            Return _X1
        End Get
        Set(ByVal value As Integer)
            _X1 = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the final X coordinate for this line.
    ''' </summary>
    Public Property X2() As Integer
        Get
            Return _X2
        End Get
        Set(ByVal value As Integer)
            _X2 = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the starting Y coordinate for this line.
    ''' </summary>
    Public Property Y1() As Integer
        Get
            Return _Y1
        End Get
        Set(ByVal value As Integer)
            _Y1 = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the final Y coordinate for this line.
    ''' </summary>
    Public Property Y2() As Integer
        Get
            Return _Y2
        End Get
        Set(ByVal value As Integer)
            _Y2 = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the color of the line.
    ''' </summary>
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal value As Color)
            _Color = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the line (in pixels).
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            _Width = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the style of the line
    ''' </summary>
    Public Property Style() As String
        Get
            Return _Style
        End Get
        Set(ByVal value As String)
            _Style = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of the arm
    ''' </summary>
    Public Property ArmHeight() As Integer
        Get
            Return _ArmHeight
        End Get
        Set(ByVal value As Integer)
            _ArmHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the depth of the arm
    ''' </summary>
    Public Property ArmDepth() As Integer
        Get
            Return _ArmDepth
        End Get
        Set(ByVal value As Integer)
            _ArmDepth = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dashstyle of the line
    ''' </summary>
    Public Property DashStyle() As Drawing2D.DashStyle
        Get
            Return _Dashstyle
        End Get
        Set(ByVal value As Drawing2D.DashStyle)
            _Dashstyle = value
        End Set
    End Property

#End Region

    Public Sub New()
    End Sub

    Public Sub New(ByVal color As Color)
        _Color = color
    End Sub

    ''' <summary>
    ''' Both end points move together, so the line's length and direction stay the same.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        _X1 += leftAdjustment
        _X2 += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        _Y1 += topAdjustment
        _Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' Coordinates are scaled by zoom first and the offset is subtracted afterwards, as in
    ''' XLabel.Draw. Style "division" adds the bracket of a long division: from the left end the
    ''' arm curves down ArmHeight, bulging ArmDepth to the right. A hidden line draws nothing.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If _Visible = False Then Exit Sub

        Dim x1 As Single = _X1 * zoom - offsetLeft
        Dim x2 As Single = _X2 * zoom - offsetLeft
        Dim y1 As Single = _Y1 * zoom - offsetTop
        Dim y2 As Single = _Y2 * zoom - offsetTop

        Dim pen As New Pen(_Color, _Width * zoom)
        pen.DashStyle = _Dashstyle

        graphics.DrawLine(pen, x1, y1, x2, y2)

        If _Style = "division" Then
            Dim armHeight As Single = _ArmHeight * zoom
            Dim armDepth As Single = _ArmDepth * zoom
            graphics.DrawBezier(pen, x1, y1, _
                                x1 + armDepth, y1 + armHeight / 3, _
                                x1 + armDepth, y1 + armHeight * 2 / 3, _
                                x1, y1 + armHeight)
        End If

        pen.Dispose()

    End Sub


    ''' <summary>
    ''' Every field is a value type or a string, so this shallow copy can be changed without
    ''' affecting the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return DirectCast(Me.MemberwiseClone, XLine)

    End Function

End Class

''' <summary>
''' Represents a collection of Lines
''' </summary>
Public Class XLineCollection
    Inherits Collection(Of XLine)
    Implements ICloneable

    ''' <summary>
    ''' Initializes a new instance of LineCollection
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each line is cloned, so the new collection holds separate copies rather than shared lines.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newObject As XLineCollection = New XLineCollection

        For i = 0 To Count - 1
            Dim item As XLine = Items(i)
            newObject.Add(DirectCast(item.Clone, XLine))
        Next

        Return newObject
    End Function

    ''' <summary>
    ''' Adds an item to the Collection
    ''' </summary>
    ''' <param name="item">The item to be added to the list</param>
    ''' <param name="key">The unique line identifier</param>
    Public Overloads Sub Add(ByVal item As XLine, ByVal key As String)
        ' Key is set after adding, and duplicate keys are not rejected.
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        MyBase.Add(item)
        item.Key = key
    End Sub

    ''' <summary>
    ''' Returns the first line with a matching key, and Nothing when none matches.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XLine
        Get
            For Each line As XLine In Me
                If line.Key = key Then
                    Return line
                End If
            Next

            Return Nothing
        End Get
    End Property

End Class
End Namespace
