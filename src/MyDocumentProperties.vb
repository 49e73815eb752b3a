' Holds the document-wide settings (key color, numbering system and style, header and footer)
' along with the saved expansion state of the property grid, and moves them to and from XML
' through XmlUtilities. Each part is written under its own section name: "General", then "Header",
' "Header.Fields" and "Header.Line", the matching three "Footer" sections, and
' "PropertyExpansion". The read methods look up the same section names, so a name changed on one
' side must be changed on the other. The partial Write and Read methods let a caller save or load
' one part, such as only the header, without the rest. Clone gives the copy its own header and
' footer objects.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.MyDocument
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Grid

Public Class MyDocumentProperties
    Implements ICloneable
    ''' <summary>
    ''' Created once and exposed only through a read-only property, so ReadProperties fills this
    ''' same collection in place rather than replacing it.
    ''' </summary>
    Private _propertyExpansionInfo As New TCollection(Of PropertyExpansionInfoItem)
    Private _myKeyColor As Color = Color.Red

    Private _numbering As NumberingSystemEnumeration = NumberingSystemEnumeration.Document
    Private _numberingStyle As NumberingStyle = NumberingStyle.Period
    Private _header As MyHeaderProperties = New MyHeaderProperties
    Private _footer As MyFooterProperties = New MyFooterProperties
    Public ReadOnly Property PropertyExpansionInfo() As TCollection(Of PropertyExpansionInfoItem)
        Get
            Return _propertyExpansionInfo
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> Public Property MyKeyColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal Value As Color)
            _myKeyColor = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property Numbering() As NumberingSystemEnumeration
        Get
            Return _numbering
        End Get
        Set(ByVal Value As NumberingSystemEnumeration)
            _numbering = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> Public Property NumberingStyle() As NumberingStyle
        Get
            Return _numberingStyle
        End Get
        Set(ByVal Value As NumberingStyle)
            _numberingStyle = Value
        End Set
    End Property

    Public Property Header() As MyHeaderProperties
        Get
            Return _header
        End Get
        Set(ByVal Value As MyHeaderProperties)
            _header = Value
        End Set
    End Property

    Public Property Footer() As MyFooterProperties
        Get
            Return _footer
        End Get
        Set(ByVal Value As MyFooterProperties)
            _footer = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes every part in a fixed order: the browsable general properties of this object, the
    ''' header triplet, the footer triplet, and finally the grid expansion list.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Header, "Header")
        ' Fields and Line are written as separate sections from Header itself, so nested objects
        ' are stored flat under dotted section names.
        XmlUtilities.WriteProperties(writer, Header.Fields, "Header.Fields")
        XmlUtilities.WriteProperties(writer, Header.Line, "Header.Line")
        XmlUtilities.WriteProperties(writer, Footer, "Footer")
        XmlUtilities.WriteProperties(writer, Footer.Fields, "Footer.Fields")
        XmlUtilities.WriteProperties(writer, Footer.Line, "Footer.Line")


        XmlUtilities.WritePropertyExpansionInfo(writer, PropertyExpansionInfo, "PropertyExpansion")

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the "General" section, leaving out the header, footer and expansion state.
    ''' </summary>
    Public Function WriteGeneralProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        Return writer
    End Function
    ''' <summary>
    ''' Writes only the expansion list, in the same form as the last step of WriteProperties.
    ''' </summary>
    Public Function WritePropertyExpansionProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter


        XmlUtilities.WritePropertyExpansionInfo(writer, PropertyExpansionInfo, "PropertyExpansion")

        Return writer
    End Function
    ''' <summary>
    ''' Writes the three header sections with the same names WriteProperties uses, so
    ''' ReadHeaderProperties can load either output.
    ''' </summary>
    Public Function WriteHeaderProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        XmlUtilities.WriteProperties(writer, Header, "Header")
        XmlUtilities.WriteProperties(writer, Header.Fields, "Header.Fields")
        XmlUtilities.WriteProperties(writer, Header.Line, "Header.Line")

        Return writer
    End Function

    ''' <summary>
    ''' Footer counterpart of WriteHeaderProperties, using the same three footer section names.
    ''' </summary>
    Public Function WriteFooterProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        XmlUtilities.WriteProperties(writer, Footer, "Footer")
        XmlUtilities.WriteProperties(writer, Footer.Fields, "Footer.Fields")
        XmlUtilities.WriteProperties(writer, Footer.Line, "Footer.Line")

        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator is ignored and every current value is kept. Otherwise this loads General,
    ''' the header, the footer and the expansion list from the sections WriteProperties writes.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            ReadHeaderProperties(iterator)
            ReadFooterProperties(iterator)
            XmlUtilities.ReadPropertyExpansionInfo(iterator, PropertyExpansionInfo, "PropertyExpansion", "PropertyGridItemCollection")
        End If

    End Sub

    ''' <summary>
    ''' Each call passes both the section name and a type name; the section names here must match
    ''' those in WriteHeaderProperties.
    ''' </summary>
    Public Sub ReadHeaderProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Header, "Header", "MyHeaderProperties")
            XmlUtilities.ReadProperties(iterator, Header.Fields, "Header.Fields", "HeaderFieldProperties")
            XmlUtilities.ReadProperties(iterator, Header.Line, "Header.Line", "HeaderLineProperties")
        End If

    End Sub


    Public Sub ReadFooterProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Footer, "Footer", "MyFooterProperties")
            XmlUtilities.ReadProperties(iterator, Footer.Fields, "Footer.Fields", "FooterFieldProperties")
            XmlUtilities.ReadProperties(iterator, Footer.Line, "Footer.Line", "FooterLineProperties")
        End If

    End Sub

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone copies every field by reference, including the expansion collection, so the
    ''' copy and the original share that collection. Header and Footer are then replaced with their
    ''' own clones so edits to the copy's header or footer leave the original alone.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone


        'Perform a field by field copy minus the property expansion info
        Dim newMyDocumentProperties As MyDocumentProperties
        newMyDocumentProperties = CType(Me.MemberwiseClone(), MyDocumentProperties)

        newMyDocumentProperties.Header = CType(Me.Header.Clone(), MyHeaderProperties)
        newMyDocumentProperties.Footer = CType(Me.Footer.Clone(), MyFooterProperties)

        Return newMyDocumentProperties

    End Function

#End Region 'Clone
End Class
