''' <summary>
''' Groups the display elements laid out in one column of a section, together with the column's
''' size, left edge, background colour and two drawing cursors. The Elements collection is created
''' along with the object and its reference cannot be replaced, so callers fill it through the
''' collection itself. CurrentTop and CurrentLeft are plain mutable state that page drawing code
''' reads and advances, and nothing here resets them. Dispose releases every element in turn.
''' </summary>
Public Class DisplayColumn
#Region "Member Variables"
    Private _elements As New MyCollections.TCollection(Of DisplayElement)
    Private _sectionIndex As Integer
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _currentTop As Integer 'This variable is used when drawing the pages
    Private _currentLeft As Integer 'This variable is used when drawing the pages
    Private _backgroundColor As Drawing.Color = Drawing.Color.White
#End Region

#Region "Public Properties"
    Public ReadOnly Property Elements() As MyCollections.TCollection(Of DisplayElement)
        Get
            Return _elements
        End Get
    End Property

    Public Property SectionIndex() As Integer
        Get
            Return _sectionIndex
        End Get
        Set(ByVal value As Integer)
            _sectionIndex = value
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

    Public Property CurrentTop() As Integer
        Get
            Return _currentTop
        End Get
        Set(ByVal value As Integer)
            _currentTop = value
        End Set
    End Property

    Public Property CurrentLeft() As Integer
        Get
            Return _currentLeft
        End Get
        Set(ByVal value As Integer)
            _currentLeft = value
        End Set
    End Property

    Public Property BackgroundColor() As Drawing.Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Drawing.Color)
            _backgroundColor = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Disposes each element but leaves it in the Elements collection. The class does not implement
    ''' IDisposable, so this must be called explicitly rather than through a Using block.
    ''' </summary>
    Public Sub Dispose()
        For Each element As DisplayElement In Me.Elements
            element.Dispose()
            element = Nothing
        Next
    End Sub
#End Region

End Class
