' Abstract base for everything laid out on a page. It holds position, size, page and column,
' several indexes and a type tag, and requires each derived item to place, move, draw, edit, clone
' and write itself. The height and structure hooks have empty defaults. Disposal uses a flag that
' makes repeat calls return at once.
Imports System.Drawing.Printing

Namespace Items
    Public MustInherit Class Item
        Implements ICloneable, IDisposable

#Region " State "

        Private _index As Integer
        Private _itemType As Enums.ItemTypeEnumeration
        Private _elementIndex As Integer
        Private _sectionIndex As Integer
        Private _width As Integer
        Private _height As Integer
        Private _left As Integer
        Private _top As Integer
        Private _pageNumber As Integer
        Private _columnNumber As Integer
        Private _visible As Boolean

#End Region 'State

#Region "New"

        ''' <summary>
        ''' Protected, so only derived types create items; every field starts at its default value,
        ''' which leaves Visible False.
        ''' </summary>
        Protected Sub New()
        End Sub

#End Region

#Region " CalculateHeight "

        ''' <summary>
        ''' Returns 0 unless overridden, because the body assigns no result.
        ''' </summary>
        Public Overridable Function CalculateHeight() As Integer
        End Function

#End Region 'CalculateHeight

#Region " CreateStructure "

        ''' <summary>
        ''' Both overloads do nothing unless a derived type overrides them.
        ''' </summary>
        Public Overridable Sub CreateStructure()
        End Sub

        Public Overridable Sub CreateStructure(ByVal orientation As Enums.OrientationEnumeration)
        End Sub

#End Region 'CreateStructure

#Region " Public Properties "

        ''' <summary>
        ''' Set methods place the item at an absolute position, Adjust methods shift it by a delta;
        ''' the derived items shown also move their child labels, lines or pictures in these calls.
        ''' </summary>
        Public MustOverride Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Public MustOverride Sub SetLocationTop(ByVal top As Integer)
        Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Public MustOverride Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        ''' <summary>
        ''' Position in the owning ItemCollection, rewritten by that collection on add, insert and
        ''' removal.
        ''' </summary>
        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property

        ''' <summary>
        ''' Each constructor shown sets this to its own kind, such as AnswerBank, Image or Exercise.
        ''' </summary>
        Public Property ItemType() As Enums.ItemTypeEnumeration
            Get
                Return _itemType
            End Get
            Set(ByVal value As Enums.ItemTypeEnumeration)
                _itemType = value
            End Set
        End Property

        Public Property ElementIndex() As Integer
            Get
                Return _elementIndex
            End Get
            Set(ByVal value As Integer)
                _elementIndex = value
            End Set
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

        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        Public Property PageNumber() As Integer
            Get
                Return _pageNumber
            End Get
            Set(ByVal value As Integer)
                _pageNumber = value
            End Set
        End Property

        Public Property ColumnNumber() As Integer
            Get
                Return _columnNumber
            End Get
            Set(ByVal value As Integer)
                _columnNumber = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

#End Region 'Public Properties

#Region " ICloneable "

        ''' <summary>
        ''' ItemCollection.Clone adds each result to a new collection, so every override must return
        ''' an Item.
        ''' </summary>
        Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

#End Region 'ICloneable

#Region " Draw "

        ''' <summary>
        ''' drawKey is part of the signature even for items that never read it.
        ''' </summary>
        Public MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)

#End Region ' Draw

#Region " Edit "

        Public MustOverride Function Edit() As Boolean

#End Region 'Edit

#Region " Dispose "

        Private _disposed As Boolean

        Public Property Disposed() As Boolean
            Get
                Return _disposed
            End Get
            Set(ByVal value As Boolean)
                _disposed = value
            End Set
        End Property

        ''' <summary>
        ''' The flag is set on the first call, so a second Dispose returns immediately; the
        ''' disposing argument is not read here, and overriding types can release their own
        ''' resources in this method.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Disposed Then
                Return
            End If

            Disposed = True

        End Sub

        ''' <summary>
        ''' Runs the shared disposal logic, then tells the runtime not to run a finalizer for this
        ''' object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Dispose

    End Class
End Namespace
