' Keeps snapshots of the document for undo and redo. CurrentDocData is the latest snapshot,
' UndoStack holds older ones with the newest last, and RedoStack holds states undone since the
' last push. AddToStack moves the current snapshot onto UndoStack, clears RedoStack and stores a
' clone of the new state, trimming UndoStack to five entries. UndoPull and RedoPull move the
' current snapshot to the opposite stack, take the top of their own stack as current and return a
' clone of it.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.DocData

Public Class UndoRedo

#Region " Attributes "

    Private _currentDocData As DocumentData
    Private _undoStack As New MathResourceStudio.MyCollections.TCollection(Of DocData.DocumentData)
    Private _redoStack As New MathResourceStudio.MyCollections.TCollection(Of DocData.DocumentData)

#End Region ' Attributes

#Region " Properties "

    Public Property CurrentDocData() As DocData.DocumentData
        Get
            Return _currentDocData
        End Get
        Set(ByVal Value As DocData.DocumentData)
            _currentDocData = Value
        End Set
    End Property

    Public ReadOnly Property UndoStack() As MathResourceStudio.MyCollections.TCollection(Of DocumentData)
        Get
            Return _undoStack
        End Get
    End Property

    Public ReadOnly Property RedoStack() As MathResourceStudio.MyCollections.TCollection(Of DocumentData)
        Get
            Return _redoStack
        End Get
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub SetCurrent(ByVal docData As DocumentData)

        If docData Is Nothing Then Throw New ArgumentNullException("docData")

        ' Sets the snapshot without pushing anything, so the state it replaces cannot be returned
        ' to by UndoPull.
        CurrentDocData = CType(docData.Clone, DocumentData)

    End Sub

    Public Sub AddToStack(ByVal docData As DocumentData)

        ' Clear redo stack
        RedoStack.Clear()

        ' Add the current to the undo stack
        If Not CurrentDocData Is Nothing Then UndoStack.Add(CurrentDocData)
        ' Stores the result of Clone rather than the caller's instance.
        CurrentDocData = CType(docData.Clone, DocumentData)

        ' Purge undo stack if necessary
        RemoveStackBottom()

    End Sub

    Public Function UndoPull() As DocData.DocumentData

        RedoStack.Add(CurrentDocData)

        ' Takes the last entry at Count - 1, so UndoStack must hold at least one snapshot when
        ' this is called.
        Dim topStack As DocData.DocumentData = UndoStack.Item(UndoStack.Count - 1)
        CurrentDocData = topStack
        ' The stored snapshot stays as CurrentDocData, and the caller receives its Clone instead.
        UndoPull = CType(topStack.Clone, DocData.DocumentData)
        UndoStack.Remove(topStack)

    End Function

    Public Function RedoPull() As DocData.DocumentData

        UndoStack.Add(CurrentDocData)

        Dim topStack As DocData.DocumentData = RedoStack.Item(RedoStack.Count - 1)
        CurrentDocData = topStack
        RedoPull = CType(topStack.Clone, DocData.DocumentData)
        RedoStack.Remove(topStack)

    End Function

    Private Sub RemoveStackBottom()

        ' AddToStack pushes one entry before each call, so a single check keeps the stack at five.
        ' Example: a sixth entry drops the oldest one, at index 0.
        If UndoStack.Count > 5 Then UndoStack.RemoveAt(0)

    End Sub

    Public Sub Close()

        UndoStack.Clear()
        ' After Close the stack properties return Nothing, so the instance cannot be used again.
        _undoStack = Nothing
        RedoStack.Clear()
        _redoStack = Nothing

        CurrentDocData = Nothing

    End Sub

#End Region ' Methods

End Class
