''' <summary>
''' Holds one checklist entry, a text value and its checked state, and Clone returns a member-wise
''' copy of it.
''' </summary>
Public Class EditorChecklistItem
    Implements ICloneable

    Private _value As String
    Private _checked As Boolean

    Public Sub New()

    End Sub

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy refers to the same Value string, which is harmless since .NET strings are
        ' immutable.
        Return DirectCast(Me.MemberwiseClone(), EditorChecklistItem)
    End Function
End Class
