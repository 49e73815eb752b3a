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

#Region "Line Space Element"
    ''' <summary>
    ''' A blank vertical spacer in a page column. Only MyHeight is saved, and padding and border
    ''' stay as the constructor sets them.
    ''' </summary>
    Public Class LineSpaceElement
        Inherits DesignElement

#Region "Public Properties"
        ''' <summary>
        ''' The value is in hundredths of an inch, so the default 10 is a tenth of an inch. The grid
        ''' accepts 1 to 100.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> _
        Public Property MyHeight() As Integer = 10
#End Region

        'Remember, any child classes should also override GetProperties and the Parse method
        ''' <summary>
        ''' Returns the current collection of smartnames for use
        ''' </summary>
        ''' <remarks>This should be called from the child class so that the child properties are at the top</remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' Unlike the other elements, no padding properties are appended, so the grid shows
            ' only Height.
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            'create the general category root - this will be called first from the element position
            Dim enumGeneral As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            'tag the root category as PropertyTagEnumeration.Category - this will assist in property lookups for matching
            enumGeneral.Property.Tag = PropertyTagEnumeration.Category

            'Append a temp PropertyEnumerator
            Dim enumProperty As PropertyEnumerator = Nothing

            'height
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.UpDownButton5, "Height", _
                                                   Me, "MyHeight", "")
            enumProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Sets the height of the line spacing " + _
                                            "in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " + _
                                            "Valid range is 1 to 100."

        End Sub

        ''' <summary>
        ''' Zero padding and no border mean the element's height is exactly the item's height.
        ''' </summary>
        Public Sub New()

            ElementName = "LineSpaceElement"
            Name = "Line Space"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 0
            Padding.Bottom = 0

            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False

            OkToPrintForEvaluation = True
        End Sub

        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim element As New DisplayElement
            element.DataElementIndex = Index
            element.DataSectionIndex = column.SectionIndex
            element.Width = column.Width
            element.Padding = Padding
            element.Border = Border
            element.OkToPrintForEvaluation = OkToPrintForEvaluation

            ' The row starts at the column's own left edge and spans the full width, because the
            ' spacer has no side padding.
            Dim row As New DisplayRow(column.Width, column.Left)

            Dim myItem As New LineSpaceItem(MyHeight, column.Width)
            ' The spacer takes the column's background color so that it blends into the column.
            myItem.BackgroundColor = column.BackgroundColor
            myItem.ElementIndex = Index
            myItem.SectionIndex = column.SectionIndex
            myItem.SetLocationLeft(row.CurrentLeft, column.Width)
            myItem.SetLocationTop(row.CurrentTop)
            ' The row height comes from the item rather than from MyHeight directly.
            row.Height = myItem.Height
            row.MyItems.Add(myItem)

            element.Height += row.Height
            element.Rows.Add(row)
            ' With the zero padding and border set in the constructor, this adds nothing.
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
        'Remember, any child classes should also override the WriteElement, WriteSpecificProperties and Parse method
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' Only the general properties are written, so padding and border are never stored for
            ' this element.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            'write the root element
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write the general properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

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

            'close the root element
            writer.WriteEndElement()

            Return writer
        End Function


        ''' <summary>
        ''' A null iterator leaves MyHeight unchanged.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")

        End Sub
#End Region

#Region "Clone Method"
        ''' <summary>
        ''' MemberwiseClone copies fields shallowly, and the result is then passed to the Clone
        ''' overload that takes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'let default mechanism take care of value types
            Dim element As LineSpaceElement = CType(Me.MemberwiseClone, LineSpaceElement)

            'handle reference types specifically
            element = CType(Clone(element), LineSpaceElement)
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
