' Adds the Sort overloads of List(Of T) and a per-element clone to the framework Collection(Of T).
' Each Sort casts Items to List(Of T), which holds when the collection was built with the
' parameterless constructor, since the base class then keeps a List(Of T) underneath.
Imports System.Collections

Namespace MyCollections
Public Class TCollection(Of TGenericType)
    Inherits System.Collections.ObjectModel.Collection(Of TGenericType)
    Implements ICloneable

    Public Sub Sort()
        ' sort the internal list
        CType(Me.Items, Generic.List(Of TGenericType)).Sort()
    End Sub

    Public Sub Sort(ByVal comparer As Generic.IComparer(Of TGenericType))
        CType(Me.Items, Generic.List(Of TGenericType)).Sort(comparer)
    End Sub

    Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As Generic.IComparer(Of TGenericType))
        CType(Me.Items, Generic.List(Of TGenericType)).Sort(index, count, comparer)
    End Sub

    Public Sub Sort(ByVal comparison As Comparison(Of TGenericType))
        CType(Me.Items, Generic.List(Of TGenericType)).Sort(comparison)
    End Sub

    ''' <summary>
    ''' The copy keeps only elements whose type implements ICloneable; any other element is dropped,
    ''' so the result can be shorter than the source.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        'clone the objects but ignore the type
        Dim new_ As TCollection(Of TGenericType) = New TCollection(Of TGenericType)()
        Dim coll As TGenericType
        Dim iClone As ICloneable
        Dim iFace As System.Type
        For Each coll In Me
            iFace = coll.GetType.GetInterface("ICloneable", True)
            'clone only if object has implemented this interface
            If Not iFace Is Nothing Then
                iClone = CType(coll, ICloneable)
                ' The clone result is cast back to the element type, so a Clone that returns
                ' another type throws InvalidCastException here.
                new_.Add(CType(iClone.Clone(), TGenericType))
            End If
        Next coll
        Return new_
    End Function


End Class
End Namespace
