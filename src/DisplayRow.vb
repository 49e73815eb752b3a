' Holds one laid-out row of items with its horizontal extent (Left, Width), its Height, the index
' of the section it belongs to, and a CurrentLeft/CurrentTop cursor. The constructor starts the
' cursor at the row's left edge. Page layout reads Height to decide whether the row fits in what
' remains of a column.
Option Strict On
Option Explicit On

Public Class DisplayRow

    Private _myItems As New ZallaLor.MathResourceStudio.Items.ItemCollection
    Public ReadOnly Property MyItems() As ZallaLor.MathResourceStudio.Items.ItemCollection
        Get
            Return _myItems
        End Get
    End Property

    Private _sectionIndex As Int32
    Public Property SectionIndex() As Int32
        Get
            Return _sectionIndex
        End Get
        Set(ByVal Value As Int32)
            _sectionIndex = Value
        End Set
    End Property


    Private _width As Int32
    Public Property Width() As Int32
        Get
            Return _width
        End Get
        Set(ByVal Value As Int32)
            _width = Value
        End Set
    End Property

    Private _height As Int32
    ''' <summary>
    ''' Page layout adds the element's bottom padding and border line width to this to test fit; for
    ''' example, height 20, padding 4 and border 1 need 25 units of remaining space.
    ''' </summary>
    Public Property Height() As Int32
        Get
            Return _height
        End Get
        Set(ByVal Value As Int32)
            _height = Value
        End Set
    End Property

    Private _left As Int32
    Public Property Left() As Int32
        Get
            Return _left
        End Get
        Set(ByVal Value As Int32)
            _left = Value
        End Set
    End Property

    Private _currentLeft As Int32
    ''' <summary>
    ''' This is the horizontal position where the next item in the row starts.
    ''' </summary>
    Public Property CurrentLeft() As Int32
        Get
            Return _currentLeft
        End Get
        Set(ByVal Value As Int32)
            _currentLeft = Value
        End Set
    End Property

    Private _currentTop As Int32
    Public Property CurrentTop() As Int32
        Get
            Return _currentTop
        End Get
        Set(ByVal Value As Int32)
            _currentTop = Value
        End Set
    End Property

    Public Sub New(ByVal width As Int32, ByVal left As Int32)
        Me.Width = width
        Me.Left = left

        'setting the current left is left to the begininning of a new line
        Me.CurrentLeft = left

    End Sub

    ''' <summary>
    ''' Disposes every item in MyItems. Setting the loop variable to Nothing does not remove the
    ''' item from the collection.
    ''' </summary>
    Public Sub Dispose()

        Dim myItem As ZallaLor.MathResourceStudio.Items.Item
        For Each myItem In Me.MyItems
            myItem.Dispose()
            myItem = Nothing
        Next

    End Sub

End Class
