#Region " Imports "
Imports System.Xml
Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Common
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports VisualHint.SmartPropertyGrid
#End Region

Namespace DocData
    ''' <summary>
    ''' A page element that draws one number line. Its settings are edited in the property grid,
    ''' laid out as one row holding one NumberLineItem, and saved as General properties plus
    ''' padding.
    ''' </summary>
    Public Class NumberLineElement
        Inherits DesignElement


        ''' <summary>
        ''' The setter stores any value; the 1 to 20 range is applied through the validator
        ''' attribute when editing in the grid. The same holds for StartPoint, Increment and
        ''' LineWidth.
        ''' </summary>
        Private _units As Integer = 2   ' Valid for 1 to 20
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20), _
         Browsable(True)> _
         Public Property Units() As Integer
            Get
                Return _units
            End Get
            Set(ByVal Value As Integer)
                _units = Value
            End Set
        End Property

        Private _startPoint As Integer  ' Valid from -10,000 to 10,000
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), -10000, 10000)> _
         Public Property StartPoint() As Integer
            Get
                Return _startPoint
            End Get
            Set(ByVal Value As Integer)
                _startPoint = Value
            End Set
        End Property

        Private _increment As Integer = 5     ' Valid from 1 to 1000
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)> _
         Public Property Increment() As Integer
            Get
                Return _increment
            End Get
            Set(ByVal Value As Integer)
                _increment = Value
            End Set
        End Property

        Private _showUnitNumbers As Boolean = True ' Show numbers?
        <Browsable(True), _
         PropertyValueDisplayedAs(New String() {"", ""})> _
         Public Property ShowUnitNumbers() As Boolean
            Get
                Return _showUnitNumbers
            End Get
            Set(ByVal Value As Boolean)
                _showUnitNumbers = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by the constructor. Clone and Dispose call into this field without a check, so it
        ''' must never be left Nothing.
        ''' </summary>
        Private _myFont As Font
        <PropertyFeel("Underline", "list"), _
         PropertyValueDisplayedAs("Bold", "Yes", "No"), _
         Browsable(True), _
         PropertyFeel("Bold", "list"), _
         PropertyFeel("Italic", "list"), _
         PropertyValueDisplayedAs("Underline", "Yes", "No"), _
         PropertyValueDisplayedAs("Italic", "Yes", "No"), _
         PropertyFeel("Size", "editupdown"), _
         PropertyFeel("Size", "editupdown"), _
         PropertyFeel("Name", "editlist"), _
         PropertyLook("Name", GetType(PropertyFontNameLook))> _
         Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                _myFont = Value
            End Set
        End Property

        Private _numberColor As Color = Color.Black
        <Browsable(True), _
         ForceEditor(), _
         Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
         Public Property NumberColor() As Color
            Get
                Return _numberColor
            End Get
            Set(ByVal Value As Color)
                _numberColor = Value
            End Set
        End Property

        Private _lineColor As Color = Color.Black
        <Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
         Browsable(True), _
         ForceEditor()> _
         Public Property LineColor() As Color
            Get
                Return _lineColor
            End Get
            Set(ByVal Value As Color)
                _lineColor = Value
            End Set
        End Property

        Private _lineWidth As Integer = 1
        <Browsable(True), _
         PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)> _
         Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal Value As Integer)
                _lineWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the properties for the object.
        ''' </summary>
        ''' <param name="propGrid"></param>
        ''' <remarks>This method is called when the object is selected, and it adds the exposed
        ''' properties to the property grid. This method should be called in the classes derived from 
        ''' this class.
        ''' </remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            ' Create first pane
            Dim pane As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            ' The pane is tagged Category and each setting row DocumentRefresh, so the two kinds
            ' of row can be told apart by their tag.
            pane.Property.Tag = PropertyTagEnumeration.Category

            '***CATEGORY 1A: GENERAL ***
            Dim propEnum As PropertyEnumerator = Nothing

            ' Units
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Units", Me, "Units", "")
            ' These comment texts quote the validator ranges on the properties, so change both
            ' together.
            propEnum.Property.Comment = "Sets the number of units shown on the number line. Valid range: 1 to 20"
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' StartPoint
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Start Point", Me, "StartPoint", "")
            propEnum.Property.Comment = "Sets the first point on the number line. Valid range: -10000 to 10000"
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' Increment
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Increment", Me, "Increment", "")
            propEnum.Property.Comment = "Sets the amount by which the number line is incremented. Valid range: 1 to 1000"
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh

            ' Show Numbers
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.CheckBox, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
            ' A Boolean row gets the checkbox feel and look instead of plain value editing.
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook()
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Sets whether the unit numbers are shown on the number line."

            'Font
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Font", Me, "MyFont", "", _
                New PropertyHideAttribute("GdiCharSet"), New PropertyHideAttribute("GdiVerticalFont"), _
                New PropertyHideAttribute("Strikeout"), New PropertyHideAttribute("Unit"))
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The font used to display the number line units. Press the ellipsis button to display the font selection dialog."

            ' Number Color
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Number Color", Me, "NumberColor", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

            ' Line Color
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.General, "Line Color", Me, "LineColor", "")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

            ' Line Width
            propEnum = propGrid.AppendProperty(pane, PropertyIdEnumeration.UpDownButton1, "Line Width", Me, "LineWidth", "")
            ' The up/down feel only steps the value; the 1 to 4 limit still comes from the
            ' validator attribute on LineWidth.
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            propEnum.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propEnum.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

            'Get properties for base classes
            Padding.GetProperties(propGrid, Nothing)
        End Sub

        ''' <summary>
        ''' Initializes an instance of the NumberLineElement class.
        ''' </summary>
        ''' <remarks>This creates a default element.</remarks>
        Public Sub New()
            MyBase.New()
            ' A 12 point sans serif font is the default for the unit numbers, and Clone and
            ' Dispose rely on it being set.
            MyFont = Utilities.GetFullStyleSansSerifFont(12)
            ElementName = "NumberLineElement"
            Name = "Number Line"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 5
            Padding.Bottom = 5
            ' The border is never added to the grid, written or read back for this element, so
            ' these constructor values are what layout uses. With LineWidth 0 the border adds
            ' nothing to the element height.
            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False
            OkToPrintForEvaluation = True   ' Print for evaluation
        End Sub

        ''' <summary>
        ''' Adds the object to the given DisplayColumn
        ''' </summary>
        ''' <param name="column">The column to which the object is added</param>
        ''' <remarks>This method reads values from this object and adds the resulting DisplayElement to the 
        ''' given pagw.
        ''' </remarks>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim paddingLeft, paddingRight As Integer
            Dim itemWidth As Integer
            paddingLeft = Padding.Left
            paddingRight = Padding.Right
            ' Only padding is taken off the width, because this element keeps a zero border. A
            ' 600-wide column with the default 0 and 0 padding gives a 600-wide line; padding of
            ' 20 and 20 gives 560.
            itemWidth = column.Width - paddingLeft - paddingRight

            'Create the new display element
            Dim ele As New DisplayElement
            ele.DataElementIndex = Index
            ele.DataSectionIndex = column.SectionIndex
            ele.Width = column.Width
            ele.Padding = Padding
            ele.Border = Border
            ele.OkToPrintForEvaluation = OkToPrintForEvaluation

            ' Create the row.
            Dim row As New DisplayRow(column.Width, paddingLeft)

            'Create the number line.
            Dim myNumberLine As New Items.NumberLineItem(NumberColor, LineColor, itemWidth, LineWidth)
            myNumberLine.ElementIndex = Index
            myNumberLine.SectionIndex = column.SectionIndex
            ' Setup takes its position from the new row, and the row reads its height from the
            ' item afterwards, so Setup must stay ahead of the height assignment below.
            myNumberLine.Setup(row.CurrentLeft, row.CurrentTop, Units, StartPoint, _
                    Increment, ShowUnitNumbers, MyFont)

            row.Height = myNumberLine.Height
            row.MyItems.Add(myNumberLine)
            ' The element height is the single row plus top and bottom padding plus twice the
            ' border width. With the defaults of 5, 5 and a zero border, an item 40 high makes the
            ' element 50 high, and that is added to the column.
            ele.Height += row.Height
            ele.Rows.Add(row)
            ' Adjust for padding
            ele.Height += (Padding.Top + Padding.Bottom + Border.LineWidth * 2)
            ' Add height to the column
            column.Height += ele.Height
            column.Elements.Add(ele)
        End Sub

        ''' <summary>
        ''' Applies a font change to the text if appropriate.
        ''' </summary>
        ''' <param name="applyChangeTo">An ApplyFormatChange structure indicating what the font is applied to.</param>
        ''' <param name="newFont">The font for the text.</param>
        ''' <remarks>Because this element does not contain text the body of this method is empty.</remarks>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, _
                            ByVal newFont As Font)
        End Sub

        ''' <summary>
        ''' Applies a font color change to the text if appropriate.
        ''' </summary>
        ''' <param name="applyChangeTo">An ApplyFormatChange structure indicating what the font color is applied to.</param>
        ''' <param name="newColor">The color for the text.</param>
        ''' <remarks>Because this element does not contain text the body of this method is empty.</remarks>
        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, _
                            ByVal newColor As Color)
        End Sub

        ''' <summary>
        ''' Writes the element using an XMLTextWriter
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to which the element is written</param>
        ''' <returns>The XmlTextWriter to which the element was written</returns>
        ''' <remarks>This method is called when the user formats the element. It accepts an 
        ''' XmlTextWriter and returns the XmlTextWriter. The root node must be started and 
        ''' ended by the code that calls this method.</remarks>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Only the General properties and the padding are saved, in that order, and
            ' ReadElement reads the same two groups. Border is left out, so a loaded element keeps
            ' the border set by the constructor.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' General
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base classes
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes the element's options using an XMLTextWriter
        ''' </summary>
        ''' <param name="writer">The XmlTextWriter to which the element is written</param>
        ''' <returns>The XmlTextWriter to which the element's options were written</returns>
        ''' <remarks>This method is called during application start-up to read the document's initial format
        ''' settings. It accepts an XmlTextWriter and returns the XmlTextWriter. The root node must be 
        ''' started and ended by the code that calls this method.</remarks>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Options carry exactly the same content as a saved element, so the defaults template
            ' and a document share one format.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            ' General
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            ' Base classes
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Reads the element using an XMLNodeIterator containing an XPathNodeIterator
        ''' </summary>
        ''' <param name="iterator">The XPathNodeIterator from which the element is read.</param>
        ''' <remarks>This method is called when the user opens a saved file. It accepts 
        ''' an XPathNodeIterator and uses it to read the file into the element object.</remarks>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A Nothing iterator leaves every current value in place without an error, here and in
            ' ReadOptions.
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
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
                XmlUtilities.ReadProperties(iterator, Me, "General")
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Creates a copy of a NumberLineElement
        ''' </summary>
        ''' <returns>An NumberLineElement that represents a deep copy of the current object.</returns>
        ''' <remarks>This method provide a deep copy when cloning is needed.</remarks>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone leaves the copy sharing field references. The font is cloned because
            ' Dispose disposes _myFont, so a shared font would be disposed under the other
            ' element. Padding is cloned so changing one element's padding does not move the
            ' other.
            Dim ele As NumberLineElement = DirectCast(Me.MemberwiseClone(), NumberLineElement)
            ' Copy a new font
            ele.MyFont = DirectCast(MyFont.Clone(), Font)
            ' Copy a new padding
            ele.Padding = DirectCast(Padding.Clone(), PaddingProperties)


            ' Call the clone method for base classes
            ele = DirectCast(MyBase.Clone(ele), NumberLineElement)
            Return ele
        End Function

        ''' <summary>
        ''' Displays the appropriate form for the user to modify a particular node.
        ''' </summary>
        ''' <param name="propertyId">The Id of the property to be edited.</param>
        ''' <returns>The boolean value True if the node is successfully edited and False otherwise.</returns>
        ''' <remarks>Because no editing functionality is needed for a number line, this just returns False.
        ''' </remarks>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            ' No dialog is shown, so callers always get False, meaning nothing was changed.
            Return False
        End Function

#Region " IDisposable Members "

        ''' <summary>
        ''' Disposes the object
        ''' </summary>
        ''' <param name="disposing"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The flag is set even when nothing was disposed, so a second call never disposes the
            ' font twice.
            If Disposed = False Then
                ' Dispose of any unmanaged state

                If disposing Then
                    ' Dispose of any managed state
                    _myFont.Dispose()
                End If
            End If
            Disposed = True
        End Sub
#End Region

    End Class
End Namespace
