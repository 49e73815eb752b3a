' Keeps an ordered list of sections in which each section's Index matches its position. Add sets
' the Index of the appended item, and the removal and insertion methods renumber every section
' afterwards. Clone builds a new collection from each section's Clone, and Add reassigns the
' indexes as it goes.
Option Explicit On
Option Strict On

Namespace DocData
Public Class SectionCollection
    Inherits ObjectModel.Collection(Of Section)
    Implements ICloneable

#Region " Methods "

    Public Sub New()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim cloneSections As New SectionCollection
        Dim wSec As Section
        Dim i As Integer

        For i = 0 To Count - 1
            wSec = MyBase.Items(i)
            cloneSections.Add(CType(wSec.Clone, Section))
        Next

        Return cloneSections

    End Function

    Overloads Sub Add(ByVal item As Section)

        If item Is Nothing Then Throw New ArgumentNullException("item")

        MyBase.Add(item)
        item.Index = Count - 1

    End Sub

    Overloads Sub RemoveItemAt(ByVal index As Integer)

        RemoveItem(index)
        ResetIndexing()

    End Sub

    Overloads Sub InsertBefore(ByVal index As Integer, ByVal item As Section)

        InsertItem(index, item)
        ResetIndexing()

    End Sub

    Overloads Sub InsertAfter(ByVal index As Integer, ByVal item As Section)

        ' Inserts at index + 1. Example: InsertAfter(1, s) on three sections puts s at 2 and
        ' renumbers the old section 2 to 3.
        Insert(index + 1, item)
        ResetIndexing()

    End Sub

    Private Sub ResetIndexing()

        Dim i As Integer
        For i = 0 To Count - 1
            MyBase.Items(i).Index = i
        Next

    End Sub

#End Region ' Methods

End Class
End Namespace
