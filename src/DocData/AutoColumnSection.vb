Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' The presentational area part of a document which can contain DocBlocks
''' </summary>
''' <remarks>Section is the root for any composite object.  From Section you can get to 
''' an elements composite needs for Elements, a child coollection.  From any element
''' within a section you can get to section via parent accessor and all the way 
''' back to the root Docbject via section.parent.This lets any DocObject know about
''' and manage it's parents and childrens.  It also provides and easy way to track all composite objects
''' in a document in one collection object in for instance a TOC.  It also provides a root level object
''' that can pass down to it's children important information like basing Elements in a table 
''' on the percentage to be used for the table's full width getting that information to the Elements
''' inside the table. </remarks>
Public Class AutoColumnSection
  Inherits Section
#Region " GetProperties / Write / Read "

    ''' <summary>
    ''' Load a PropertyGrid showing the properties of this object
    ''' </summary>
    ''' <param name="propGrid"></param>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim root As PropertyEnumerator
        root = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
        root.Property.Tag = PropertyTagEnumeration.Category

        Dim p As PropertyEnumerator = Nothing

        ' The up-down step in MyElementPropertyGrid is chosen by property Id. This Id must equal
        ' PropertyIdEnumeration.ColumnSpacing to get the 1-unit step.
        p = propGrid.AppendProperty(root, PropertyIdEnumeration.ColumnSpacing, "Column Spacing", Me, "ColumnSpacing", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' The DocumentRefresh tag makes the grid raise OnDocumentRefresh whenever this value
        ' changes.
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        ' Units are hundredths of an inch, so 100 = 1 inch and 40 = 0.4 inch, about 1 cm.
        p.Property.Comment = "Sets the spacing between columns in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        p = propGrid.AppendProperty(root, PropertyIdEnumeration.General, "Background Color", Me, "BackgroundColor", "")
        p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

        Padding.GetProperties(propGrid, Nothing)
        Border.GetProperties(propGrid, Nothing)

    End Sub

    ''' <summary>
    ''' Set after the base constructor, so these values replace whatever Section assigns.
    ''' SectionType also names the XML element on write.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SectionType = Enums.SectionTypeEnumeration.AutoColumn
        ColumnType = "(Two Columns Auto-Flow)"
    End Sub

    ''' <summary>
    ''' Write the xml for this object and all of it's children/grandchildren
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks>Call only from root Docobject during a save operation...will write
    ''' the declaration to start the XML document and root element</remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element name is the enum member name of SectionType, "AutoColumn".
        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")

        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Border Properties, Corner Style, Draw Style, Width
        writer = Border.WriteProperties(writer)

        'Padding 9 margins
        writer = Padding.WriteProperties(writer)

        writer.WriteStartElement("Elements", "http://www.zallalor.com")

        Dim element As Element
        ' Each child writes its own complete element inside Elements.
        For Each element In DataElements
            writer = element.WriteElement(writer)
        Next

        writer.WriteEndElement() 'End Elements

        writer.WriteEndElement() 'End docobject

        Return writer
    End Function


    ''' <summary>
    ''' Same as WriteElement without the Elements block, so only the section's own settings are
    ''' saved.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")

        'General
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Border Properties, Corner Style, Draw Style, Width
        writer = Border.WriteProperties(writer)

        'Padding 9 margins
        writer = Padding.WriteProperties(writer)

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Read the xml for this object and all it's children/grandchildren
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks>Call only from Document during a open operation...Assume the root element
    ''' and document declarations are read and complete</remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A Nothing iterator leaves every setting unchanged.
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)

        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)

        End If
    End Sub

#End Region 'GetProperties / Write / Read

#Region " Clone "

    ''' <summary>
    ''' Returns a exact copy of this object and all it's children/grandchildren
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This is a heavy method, much work done.Make sure there is no 
    ''' nesting of this if possible</remarks>
  Public Overrides Function Clone() As Object

    'Perform a field by field copy minus the property expansion info
    Dim newSection As Section
    ' The shallow copy is passed to the Section overload of Clone, which does the remaining
    ' copying.
    newSection = CType(Me.MemberwiseClone(), Section) 'This does not copy the children

    newSection = Clone(newSection)
    Return newSection

  End Function

#End Region 'Clone

End Class
End Namespace
