' Defines the two-column section kind, which differs from the single-column one by also exposing
' column spacing and first-column width in the property grid. The constructor stamps the type and
' label, and GetProperties builds the General category before letting Padding and Border add
' theirs. The writers emit an element named after SectionType with the General, Border and Padding
' properties, and WriteElement adds an Elements child holding every data element. The readers load
' the same three groups in the same order under a two-column key.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

Namespace DocData
Public Class TwoColumnSection
    Inherits Section

#Region " Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Later AppendProperty calls hang off prpEnum, so the root category has to be created
        ' first.
        Dim prpEnum As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
        prpEnum.Property.Tag = PropertyTagEnumeration.Category

        Dim wPrp As PropertyEnumerator = Nothing

        '-------------- General
        wPrp = propGrid.AppendProperty(prpEnum, PropertyIdEnumeration.ColumnSpacing, "Column Spacing", Me, "ColumnSpacing", "")
        ' The editupdown feel gives spin buttons for stepping the integer; the 0 to 100 limit
        ' comes from the validator on ColumnSpacing in Section.
        wPrp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        wPrp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        wPrp.Property.Comment = "Sets the spacing between columns in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        ' The grid binds by the name string "ColumnWidth", not by the label shown, so renaming
        ' that property in Section breaks this entry.
        wPrp = propGrid.AppendProperty(prpEnum, PropertyIdEnumeration.UpDownButton5, "Column Width Percent", Me, "ColumnWidth", "")
        wPrp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        wPrp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        wPrp.Property.Comment = "Sets the width of the first column as a percentage of the page width less the column spacing. The second column is sized accordingly. Valid range is 20% to 80%."

        wPrp = propGrid.AppendProperty(prpEnum, PropertyIdEnumeration.General, "Background Color", Me, "BackgroundColor", "")
        wPrp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        wPrp.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

        '-------------- Padding
        Padding.GetProperties(propGrid, Nothing)

        '-------------- Border
        Border.GetProperties(propGrid, Nothing)

    End Sub

    Public Sub New()
        SectionType = SectionTypeEnumeration.TwoColumn
        ColumnType = "(Two Columns)"
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' The element name is the enum name of SectionType, which the constructor sets to
        ' TwoColumn.
        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")

        ' Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Border and Padding are written after the General properties, and ReadElement reads them
        ' in the same order.
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        ' Element data
        writer.WriteStartElement("Elements", "http://www.zallalor.com")

        Dim element As Element
        For Each element In DataElements
            writer = element.WriteElement(writer)
        Next
        ' Closes the Elements wrapper before the outer section element is closed.
        writer.WriteEndElement()

        ' Close main element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Writes the same properties as WriteElement but without the Elements block, so only the
        ' section's settings are stored.
        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")

        ' Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        ' Close main element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        ' A null iterator leaves the current values in place.
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
        Border.ReadProperties(iterator)
        Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
        Border.ReadProperties(iterator)
        Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone alone would leave both sections sharing elements, border and padding;
        ' the base Clone overload replaces those on the copy.
        Dim cloneSection As Section

        'Copy object
        cloneSection = CType(MemberwiseClone(), Section)

        ' Clone Properties, Collections
        cloneSection = MyBase.Clone(cloneSection)

        Return cloneSection

    End Function

#End Region ' Methods

End Class
End Namespace
