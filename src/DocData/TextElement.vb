#Region " Imports "
Imports System.Xml
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Dialogs
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports VisualHint.SmartPropertyGrid

#End Region

Namespace DocData
    ''' <summary>
    ''' A page element holding a block of text that is wrapped to the column width, laid out one row
    ''' per line, and saved with its General properties, border and padding.
    ''' </summary>
    Public Class TextElement
        Inherits DesignElement

        Private _text As String = "This is my text block."
        <Browsable(True), _
         Editor(GetType(TextEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                ' Nothing is ignored and the previous text kept. Longer text is cut to its first
                ' 5000 characters, so a 5200-character paste keeps 5000.
                If Not (Value) Is Nothing Then
                    ' Set a maximum label length for the Text block
                    If Value.Length > 5000 Then
                        _text = Value.Substring(0, 5000)
                    Else
                        _text = Value
                    End If
                End If
            End Set
        End Property

        Private _myFont As Font
        <PropertyValueDisplayedAs("Italic", "Yes", "No"), _
            PropertyValueDisplayedAs("Underline", "Yes", "No"), _
            PropertyValueDisplayedAs("Bold", "Yes", "No"), _
            PropertyLook("Name", GetType(PropertyFontNameLook)), _
            PropertyFeel("Underline", "list"), _
            PropertyFeel("Bold", "list"), _
            PropertyFeel("Italic", "list"), _
            PropertyFeel("Size", "editupdown"), _
            PropertyFeel("Size", "editupdown"), _
            PropertyFeel("Name", "editlist"), _
            Browsable(True)> _
         Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                ' Validate that the font doesn't exceed 144 points.
                If Not Value Is Nothing AndAlso Value.Size < 145 Then
                    ' Size is compared in the font's own unit. Fonts of 145 and above, or Nothing,
                    ' are dropped silently and the previous font stays, which also covers fonts
                    ' sent through ApplyFontChange.
                    _myFont = Value
                End If
            End Set

        End Property

        Private _myColor As Color = Color.Black
        <Browsable(True), _
         ForceEditor(), _
         Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
         Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property

        Private _myBackgroundColor As Color = Color.White
        <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
         Browsable(True), _
         ForceEditor()> _
         Public Property MyBackgroundColor() As Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal Value As Color)
                _myBackgroundColor = Value
            End Set
        End Property

        Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left
        <Browsable(True)> _
         Public Property TextAlignment() As AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(ByVal Value As AlignmentEnumeration)
                _textAlignment = Value
            End Set
        End Property

        Private _editBorder As String = String.Empty
        <TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
        Public Property EditBorder() As String
            Get
                Return _editBorder
            End Get
            Set(ByVal Value As String)
                _editBorder = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the properties for the object.
        ''' </summary>
        ''' <param name="propGrid">The property grid to which the properties are appended.</param>
        ''' <remarks>This method should be called in the classes derived from 
        ''' this class. The method is called when the object is selected, and it adds the exposed
        ''' properties to the property grid.
        ''' </remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            'Create first pane
            Dim pane As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            ' The pane is tagged Category and each setting row DocumentRefresh.
            pane.Property.Tag = PropertyTagEnumeration.Category
            '***CATEGORY 1A: GENERAL ***
            Dim propEnum As PropertyEnumerator = Nothing

            'Text
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Text", Me, "Text", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            ' The comment texts quote the limits enforced by the Text and MyFont setters, so
            ' change them together.
            propEnum.Property.Comment = "Sets the text for the title. Maximum length is 5000 characters."

            'Font
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Font", Me, "MyFont", "", _
                New PropertyHideAttribute("GdiCharSet"), New PropertyHideAttribute("GdiVerticalFont"), _
                New PropertyHideAttribute("Strikeout"), New PropertyHideAttribute("Unit"))
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            ' Color
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Color", Me, "MyColor", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."

            ' Background Color
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Background Color", Me, "MyBackgroundColor", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            ' Alignment
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Text Alignment", Me, "TextAlignment", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Determines the alignment for the text."

            ' Edit Border
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.ButtonEditBorder, "Edit Border", Me, "EditBorder", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Sets the border visibility, color, style, and line width."

            'Get properties for base classes
            Padding.GetProperties(propGrid, Nothing)
        End Sub

        ''' <summary>
        ''' Initializes an instance of the TextElement class. These are default publicly
        ''' exposed properties.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' A 12 point sans serif font is the default, and it also passes the 144 point check in
            ' the MyFont setter.
            MyFont = Utilities.GetFullStyleSansSerifFont(12)
            ElementName = "TextBlockElement"
            Name = "Text Block"
            ' Padding of 10 on each side means a border-free block loses 20 from the column width
            ' and adds 20 to its height.
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            ' Only the border width is set here; the sides are left as the base class sets them.
            ' With width 0 the border takes no space in layout.
            Border.LineWidth = 0
            ' Enumerator indicating this element should be printed for evaluation
            OkToPrintForEvaluation = True   ' Print for evaluation
        End Sub

        ''' <summary>
        ''' Adds the object to the given DisplayColumn
        ''' </summary>
        ''' <param name="column">The column to which the object is added</param>
        ''' <remarks>This method reads values from the object and adds the resulting DisplayElement to the 
        ''' given column.
        ''' </remarks>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim textArray() As String = Nothing
            ' Blank or whitespace-only text is replaced through the Text property, so the stored
            ' text itself changes, not only what is laid out. Text is never Nothing here because
            ' the setter ignores Nothing and the field starts non-empty.
            If Text.Trim() = String.Empty Then Text = My.Resources.LabelSpace
            Dim rowHeight, lineWidth As Integer
            Dim leftPaddingLeftBorder As Integer = Padding.Left + Border.LineWidth
            Dim rightPaddingRightBorder As Integer = Padding.Right + Border.LineWidth
            ' The border width is taken off twice in all: once in each side offset. A 500-wide
            ' column with 10 and 10 padding and a 2-wide border gives 500 - 12 - 12 = 476.
            lineWidth = column.Width - leftPaddingLeftBorder - rightPaddingRightBorder
            ' Create the new display element
            Dim ele As New DisplayElement
            ele.DataElementIndex = Index
            ele.DataSectionIndex = column.SectionIndex
            ele.Width = column.Width
            ele.BackgroundColor = MyBackgroundColor
            ele.Padding = Padding
            ele.Border = Border
            ' Print for evaluation
            ele.OkToPrintForEvaluation = OkToPrintForEvaluation
            textArray = Utilities.GetTextLines(Text, lineWidth, MyFont)
            ' For each item in the text array, create a new row and add that row as a 
            ' TextLineItem.
            ' Row height is constant for each label, and is equal to the height 
            ' of the font in points.
            rowHeight = Utilities.GetFontHeight(MyFont)
            ' The loop stops at Length - 2, so the final entry returned by GetTextLines never
            ' becomes a row; changing the bound changes how many rows are laid out.
            For i As Integer = 0 To textArray.Length - 2
                ' Create the row.
                Dim row As New DisplayRow(lineWidth, leftPaddingLeftBorder)
                ' Create the item.
                Dim itm As New Items.TextLineItem(textArray(i), MyFont, MyColor, _
                    lineWidth, TextAlignment)
                itm.ElementIndex = Index
                itm.SectionIndex = column.SectionIndex
                itm.SetLocationLeft(row.CurrentLeft, lineWidth)
                itm.SetLocationTop(row.CurrentTop)
                itm.Height = rowHeight
                row.Height = rowHeight
                row.MyItems.Add(itm)
                ' Row height is constant for the Text block, and is equal to RowHeight.
                ele.Height += row.Height
                ele.Rows.Add(row)
            Next
            ' Adjust for padding.
            ele.Height += (Padding.Top + Padding.Bottom + Border.LineWidth * 2)
            ' Add height to the column.
            column.Height += ele.Height
            column.Elements.Add(ele)
        End Sub

        ''' <summary>
        ''' Applies a font change to the text if appropriate.
        ''' </summary>
        ''' <param name="applyChangeTo">An ApplyFormatChange structure indicating what the font is applied to.</param>
        ''' <param name="newFont">The font for the text.</param>
        ''' <remarks>The font is applied only if the TextBlocks
        ''' property of applyChangeTo is true.</remarks>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, _
                            ByVal newFont As Font)
            ' The font still goes through the MyFont setter, so one of 145 or more is ignored even
            ' when TextBlocks is set.
            If applyChangeTo.TextBlocks AndAlso Not newFont Is Nothing Then
                MyFont = newFont
            End If
        End Sub

        ''' <summary>
        ''' Applies a font color change to the text if appropriate.
        ''' </summary>
        ''' <param name="applyChangeTo">An ApplyFormatChange structure indicating what the font color is applied to.</param>
        ''' <param name="newColor">The color for the text.</param>
        ''' <remarks>ApplyFontColorChange is applied to the font only if the TextBlocks property of applyChangeTo is true.</remarks>
        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, _
                            ByVal newColor As Color)
            ' Nothing for a Color structure is its default value, equal to Color.Empty, so an
            ' empty color leaves MyColor unchanged.
            If applyChangeTo.TextBlocks AndAlso newColor <> Nothing Then
                MyColor = newColor
            End If
        End Sub


        ''' <summary>
        ''' Writes the element using an XmlTextWriter
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to which the element is written</param>
        ''' <returns>The XmlTextWriter to which the element was written</returns>
        ''' <remarks>This method is called when the user formats the element. It accepts an 
        ''' XmlTextWriter and returns the XmlTextWriter. The calling code must start and end the
        ''' root node and begin and end the node or nodes defining the PageElement section.</remarks>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' General properties, border and padding are written in this order, and ReadElement
            ' and ReadOptions read the same three groups in the same order.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' General
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base classes
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes the element's options using an XmlTextWriter
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to which the element is written</param>
        ''' <returns>The XmlTextWriter to which the element's options were written</returns>
        ''' <remarks>This method is called during application start-up and when a new document is 
        ''' started to read the document's initial format settings. It accepts an XmlTextWriter 
        ''' and returns the XmlTextWriter. The root node must be started and ended by the code
        ''' that calls this method</remarks>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' Options carry the same content as a saved element, so the defaults template and a
            ' document share one format.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' General
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base classes
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads the element using an XmlNodeIterator containing an XPathNodeIterator
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator from which the element is read.</param>
        ''' <remarks>This method is called when the user opens a saved file. It accepts 
        ''' an XPathNodeIterator and uses it to read the file into the element object. </remarks>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A Nothing iterator leaves every current value in place, here and in ReadOptions.
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Reads the element's options using an XMLNodeIterator containing an XPathNodeIterator
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator from which the element's options are read.</param>
        ''' <remarks>This method is called during program start-up when an OptionsTemplate.xml
        ''' file exists to set the default format of the newly-initiated document.  
        ''' It accepts an XPathNodeIterator and uses it to read the file to initialize values 
        ''' in the element object.</remarks>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Displays the appropriate form for the user to modify a particular node.
        ''' </summary>
        ''' <param name="propertyId">The Id of the property to be edited.</param>
        ''' <returns>The boolean value True if the node is successfully edited and False otherwise.</returns>
        ''' <remarks>This method is associated with the ability to edit text on the schema. Not all elements will
        ''' be able to be edited in this way. For example, a User defined element or a graphic may not 
        ''' have this property.
        ''' </remarks>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            ' RetValue is never set, so any result other than OK returns False with Text
            ' untouched. propertyId is not looked at: every property opens the same text dialog.
            Dim RetValue As Boolean
            ' Regardless of whether we're editing a Title or a Text Block, we're showing the same
            ' kind of form.
            Using dlg As New FormTextEditor
                dlg.MyText = Text
                Dim dr As DialogResult = dlg.ShowDialog()
                If dr = DialogResult.OK Then
                    ' The edited text goes through the Text setter, so it is cut to 5000 characters as
                    ' well.
                    Text = dlg.MyText
                    Return True
                End If
            End Using
            Return RetValue
        End Function

        ''' <summary>
        ''' Creates a copy of a TextElement
        ''' </summary>
        ''' <returns>An TextElement that represents a deep copy of the current object.</returns>
        Public Overrides Function Clone() As Object
            ' Border and padding are cloned so the copy can be restyled on its own. Text and the
            ' color fields need no copy, since strings cannot change and colors are structures
            ' copied with the object.
            Dim ele As TextElement = DirectCast(Me.MemberwiseClone(), TextElement)
            ' Copy the border
            ele.Border = DirectCast(Border.Clone(), BorderProperties)
            ' Copy a new padding
            ele.Padding = DirectCast(Padding.Clone(), PaddingProperties)
            ' Call the clone method for base classes
            ele = DirectCast(MyBase.Clone(ele), TextElement)
            Return ele
        End Function
    End Class
End Namespace
