' Holds serializable per-entry state for a property grid. The state is an index, a key, a title
' and an expanded flag, which starts as True. Clone returns a copy of one entry.
Namespace Properties.Grid
<Serializable()> _
Public Class PropertyExpansionInfoItem

    Private _intIndex As Integer
    Private _key As String = String.Empty
    Private _expanded As Boolean = True
    Private _title As String = String.Empty

    Public Property Index() As Integer
        Get
            Return _intIndex
        End Get
        Set(ByVal value As Integer)
            _intIndex = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            _expanded = value
        End Set
    End Property

    Public Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, and every field is an Integer, String or Boolean,
        ' so the copy and the original change independently.
        Return CType(Me.MemberwiseClone(), PropertyExpansionInfoItem)
    End Function
End Class
End Namespace
