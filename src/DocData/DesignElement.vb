' Serves as the abstract base for design elements: layout-only content such as text blocks that
' carry padding and a border but hold no exercise data. It marks each instance as a DesignElement
' type and seals the exercise-generation, update, refresh and after-open hooks as empty methods,
' so subclasses cannot change them. Padding and Border start as new objects, so a subclass can set
' their fields in its constructor without creating them first.
Option Explicit On
Option Strict On

Namespace DocData
    ''' <summary>
    ''' This class contains the members and method that are common to all design data elements.
    ''' </summary>
    Public MustInherit Class DesignElement
        Inherits Element
#Region " Member Variables and Properties "
        Private _padding As Properties.Common.PaddingProperties = New Properties.Common.PaddingProperties
        Public Property Padding() As Properties.Common.PaddingProperties
            Get
                Return Me._padding
            End Get
            Set(ByVal value As Properties.Common.PaddingProperties)
                Me._padding = value
            End Set
        End Property

        Private _border As Properties.Common.BorderProperties = New Properties.Common.BorderProperties
        Public Property Border() As Properties.Common.BorderProperties
            Get
                Return Me._border
            End Get
            Set(ByVal value As Properties.Common.BorderProperties)
                Me._border = value
            End Set
        End Property
#End Region

        Protected Sub New()
            Me.ElementType = Enums.ElementTypeEnumeration.DesignElement
        End Sub

        Public NotOverridable Overrides Sub ExerciseSetGenerate()
            'Intentionally do nothing.
        End Sub

        Public NotOverridable Overrides Sub ExerciseSetUpdate()
            'Intentionally do nothing.
        End Sub

        Public NotOverridable Overrides Sub Refresh()
            'Intentionally do nothing.
        End Sub

        ''' <summary>
        ''' The body is empty, so this always returns the default Boolean, False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' This method is not used on design items.
        End Function

        Public NotOverridable Overrides Sub SetupAfterOpen(ByVal width As Integer)
            'Intentionally do nothing.
        End Sub

        ''' <summary>
        ''' Passes the partly built clone to Element.Clone and narrows the result back to
        ''' DesignElement for subclass Clone methods.
        ''' </summary>
        Public Overloads Function Clone(ByVal clonedDesignElement As Element) As DesignElement
            clonedDesignElement = DirectCast(MyBase.Clone(clonedDesignElement), DesignElement)
            Return DirectCast(clonedDesignElement, DesignElement)
        End Function

    End Class
End Namespace
