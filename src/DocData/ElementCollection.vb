Option Strict On
Option Explicit On

Imports System.Collections.ObjectModel

Namespace DocData

    ''' <summary>
    ''' Keeps each element's Index equal to its position in the list, but only through Add,
    ''' RemoveItemAt, InsertBefore and InsertAfter. These methods are Shadows, so a call made
    ''' through a Collection(Of Element) reference reaches the base methods instead. Remove,
    ''' RemoveAt and Clear are also left unchanged. In those cases Index values go stale until a
    ''' later insert or removal renumbers them.
    ''' </summary>
    Public Class ElementCollection
        Inherits Collection(Of Element)
        Implements ICloneable


#Region "Construction/Destruction"

        ''' <summary>
        ''' Create a new <c>ElementCollection</c> object.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

#End Region


#Region "Public Methods"

        ''' <summary>
        ''' Overrides Clone to create a new ElementCollection object and
        ''' configure it with the properties of this instance.
        ''' </summary>
        ''' <returns>The new ElementCollection object.</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object _
            Implements System.ICloneable.Clone

            ' Create a new ElementCollection object.
            Dim clonedElementCollection As ElementCollection = New ElementCollection

            ' Clone each element and add it to the collection.
            Dim elementIndex As Integer
            ' An empty collection yields an empty clone. The clones go through this class's Add,
            ' so they keep the source order and get Index 0 to Count - 1.
            For elementIndex = 0 To Me.Count - 1 Step 1

                ' Make a copy of the source element.
                Dim element As Element = Me.Item(elementIndex)

                ' Clone it and add to the collection.
                clonedElementCollection.Add(CType(element.Clone, Element))

            Next elementIndex

            ' Return the result.
            Return clonedElementCollection

        End Function ' Clone


        ''' <summary>
        ''' The new item will be added at the end of the list.
        ''' </summary>
        ''' <param name="item">An Element object instance to be 
        ''' added to the collection.</param>
        ''' <remarks>
        ''' Add is overridden to set the Index property of the added
        ''' object.
        ''' </remarks>
        Public Shadows Sub Add( _
            ByVal item As Element)

            ' Nothing is rejected before it is stored. Otherwise the list would hold a null entry
            ' and the Index assignment below would fail after the add had already happened.
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            ' The element must be added before its Index is set, so that Count - 1 is the slot it
            ' now occupies. For example, with three elements already present the new one gets
            ' Index 3.
            MyBase.Add(item)

            ' Set the index value.
            item.Index = Count - 1

        End Sub


        ''' <summary>
        ''' Deletes the element at the target index.
        ''' </summary>
        ''' <param name="index">An integer value specifying which element
        ''' should be removed.</param>
        ''' <remarks>
        ''' </remarks>
        Public Shadows Sub RemoveItemAt( _
            ByVal index As Integer)

            ' Remove the element from the collection.
            MyBase.RemoveItem(index)

            ' Reset the indexing.
            Me.ResetIndexing()

        End Sub


        ''' <summary>
        ''' Inserts an element before the specified position in the collection.
        ''' </summary>
        ''' <param name="index">The integer index value of the position before
        ''' which the new element should be inserted.</param>
        ''' <param name="item">The new element to be inserted.</param>
        ''' <remarks>
        ''' </remarks>
        Public Shadows Sub InsertBefore( _
            ByVal index As Integer, _
            ByVal item As Element)

            ' Insert the new element.
            MyBase.InsertItem(index, item)

            ' Reset the indexing.
            Me.ResetIndexing()

        End Sub


        ''' <summary>
        ''' Inserts an element after the specified position in the collection.
        ''' </summary>
        ''' <param name="index">The integer index value of the position after
        ''' which the new element should be inserted.</param>
        ''' <param name="item">The new element to be inserted.</param>
        ''' <remarks>
        ''' </remarks>
        Public Shadows Sub InsertAfter( _
            ByVal index As Integer, _
            ByVal item As Element)

            ' Insert the new element.
            Me.Insert(index + 1, item)


            ' Reset the indexing.
            Me.ResetIndexing()

        End Sub


        ''' <summary>
        ''' Resets the Index values for all elements in the collection.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResetIndexing()

            ' Reset the index value of all elements in the collection.
            Dim index As Integer
            ' Renumbers every element, not just the ones that moved, because after an insert or
            ' removal each later element shifts by one. For example, inserting after index 1 in A,
            ' B, C puts the new element at 2 and moves C from 2 to 3. This costs one pass over the
            ' whole list for each change.
            For index = 0 To Me.Count - 1 Step 1
                ' Every stored element must be non-null here, because InsertBefore and InsertAfter
                ' store their item before this loop reads it.
                Me.Item(index).Index = index
            Next index

        End Sub

#End Region

    End Class

End Namespace
