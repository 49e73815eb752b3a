''' <summary>
''' Holds a named group of measures units, along with the checked and expanded flags of its tree
''' entry, and stores the group as XML. WriteXml emits one element that carries the three flags as
''' attributes, then lets each unit append its own child element. ReadXml reads those attributes
''' back and passes the child elements, in order, to the units already in Units.
''' </summary>
Public Class MeasuresCategory

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Created empty with the instance and exposed read-only, so callers fill this collection
    ''' rather than replace it; ReadXml relies on it being filled beforehand.
    ''' </summary>
    Private _units As New MyCollections.TCollection(Of MeasuresUnit)
    Public ReadOnly Property Units() As MyCollections.TCollection(Of MeasuresUnit)
        Get
            Return _units
        End Get
    End Property

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _checked As Boolean
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
        End Set

    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded() As Boolean
        Get
            Return _isExpanded
        End Get
        Set(ByVal value As Boolean)
            _isExpanded = value
        End Set
    End Property

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        writer.WriteStartElement("measuresCategory", "http://www.zallalor.com")
        writer.WriteAttributeString("name", Me.Name)
        writer.WriteAttributeString("checked", Me.Checked)
        writer.WriteAttributeString("isExpanded", Me.IsExpanded)
        For Each unit As MeasuresUnit In Me.Units
            writer = unit.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are taken by position, not by name, so this order must match the order
            ' WriteXml writes them in; MoveToParent then returns from the last attribute to the
            ' element so that its children can be selected.
            iterator.Current.MoveToFirstAttribute()
            Me.Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.Checked = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Me.IsExpanded = iterator.Current.Value
            iterator.Current.MoveToParent()

            Dim unitIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If unitIterator.Count > 0 Then
                ' Only units already in Units are filled: no unit is added, and the loop runs once
                ' per existing unit whatever the number of child elements.
                For Each unit As MeasuresUnit In Me.Units
                    unitIterator.MoveNext()
                    unit.ReadXml(unitIterator)
                Next
            End If
        End If
    End Sub

End Class
