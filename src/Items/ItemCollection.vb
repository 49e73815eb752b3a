' Keeps items in order and keeps each item's Index equal to its position after adds, inserts and
' removals made through these methods. Clone fills a new collection with each item's own Clone
' result.
Namespace Items
    Public Class ItemCollection
        Inherits ObjectModel.Collection(Of Item)
        Implements ICloneable

#Region " ICloneable "

        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim copies As New ItemCollection

            For iterator As Integer = 0 To Count - 1
                Dim currentItem As Item
                currentItem = Me.Items(iterator)
                copies.Add(currentItem.Clone())
            Next

            Return copies

        End Function

#End Region 'ICloneable

#Region " Overridden Methods "

        ''' <summary>
        ''' Rejects null; after MyBase.Add, Count - 1 is the new item's position.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As Item)
            If item Is Nothing Then Throw New ArgumentNullException("item")

            MyBase.Add(item)
            item.Index = Count - 1
        End Sub

        Public Sub RemoveItemAt(ByVal index As Integer)
            MyBase.RemoveItem(index)
            ResetIndexing()
        End Sub

        Public Sub InsertBefore(ByVal index As Integer, ByVal item As Item)
            MyBase.InsertItem(index, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Places the item at index + 1: with items 0, 1 and 2, InsertAfter(1, x) puts x at 2, and
        ''' the old item 2 becomes 3.
        ''' </summary>
        Public Sub InsertAfter(ByVal index As Integer, ByVal item As Item)
            Insert(index + 1, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Renumbers every item from 0, so each insert or removal costs one pass over the whole
        ''' collection.
        ''' </summary>
        Private Sub ResetIndexing()
            For iterator As Integer = 0 To Count - 1
                Me.Items(iterator).Index = iterator
            Next

        End Sub

#End Region 'Overridden Methods

    End Class
End Namespace
