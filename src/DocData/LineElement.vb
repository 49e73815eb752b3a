Option Strict On
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items

Namespace DocData

#Region "Line Element Class"
    ''' <summary>
    ''' A horizontal divider in a page column, drawn as one LineItem in a single row. Only its
    ''' general and padding settings are saved.
    ''' </summary>
    Public Class LineElement
        Inherits DesignElement

#Region "Publicly Auto-Implemented Properties"
        <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()> _
        Public Property MyColor() As Color = Color.Black

        ''' <summary>
        ''' There is no initializer, so a new line starts at width 0 until it is set. The grid only
        ''' accepts edits from 1 to 10.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)> _
        Public Property LineWidth() As Integer
#End Region

        'Remember, any child classes should also override GetProperties and the Parse method
        ''' <summary>
        ''' Returns the current collection of smartnames for use
        ''' </summary>
        ''' <remarks>This should be called from the child class so that the child properties are at the top</remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            'create the general category root - this will be called first from the element position
            Dim enumGeneral As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            'tag the root category as PropertyTagEnumeration.Category - this will assist in property lookups for matching
            enumGeneral.Property.Tag = PropertyTagEnumeration.Category

            'Append a temp PropertyEnumerator
            Dim enumProperty As PropertyEnumerator = Nothing

            'color
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.General, "Color", _
                                                   Me, "MyColor", "")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "The color used to display the line. " + _
                                             "Press the ellipsis button to display the color selection dialog."

            'line width
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.UpDownButton1, "Line Width", _
                                                   Me, "LineWidth", "")
            enumProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Determines the width of the line."

            'add base properties
            Padding.GetProperties(propGrid, Nothing)
        End Sub

        ''' <summary>
        ''' With the top and bottom padding set to 5 and every border edge switched off, a line of
        ''' width 1 takes up 11 in the column.
        ''' </summary>
        Public Sub New()

            ElementName = "LineElement"
            Name = "Divider Line"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 5
            Padding.Bottom = 5

            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False

            OkToPrintForEvaluation = True
        End Sub

        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

            Dim left As Integer = Padding.Left
            Dim right As Integer = Padding.Right
            ' The line spans the column width minus the side padding.
            Dim itemWidth As Integer = column.Width - left - right

            Dim element As New DisplayElement
            element.DataElementIndex = Index
            element.DataSectionIndex = column.SectionIndex
            element.Width = column.Width
            element.Padding = Padding
            element.Border = Border
            element.OkToPrintForEvaluation = OkToPrintForEvaluation

            Dim row As New DisplayRow(column.Width, left)

            Dim myItem As New LineItem(MyColor, itemWidth, LineWidth)
            myItem.ElementIndex = Index
            myItem.SectionIndex = column.SectionIndex
            myItem.SetLocationLeft(row.CurrentLeft, itemWidth)
            myItem.SetLocationTop(row.CurrentTop)
            ' The row height is the line width, so the space taken up depends only on LineWidth
            ' and the padding.
            row.Height = LineWidth
            row.MyItems.Add(myItem)

            element.Height += row.Height
            element.Rows.Add(row)
            ' For example, LineWidth 2, top and bottom padding 5 and border width 0 give 2 + 10 +
            ' 0 = 12.
            element.Height += Padding.Top + Padding.Bottom + Border.LineWidth * 2
            column.Height += element.Height
            column.Elements.Add(element)

        End Sub

        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
            'n/a
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
            'n/a
        End Sub

#Region "Element Format Serialization Methods"
        'Remember, any child classes should also override the WriteElement and ParseXml method

        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' The border is never written here or read back, so after loading it keeps the values
            ' set in the constructor.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            'write the root element
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write the general properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write the padding properties
            writer = Padding.WriteProperties(writer)

            'close the root element
            writer.WriteEndElement()

            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write the general properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write the padding properties
            writer = Padding.WriteProperties(writer)

            'close the root element
            writer.WriteEndElement()

            Return writer

        End Function


        ''' <summary>
        ''' A null iterator leaves the current values unchanged.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

            'read padding properties
            Padding.ReadProperties(iterator)

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

            'read padding properties
            Padding.ReadProperties(iterator)

        End Sub
#End Region


#Region "Clone Method"
        ''' <summary>
        ''' Padding gets its own clone after the shallow copy, so editing the copy's padding does
        ''' not change the original's.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'let default mechanism take care of value types
            Dim element As LineElement = CType(Me.MemberwiseClone, LineElement)

            'handle reference types specifically
            element.Padding = DirectCast(Padding.Clone, Properties.Common.PaddingProperties)
            element = CType(Clone(element), LineElement)
            Return element
        End Function
#End Region


#Region " Unused Overrides "
        ''' <summary>
        ''' With no body, this always returns False, the Boolean default.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            'n/a
        End Function

#End Region
    End Class
#End Region
End Namespace
