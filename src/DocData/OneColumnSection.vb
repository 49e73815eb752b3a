' Defines the single-column section kind: the constructor stamps the section type and its display
' label, and the overrides expose, save, load and copy the section's settings. GetProperties fills
' a SmartPropertyGrid with a General category holding the background color, then lets Padding and
' Border append their own entries. WriteElement and WriteOptions both emit an element named after
' SectionType holding the General, Border and Padding properties in that order, and WriteElement
' also nests every data element. The two read methods restore the same three groups in the same
' order.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

Namespace DocData
Public Class OneColumnSection
    Inherits Section

#Region " Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' The background color entry is attached under prpEnum, so the General root category has
        ' to exist before AppendProperty is called.
        Dim prpEnum As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
        prpEnum.Property.Tag = PropertyTagEnumeration.Category

        Dim wPrp As PropertyEnumerator = Nothing

        '-------------- General
        wPrp = propGrid.AppendProperty(prpEnum, PropertyIdEnumeration.General, "Background Color", Me, "BackgroundColor", "")
        wPrp.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        wPrp.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

        '-------------- Padding
        Padding.GetProperties(propGrid, Nothing)

        '-------------- Border
        Border.GetProperties(propGrid, Nothing)

    End Sub

    Public Sub New()
        ' SectionType supplies the name of the XML element written for this section, so changing
        ' it changes the saved element name.
        SectionType = SectionTypeEnumeration.OneColumn
        ColumnType = "(One Column)"
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(SectionType.ToString, "http://www.zallalor.com")

        ' Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        ' Element data
        writer.WriteStartElement("Elements", "http://www.zallalor.com")

        Dim element As Element
        ' Each element writes its own child inside the Elements wrapper; with no elements an empty
        ' Elements element is still written.
        For Each element In DataElements
            writer = element.WriteElement(writer)
        Next
        writer.WriteEndElement()

        ' Close main element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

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

        ' A missing node set is ignored, whereas both writers throw on a null writer.
        If iterator Is Nothing Then Exit Sub

        ' The one-column key is passed here; TwoColumnSection passes its own key to the same call.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionOneColumnProperties")
        Border.ReadProperties(iterator)
        Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionOneColumnProperties")
        Border.ReadProperties(iterator)
        Padding.ReadProperties(iterator)

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone leaves the copy sharing the element collection, Border and Padding with
        ' this section until the base Clone overload swaps in separate ones.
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
