' Holds a named category of metric units with its checked and expanded flags, and saves or
' restores it as XML. WriteXml writes the category element with each unit's element nested inside
' it. Both read methods take attributes by position, in the written order, and hand each child
' element to the unit at the same position. Units must therefore already be in the collection, in
' file order, before reading.
Imports System.Xml
Imports System.Xml.XPath
Public Class MetricMeasuresCategory
    Private _units As New MyCollections.TCollection(Of MetricMeasuresUnit)
    Public ReadOnly Property Units() As MyCollections.TCollection(Of MetricMeasuresUnit)
        Get
            Return _units
        End Get
    End Property
    Public Property Name() As String
    Public Property Checked() As Boolean
    Public Property IsExpanded() As Boolean

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("measuresCategory", "http://www.zallalor.com")
        writer.WriteAttributeString("name", Name)
        ' Boolean flags are written as CStr text, which CBool reads back.
        writer.WriteAttributeString("checked", CStr(Checked))
        writer.WriteAttributeString("isExpanded", CStr(IsExpanded))
        Dim unit As MetricMeasuresUnit
        For Each unit In Units
            writer = unit.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' A stored name of "Volume" is read in as "Capacity". MoveToParent returns from the attributes
    ''' to the element so SelectChildren finds the unit elements.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            If iterator.Current.Value = "Volume" Then
                Name = "Capacity" 'Fudge fix (formerly "Volume")
            Else
                Name = iterator.Current.Value
            End If
            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            IsExpanded = CBool(iterator.Current.Value)
            iterator.Current.MoveToParent() 'Move back to element

            Dim categoryIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' With no child elements no unit is touched, and reading never adds or removes units.
            If categoryIterator.Count > 0 Then
                Dim unit As MetricMeasuresUnit
                For Each unit In Units
                    categoryIterator.MoveNext()
                    unit.ReadXml(categoryIterator)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same walk as ReadXml, but each unit reads through ReadMeasuresXml, which
    ''' restores only its checked flag.
    ''' </summary>
    Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            If iterator.Current.Value = "Volume" Then
                Name = "Capacity" 'Fudge fix (formerly "Volume")
            Else
                Name = iterator.Current.Value
            End If
            iterator.Current.MoveToNextAttribute()
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            IsExpanded = CBool(iterator.Current.Value)
            iterator.Current.MoveToParent() 'Move back to element

            Dim categoryIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            If categoryIterator.Count > 0 Then
                Dim unit As MetricMeasuresUnit
                For Each unit In Units
                    categoryIterator.MoveNext()
                    unit.ReadMeasuresXml(categoryIterator)
                Next
            End If
        End If
    End Sub

End Class
