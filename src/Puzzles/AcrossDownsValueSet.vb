' Keeps a list of across/down items, each holding a string value and an answer. WriteXml writes
' them as a "valueSet" element with one "item" child per entry, giving each a "value" and an
' "answer" attribute. ReadXml reads them back from the current node's element children, and Clone
' copies the set.
Namespace Puzzles
Public Class AcrossDownsValueSet
    Implements ICloneable

    Private _items As New MyCollections.TCollection(Of AcrossDownItem)

    Public ReadOnly Property Items() As MyCollections.TCollection(Of AcrossDownItem)
        Get
            Return _items
        End Get
    End Property

    Public Sub AddItems(ByVal items As MyCollections.TCollection(Of AcrossDownItem))
        ' Replaces the collection with the one passed in instead of appending, so the caller's
        ' collection is now shared with this set.
        _items = items
    End Sub


    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' With Nothing, nothing is written and Nothing is returned.
        If writer IsNot Nothing Then
            'write valueSets
            writer.WriteStartElement("valueSet")
            For Each valueSet As AcrossDownItem In Items
                writer.WriteStartElement("item")
                writer.WriteAttributeString("value", valueSet.StringValue)
                writer.WriteAttributeString("answer", valueSet.Answer)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement() 'valueSet
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the value set items from XML
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            ' Existing items are dropped first, so reading twice does not pile up duplicates.
            Items.Clear()
            Dim iterChildren As System.Xml.XPath.XPathNodeIterator
            Dim node As Xml.XPath.XPathNavigator
            Dim itm As AcrossDownItem
            iterChildren = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If iterChildren.Count > 0 Then
                While iterChildren.MoveNext
                    itm = New AcrossDownItem
                    'get items value
                    node = iterChildren.Current
                    ' Attributes are taken by position, not by name: the first becomes StringValue
                    ' and the second Answer, which matches the order WriteXml writes them in.
                    node.MoveToFirstAttribute()
                    itm.StringValue = node.Value
                    node.MoveToNextAttribute()
                    itm.Answer = node.Value
                    Items.Add(itm)
                    ' Moves the navigator from the attribute back to its item element.
                    node.MoveToParent()
                End While
            End If
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim valueSet As AcrossDownsValueSet
        ' MemberwiseClone is a shallow copy, so the clone is given its own _items collection
        ' holding the same items as the original.
        valueSet = CType(Me.MemberwiseClone, AcrossDownsValueSet)
        valueSet._items = New MyCollections.TCollection(Of AcrossDownItem)
        For Each itm As AcrossDownItem In _items
            valueSet._items.Add(itm)
        Next
        Return valueSet
    End Function
End Class
End Namespace
