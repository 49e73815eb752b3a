Option Strict On
Option Explicit On

Imports System.ComponentModel

Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Structures


Namespace DocData

    ''' <summary>
    ''' Base for every document element. Each derived kind must supply display, refresh, exercise
    ''' set generation and update, font and color changes, item editing and post-open setup. The
    ''' position, page and section values here are only stored and are never checked.
    ''' </summary>
    Public MustInherit Class Element
        Inherits DocObject


#Region "New"

        ''' <summary>
        ''' Create a new <c>Element</c> object.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            ' Set in the constructor so that every derived kind reports itself as an Element,
            ' whatever its concrete class.
            ObjectType = ObjectTypeEnumeration.Element
        End Sub

#End Region


#Region "Instance Variables"

        Private _assignedColumnIndex As Integer

        Private _blockMessages As Boolean

        ''' <summary>
        ''' Created with the instance so that Items never returns Nothing on a new element. Clone
        ''' swaps this field on the copy.
        ''' </summary>
        Private _items As ItemCollection = New ItemCollection

        ''' <summary>
        ''' The text fields start as String.Empty rather than Nothing, so their getters return
        ''' Nothing only if a caller assigns it.
        ''' </summary>
        Private _name As String = String.Empty
        Private _elementName As String = String.Empty
        Private _elementSubtype As String = String.Empty

        Private _height As Integer
        Private _left As Integer
        Private _top As Integer

        Private _pageStart As Integer

        Private _sectionIndex As Integer

        ''' <summary>
        ''' Defaults to False until a caller sets it.
        ''' </summary>
        Private _okToPrintForEvaluation As Boolean

#End Region


#Region "Public Properties"

        ''' <summary>
        ''' Browsable(True) lets a PropertyGrid bound to an element show and edit this value.
        ''' </summary>
        <Browsable(True)> _
        Public Property AssignedColumnIndex() As Integer

            Get
                Return _assignedColumnIndex
            End Get

            Set(ByVal value As Integer)
                _assignedColumnIndex = value
            End Set

        End Property


        Public Property BlockMessages() As Boolean

            Get
                Return _blockMessages
            End Get

            Set(ByVal value As Boolean)
                _blockMessages = value
            End Set
        End Property


        ''' <summary>
        ''' Gets the <c>ItemCollection</c> object associated with this instance.
        ''' </summary>
        ''' <remarks>
        ''' The returned <c>ItemCollection</c> object will contain all
        ''' associated <c>Item</c> objects.
        ''' </remarks>
        Public ReadOnly Property Items() As ItemCollection
            Get
                Return _items
            End Get
        End Property


        ''' <summary>
        ''' Gets or sets the name associated with this instance.
        ''' </summary>
        Public Property Name() As String

            Get
                Return _name
            End Get

            Set(ByVal value As String)
                _name = value
            End Set

        End Property


        ''' <summary>
        ''' Gets or set the subtype associated with this instance.
        ''' </summary>
        Public Property ElementName() As String

            Get
                Return _elementName
            End Get

            Set(ByVal value As String)
                _elementName = value
            End Set

        End Property


        ''' <summary>
        ''' Gets or sets the element type associated with this instance.
        ''' </summary>
        Public Property ElementType() As ElementTypeEnumeration

            Get
                Return _elementType
            End Get

            Set(ByVal value As ElementTypeEnumeration)
                _elementType = value
            End Set

        End Property
        Private _elementType As ElementTypeEnumeration


        ''' <summary>
        ''' Gets or set the subtype associated with this instance.
        ''' </summary>
        Public Property ElementSubtype() As String

            Get
                Return _elementSubtype
            End Get

            Set(ByVal value As String)
                _elementSubtype = value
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


        Public Property PageStart() As Integer

            Get
                Return _pageStart
            End Get

            Set(ByVal value As Integer)
                _pageStart = value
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


        Public Property OkToPrintForEvaluation() As Boolean

            Get
                Return _okToPrintForEvaluation
            End Get

            Set(ByVal value As Boolean)
                _okToPrintForEvaluation = value
            End Set

        End Property


        ''' <summary>
        ''' Changes the base key text color to the new color.
        ''' </summary>
        ''' <param name="newColor">The new key color.</param>
        ''' <remarks>
        ''' If the color is to be applied to all base key
        ''' <c>RunningText</c> items in this instance, the default
        ''' behavior of this routine is to apply the color to the
        ''' item whose Font.Style property matches the Key font style.</remarks>
        Public Overridable Sub ApplyKeyColorChange(ByVal newColor As Color)
        End Sub

#End Region


#Region "Public Methods"

        ''' <summary>
        ''' Adds objects to the <c>DisplayColumn</c> in preparation for presentation.
        ''' </summary>
        ''' <param name="column">A <c>DisplayColumn</c>object to contain the Items
        ''' that need to be displayed.</param>
        Public MustOverride Sub AddToDisplayColumn( _
            ByVal column As DisplayColumn)


        ''' <summary>
        ''' Refresh-based updates.
        ''' </summary>
        Public MustOverride Sub Refresh()


        ''' <summary>
        ''' Calls Generate for exercise sets.
        ''' </summary>
        Public MustOverride Sub ExerciseSetGenerate()


        ''' <summary>
        ''' Calls Update for exercise sets.
        ''' </summary>
        Public MustOverride Sub ExerciseSetUpdate()


        ''' <summary>
        ''' Acquires and configures the ElementOptions UserControl for this instance.
        ''' </summary>
        ''' <remarks>
        ''' In an element, this UserControl consists of all of the individual option
        ''' and style-related UserControls, which can then be used to replace the old
        ''' OptionsPanel in the NavigationPane.
        ''' </remarks>
        Public Overridable Function AcquireElementOptions() As UserControl

            ' Provide a default empty panel as appropriate.
            Return Nothing

        End Function


        ''' <summary>
        ''' Clones values <c>Cloneable</c> values common to both DocEntry
        ''' and DocCell objects.
        ''' </summary>
        ''' <returns>The cloned <c>DocEntry</c> object.</returns>
        ''' <remarks>
        ''' </remarks>
        Public Overloads Function Clone(ByVal clonedElement As Element) As Element

            ' The caller must pass in the new instance because Element is MustInherit and cannot
            ' create one of its own kind. A missing target is rejected before any field is
            ' touched.
            If clonedElement Is Nothing Then
                Throw New ArgumentNullException("clonedElement")
            End If

            ' The copy gets the collection returned by Items.Clone instead of keeping the one it
            ' was built with. This runs before CloneBase so the copy's items are already in place
            ' when the shared DocObject values are applied.
            clonedElement._items = CType(Items.Clone, ItemCollection)

            ' The result of CloneBase is what gets returned. If CloneBase hands back anything that
            ' is not an Element, this CType throws InvalidCastException.
            clonedElement = CType(CloneBase(clonedElement), Element)

            Return clonedElement

        End Function


        ''' <summary>
        ''' Applies a font change to appropriate parts of the Element.
        ''' </summary>
        ''' <param name="applyChangeTo">A enumeration value indicating
        ''' to which elements the change should be applied: key base text, 
        ''' key supporting text (problem, answer), or both.</param>
        ''' <param name="newFont">The new font properties to be applied
        ''' to the element.</param>
        Public MustOverride Sub ApplyFontChange( _
            ByVal applyChangeTo As ApplyFormatChange, _
            ByVal newFont As Font)


        ''' <summary>
        ''' Applies a font color change to appropriate parts of the Element.
        ''' </summary>
        ''' <param name="applyChangeTo">A enumeration value indicating
        ''' to which elements the change should be applied: key base text, 
        ''' key supporting text (problem, answer), or both.</param>
        ''' <param name="newColor">The new font color to be applied
        ''' to the element.</param>
        Public MustOverride Sub ApplyFontColorChange( _
            ByVal applyChangeTo As ApplyFormatChange, _
            ByVal newColor As Color)


        ''' <summary>
        ''' Edits the value for the specified property in the Heading.
        ''' </summary>
        ''' <param name="propertyId">A <c>PropertyIdEnumeration</c> value 
        ''' indicating which property value should be edited.</param>
        ''' <returns>A <c>Boolean</c> value set to True if the value was
        ''' successfully edited; False, otherwise.</returns>
        Public MustOverride Function EditItem( _
            ByVal propertyId As PropertyIdEnumeration) As Boolean


        ''' <summary>
        ''' Edits the value for the specified item in the Heading.
        ''' </summary>
        ''' <param name="item">An <c>Item</c> value that specifies
        ''' which item value should be edited.</param>
        ''' <returns>A <c>Boolean</c> value set to True if the value was
        ''' successfully edited; False, otherwise.</returns>
        Public MustOverride Function EditItem( _
            ByVal item As Item) As Boolean


        ''' <summary>
        ''' Performs post-open setup tasks prior to calculating layout details.
        ''' </summary>
        ''' <param name="width">An integer indicating the total width of
        ''' the Element.</param>
        ''' <remarks>
        ''' </remarks>
        Public MustOverride Sub SetupAfterOpen( _
            ByVal width As Integer)

#End Region

    End Class

End Namespace
