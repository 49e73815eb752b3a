' Describes a picture element in a document design. It lists its settings in a property grid and
' saves and loads them as XML. It lays itself out as a one-row display element whose height comes
' from FrameHeight, and it lets the user swap the image through a picture editor dialog. Grid
' entries bind to the auto-implemented properties by the name strings passed to AppendProperty, so
' renaming a property also means changing those strings. Writing and reading both handle general
' properties first, then border, then padding. Clone gives the copy its own Border and Padding
' objects so the copy can be edited without touching the original.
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

#Region "Image Element Class"

    Public Class ImageElement
        Inherits DesignElement

#Region "Publicly Auto-Implemented Properties"
        <Browsable(True)> _
        Public Property CurrentImage() As Image

        <Browsable(True)> _
        Public Property MyPicture() As String = String.Empty

        <Browsable(True)> _
        Public Property SizeMode() As PictureSizeModeEnumeration = PictureSizeModeEnumeration.Normal

        ''' <summary>
        ''' The validator keeps grid edits to 10 through 800. Code that sets FrameHeight directly is
        ''' not checked here, and the value goes unchanged into the row height in
        ''' AddToDisplayColumn.
        ''' </summary>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 800), Browsable(True)> _
        Public Property FrameHeight() As Integer = 200

        <Browsable(True)> _
        Public Property PictureAlign() As AlignmentEnumeration = AlignmentEnumeration.Left

        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        Public Property EditBorder() As String = String.Empty
#End Region

        'Remember, any child classes should also override GetProperties and the Parse method
        ''' <summary>
        ''' Returns the current collection of smartnames for use
        ''' </summary>
        ''' <remarks>This should be called from the child class so that the child properties are at the top</remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' A missing grid throws at once rather than quietly adding nothing.
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            'create the general category root - this will be called first from the element position
            Dim enumGeneral As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")

            'tag the root category as PropertyTagEnumeration.Category - this will assist in property lookups for matching
            enumGeneral.Property.Tag = PropertyTagEnumeration.Category

            'Append a temp PropertyEnumerator
            Dim enumProperty As PropertyEnumerator = Nothing

            'picture
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.ButtonEditElement, "Picture", _
                                                   Me, "MyPicture", "")
            ' The editbutton feel puts an ellipsis button on the entry, which the grid comment
            ' below tells the user to click.
            enumProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            ' Every entry of this element is tagged DocumentRefresh, while the root category is
            ' tagged Category, so tag-based lookups can tell the two kinds apart.
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "To select or modify a picture, " + _
                                            "click the ellipsis button to display the Picture Editor."

            'size mode
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.General, "Size Mode", _
                                                   Me, "SizeMode", "")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Determines how the picture is sized. " + _
                                            "In Normal Mode, the picture's aspect ratio is maintained. " + _
                                            "In Stretch Mode, the width of the picture is stretched to fill the picture frame."

            '100's of an inch
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.UpDownButton5, "Picture Size", _
                                                   Me, "FrameHeight", "")
            ' The up-down feel steps the number. Its limits come from the validator on
            ' FrameHeight, not from this call.
            enumProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Sets the height of the picture " + _
                                             "in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). " + _
                                             "The picture width is automatically adjusted to maintain the image's " + _
                                             "aspect ratio. Valid range is 10 to 800."

            'alignment
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.General, "Alignment", _
                                                   Me, "PictureAlign", "")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Determines the alignment for " + _
                                            "the image within the picture frame."

            'border
            enumProperty = propGrid.AppendProperty(enumGeneral, PropertyIdEnumeration.ButtonEditBorder, "Edit Border", _
                                                   Me, "EditBorder", "")
            enumProperty.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            enumProperty.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            enumProperty.Property.Comment = "Sets the border visibility, color, style, and line width."

            'add base properties
            Padding.GetProperties(propGrid, Nothing)
        End Sub

        ''' <summary>
        ''' With these defaults a new picture has no padding, a zero-width border and FrameHeight
        ''' 200. It therefore adds exactly 200 to its display element's starting height.
        ''' </summary>
        Public Sub New()

            ElementName = "ImageElement"
            Name = "Picture"
            CurrentImage = My.Resources.DefaultHeaderImage
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 0
            Padding.Bottom = 0

            ' A zero border width means the border term in AddToDisplayColumn, LineWidth * 2, adds
            ' nothing to the height.
            Border.LineWidth = 0

            OkToPrintForEvaluation = True
        End Sub

        ''' <summary>
        ''' Builds one display element holding one row and one image item, appends it to the column
        ''' and grows the column's height by the element's height, so the next element stacks below
        ''' this one.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim left As Integer = Padding.Left
            Dim right As Integer = Padding.Right
            ' The image area leaves room for the side padding. For example, a 600-wide column with
            ' left and right padding of 10 gives a 580-wide item, while the display element itself
            ' keeps the full 600.
            Dim itemWidth As Integer = column.Width - left - right

            Dim element As New DisplayElement
            element.DataElementIndex = Index
            element.DataSectionIndex = column.SectionIndex
            element.Width = column.Width
            element.Padding = Padding
            element.Border = Border
            element.OkToPrintForEvaluation = OkToPrintForEvaluation

            ' The row starts at the left padding offset, so the item placed at row.CurrentLeft
            ' sits inside the padding.
            Dim row As New DisplayRow(column.Width, left)

            Dim myItem As New ImageItem(CurrentImage, itemWidth, FrameHeight, SizeMode, PictureAlign)
            myItem.ElementIndex = Index
            myItem.SectionIndex = column.SectionIndex
            myItem.SetLocationLeft(row.CurrentLeft, itemWidth)
            myItem.SetLocationTop(row.CurrentTop)
            ' The row is always FrameHeight tall, whatever the image's own pixel size; the item
            ' receives the same height.
            row.Height = FrameHeight
            row.MyItems.Add(myItem)

            element.Height += row.Height
            element.Rows.Add(row)
            ' Vertical padding and both border edges are added after the row. For example,
            ' FrameHeight 200, top and bottom padding 5 and a border width of 1 give 200 + 10 + 2
            ' = 212 on top of the starting height.
            element.Height += Padding.Top + Padding.Bottom + Border.LineWidth * 2
            ' The column grows by the element's full height, including padding and border, which
            ' places the next element below this one.
            column.Height += element.Height
            column.Elements.Add(element)

        End Sub

        ''' <summary>
        ''' Font changes are ignored because nothing in this element's layout uses a font.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
            'n/a
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
            'n/a
        End Sub

#Region "Element Format Serialization Methods"
        'Remember, any child classes should also override the WriteElement, WriteSpecificProperties and Parse method
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A null writer throws instead of producing a partial document.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            'write the root element
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write the general properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write the border properties
            writer = Border.WriteProperties(writer)

            'write the padding properties
            writer = Padding.WriteProperties(writer)

            'close the root element
            writer.WriteEndElement()

            ' Each helper returns a writer that is reassigned before the next step, and the final
            ' one is handed back so the caller can go on writing after this element.
            Return writer
        End Function

        ''' <summary>
        ''' Writes the same content as WriteElement: general properties, then border, then padding,
        ''' all inside one element named by ElementName.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write the general properties
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'write the border properties
            writer = Border.WriteProperties(writer)

            'write the padding properties
            writer = Padding.WriteProperties(writer)

            'close the root element
            writer.WriteEndElement()

            Return writer
        End Function


        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' Unlike the writers, a null iterator is skipped silently and leaves every property at
            ' its current value.
            If iterator Is Nothing Then Exit Sub

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")

            'read border properties
            Border.ReadProperties(iterator)

            'read padding properties
            Padding.ReadProperties(iterator)

        End Sub

        ''' <summary>
        ''' Reads the same three groups, in the same order, as ReadElement.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            'parse any general properties
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")

            'read border properties
            Border.ReadProperties(iterator)

            'read padding properties
            Padding.ReadProperties(iterator)


        End Sub
#End Region

#Region "Item manipulation methods"

        ''' <summary>
        ''' The property id is ignored; this always opens the picture editor, seeded with the
        ''' current image.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            Using myEditor As New Dialogs.FormPictureEditor
            myEditor.SelectedImage = CurrentImage
            ' The Using block disposes the dialog even when the code returns from inside it.
            Dim result As DialogResult = myEditor.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                ' The image is replaced only on OK; any other dialog result keeps the current
                ' image.
                CurrentImage = myEditor.SelectedImage
                Return True
            Else
                ' Nothing in a Boolean function evaluates to False, so a cancelled dialog reports
                ' that nothing changed.
                Return Nothing
            End If
            End Using
        End Function

        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' A null item ends the function with its default False result, without opening the
            ' dialog.
            If item Is Nothing Then
                Exit Function
            End If

            Using myEditor As New Dialogs.FormPictureEditor
            myEditor.SelectedImage = CurrentImage
            Dim result As DialogResult = myEditor.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                CurrentImage = myEditor.SelectedImage
                Return True
            Else
                Return Nothing
            End If
            End Using
        End Function

#End Region

#Region "Clone Method"
        ''' <summary>
        ''' After MemberwiseClone alone, the copy would share the Border and Padding objects with
        ''' this element, so an edit to one would show in the other.
        ''' </summary>
        Public Overrides Function Clone() As Object
            'let default mechanism take care of value types
            Dim element As ImageElement = CType(Me.MemberwiseClone, ImageElement)

            'handle reference types specifically
            element.Border = DirectCast(Border.Clone, Properties.Common.BorderProperties)
            element.Padding = DirectCast(Padding.Clone, Properties.Common.PaddingProperties)
            ' The shallow copy, now with its own Border and Padding, is passed to the Clone
            ' overload that takes an element, and that overload's result is what gets returned.
            element = CType(Clone(element), ImageElement)
            Return element
        End Function
#End Region

    End Class

#End Region
End Namespace
