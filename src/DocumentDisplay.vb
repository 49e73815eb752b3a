' Keeps a document's display sections in order and disposes them together; disposing a section in
' turn disposes its columns.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections

Public Class DocumentDisplay

    Private _sections As New TCollection(Of DisplaySection)
    Public ReadOnly Property Sections() As TCollection(Of DisplaySection)
        Get
            Return _sections
        End Get
    End Property

    Public Sub Dispose()

        Dim section As DisplaySection
        For Each section In Me.Sections
            section.Dispose()
            section = Nothing
        Next

    End Sub

End Class
