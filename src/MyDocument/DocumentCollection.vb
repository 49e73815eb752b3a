' Keeps Document objects in insertion order and adds lookup by a string key.
Imports System.Collections.ObjectModel
Namespace MyDocument
Class DocumentCollection
    Inherits Collection(Of Document)

    Public Sub New()
    End Sub

    Public Overloads Sub Add(ByVal item As Document, ByVal key As String)
        MyBase.Add(item)
        item.Key = key
    End Sub

    ''' <summary>
    ''' Scans in order and returns the first document whose Key matches, or Nothing if none does.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As Document
        Get
            For Each doc As Document In Me
                If doc.Key = key Then
                    Return doc
                End If
            Next
            Return Nothing
        End Get
    End Property
End Class
End Namespace
