' Describes one unit by its name, category, abbreviation, checked flag, value and level. It is
' stored as a single XML element whose six attributes are read back by position. ReadXml restores
' every property, while ReadMeasuresXml walks the same attributes but keeps only the checked flag.
Imports System.Xml
Imports System.Xml.XPath
Public Class MetricMeasuresUnit
    Implements ICloneable

    Public Property Name() As String
    Public Property Category() As String
    Public Property Abbreviation() As String
    Public Property Checked() As Boolean
    Public Property Value() As Decimal
    Public Property Level() As Integer

    ''' <summary>
    ''' A Nothing writer is returned unchanged. Value and level are written in the invariant culture
    ''' so the file reads the same under any locale.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("measuresUnit")
            writer.WriteAttributeString("name", Name)
            writer.WriteAttributeString("category", Category)
            writer.WriteAttributeString("abbreviation", Abbreviation)
            writer.WriteAttributeString("checked", CStr(Checked))
            writer.WriteAttributeString("value", Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("level", Level.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes must appear in the written order, since each is taken from the next position
    ''' rather than by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute() 'name
            Name = iterator.Current.Value
            iterator.Current.MoveToNextAttribute() 'category 
            Category = iterator.Current.Value
            iterator.Current.MoveToNextAttribute() 'abbreviation 
            Abbreviation = iterator.Current.Value
            iterator.Current.MoveToNextAttribute() 'checked 
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute() 'value 
            Value = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute() 'level 
            Level = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent() 'Move back to element
        End If
    End Sub

    ''' <summary>
    ''' Moves past the other attributes only to reach checked, leaving the other properties as they
    ''' are, then returns to the element.
    ''' </summary>
    Public Sub ReadMeasuresXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute() 'name
            iterator.Current.MoveToNextAttribute() 'category 
            iterator.Current.MoveToNextAttribute() 'abbreviation 
            iterator.Current.MoveToNextAttribute() 'checked 
            Checked = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute() 'value 
            iterator.Current.MoveToNextAttribute() 'level 
            iterator.Current.MoveToParent() 'Move back to element
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy gives an independent unit, because every property is a string or a value
    ''' type.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
