' Keeps one on/off Hint flag per exercise item. GetRandomHints rebuilds the whole list and turns
' on a share of it at random positions. WriteDataToXml saves each flag as a hint element carrying
' index and value attributes, and ReadDataFromXml reads that value back by attribute position.
' Clone gives a copy that shares no Hint objects with the original.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MySystem

Namespace MySystem
Public Class Hints
    Implements ICloneable

    Private _items As MyCollections.TCollection(Of Hint)
    Public ReadOnly Property Items() As MyCollections.TCollection(Of Hint)
        Get
            Return Me._items
        End Get
    End Property

    Public Sub New()
        Me._items = New MyCollections.TCollection(Of Hint)()
    End Sub

    ''' <summary>
    ''' The share is taken by integer division, so it truncates: with 23 items, Ten gives 2 active
    ''' hints, Twenty 4, ThirtyThree 7 and Fifty 11. None sets the count but skips activation,
    ''' leaving all inactive, while Hundred activates all 23.
    ''' </summary>
    Public Sub GetRandomHints(ByVal itemCount As Integer, ByVal hints As Enums.HintsEnumeration)
        Dim newHint As Hint
        Dim hintsCount As Integer
        Select Case hints
            Case Enums.HintsEnumeration.None
                hintsCount = itemCount
            Case Enums.HintsEnumeration.Ten
                hintsCount = itemCount \ 10
            Case Enums.HintsEnumeration.Twenty
                hintsCount = itemCount \ 5
            Case Enums.HintsEnumeration.TwentyFive
                hintsCount = itemCount \ 4
            Case Enums.HintsEnumeration.ThirtyThree
                hintsCount = itemCount \ 3
            Case Enums.HintsEnumeration.Fifty
                hintsCount = itemCount \ 2
            Case Enums.HintsEnumeration.Hundred
                hintsCount = itemCount
        End Select

        'first clear all items
        Me.Items.Clear()

        'add the new hints
        Dim i As Integer
        For i = 0 To itemCount - 1
            newHint = New Hint()
            Me.Items.Add(newHint)
        Next i

        If hints <> Enums.HintsEnumeration.None Then
            ' Entries of the scrambled list are used as positions into Items, so each must lie in
            ' 0 to itemCount - 1. Taking the first hintsCount of them picks that many positions,
            ' and it gives exactly that many active hints only if no position repeats.
            Dim mprobs As MyCollections.TCollection(Of Integer) = Math.Utilities.GetScrambledIntegers(itemCount)
            Dim j As Integer
            For j = 0 To hintsCount - 1
                Me.Items(mprobs(j)).Active = True
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Returns the same writer on every path, including when it is Nothing. If writing fails,
    ''' Exceptions.Handle is called and the Hints element may be left unclosed.
    ''' </summary>
    Public Function WriteDataToXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim i As Integer
        Try
            If Not writer Is Nothing Then
                writer.WriteStartElement("Hints")
                For Each hint As Hint In Me.Items
                    'write node start tag
                    writer.WriteStartElement("hint")
                    ' The index starts at 0 because an Integer local starts at zero. CStr of a
                    ' Boolean writes "True" or "False", which CBool reads back in ReadDataFromXml.
                    writer.WriteAttributeString("index", CStr(i))
                    writer.WriteAttributeString("value", CStr(hint.Active))
                    'write node end tag 
                    writer.WriteEndElement()
                    i += 1
                Next hint
                'write node end tag 
                writer.WriteEndElement()
            End If
            Return writer
        Catch err As InvalidOperationException
            Exceptions.Handle(err)
            Return writer
        Catch err As ArgumentException
            Exceptions.Handle(err)
            Return writer
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Appends to Items without clearing it first, so reading into a filled list adds to the
    ''' existing hints.
    ''' </summary>
    Public Sub ReadDataFromXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            If iterator.Count > 0 Then
                While iterator.MoveNext()
                    Dim newHint As Hint
                    Dim i_ As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                    i_.Current.MoveToFirstAttribute()
                    ' Moving past the first attribute lands on the second, which relies on "value"
                    ' being written after "index" as in WriteDataToXml.
                    i_.Current.MoveToNextAttribute()
                    newHint = New Hint()
                    newHint.Active = CBool(i_.Current.Value)
                    Me.Items.Add(newHint)
                End While
            End If
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone alone would share the list, so _items is replaced with a copy whose Hint
        ' objects are cloned too.
        Dim new_ As Hints = CType(Me.MemberwiseClone, Hints)
        new_._items = CType(Me._items.Clone(), MyCollections.TCollection(Of Hint))
        Return new_
    End Function

End Class
End Namespace

Namespace MySystem
Public Class Hint
    Implements ICloneable

    Private _active As Boolean

    Public Property Active() As Boolean
        Get
            Return Me._active
        End Get
        Set(ByVal Value As Boolean)
            Me._active = Value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The only field is a Boolean, so a memberwise copy is a full copy.
        Return CType(Me.MemberwiseClone, Hint)
    End Function

End Class
End Namespace
