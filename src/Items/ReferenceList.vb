' Abstract base for reference-list items that holds a font and a colour and marks the item type as
' a reference list. The location overrides only set or shift Left and Top, while
' CalculateDimensions and ApplyFontColorChange are empty hooks for subclasses.
Namespace Items
Public MustInherit Class ReferenceList
    Inherits Item

#Region "Constants"
    ''' <summary>
    ''' Public spacing values from 1 to 4 for subclasses and callers; nothing in this class reads
    ''' them.
    ''' </summary>
    Public Const Spacing1 As Integer = 1
    Public Const Spacing2 As Integer = 2
    Public Const Spacing3 As Integer = 3
    Public Const Spacing4 As Integer = 4
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' No default font is assigned, so Font is Nothing until it is set.
    ''' </summary>
    Private _font As Drawing.Font
    Private _color As Drawing.Color
#End Region

#Region "Public Properties"
    Public Property Font() As Drawing.Font
        Get
            Return _font
        End Get
        Set(ByVal value As Drawing.Font)
            _font = value
        End Set
    End Property

    Public Property Color() As Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As Drawing.Color)
            _color = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Protected Sub New()
        MyBase.New()
        Me.ItemType = Enums.ItemTypeEnumeration.ReferenceList
    End Sub
#End Region

#Region "Public Methods"
    Public Overridable Sub CalculateDimensions()

    End Sub

    Public Overridable Sub ApplyFontColorChange(ByVal newColor As Color)

    End Sub
#End Region

#Region "Override Methods"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        Me.Left = left
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
    End Sub
#End Region

End Class
End Namespace
