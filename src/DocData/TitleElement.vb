' Represents a design element that shows a block of title text, holding its text, font, colors and
' alignment. GetProperties binds property grid rows to these properties by name, and
' AddToDisplayColumn turns the text into one row per line inside a DisplayElement added to a
' column. The write and read methods pair up by handling the same General, border and padding
' groups in the same order. The Text and MyFont setters enforce the 1000-character and font size
' limits, so every path that assigns them, including the editor dialog and ApplyFontChange, gets
' the same checks.
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Items

Namespace DocData
#Region "Title Element Class"
    Public Class TitleElement
        Inherits DesignElement
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Fields
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Private Fields "
        ''' <summary>
        ''' Default text until the user edits it; the setter never lets it become Nothing, so
        ''' AddToDisplayColumn can call Trim on it directly.
        ''' </summary>
        Private _text As String = "MY TITLE"
        Private _myFont As Font
        Private _myColor As Color = Color.Black
        Private _myBackgroundColor As Color = Color.White
        Private _textAlignment As ZallaLor.MathResourceStudio.Enums.AlignmentEnumeration = AlignmentEnumeration.Left
        ''' <summary>
        ''' Its value is not read in this class; the property gives the grid a row for the Edit
        ''' Border button.
        ''' </summary>
        Private _editBorder As String = String.Empty
#End Region
#Region " Public Properties "
        <System.ComponentModel.Browsable(True), System.ComponentModel.Editor(GetType(Properties.Editors.TextEditor), GetType(System.Drawing.Design.UITypeEditor))> _
      Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                ' A Nothing value is ignored and the old text kept; longer text is cut to its
                ' first 1000 characters, so a 1200-character paste keeps characters 0 to 999. The
                ' grid comment promises the same limit.
                If Value IsNot Nothing Then
                    If Value.Length > 1000 Then
                        _text = Value.Substring(0, 1000)
                    Else
                        _text = Value
                    End If
                End If
            End Set
        End Property
        <PropertyFeel("Size", "editupdown"), _
        PropertyFeel("Underline", "list"), _
        PropertyFeel("Bold", "list"), _
        PropertyFeel("Italic", "list"), _
        PropertyValueDisplayedAs("Underline", New String() {"Yes", "No"}), _
        PropertyValueDisplayedAs("Italic", New String() {"Yes", "No"}), _
        PropertyValueDisplayedAs("Bold", New String() {"Yes", "No"}), _
        PropertyFeel("Size", "editupdown"), _
        PropertyFeel("Name", "editlist"), _
        PropertyLook("Name", GetType(VisualHint.SmartPropertyGrid.PropertyFontNameLook)), _
        System.ComponentModel.Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal Value As Font)
                ' A Nothing font, or one whose Size is 145 or more, is dropped silently and the
                ' previous font stays; the grid text gives 144 points as the limit.
                If Value IsNot Nothing Then
                    If Value.Size < 145 Then
                        _myFont = Value
                    End If
                End If
            End Set
        End Property
        <System.ComponentModel.Browsable(True), ForceEditor(), System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal Value As Color)
                _myColor = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True), ForceEditor(), System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property MyBackgroundColor() As Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal Value As Color)
                _myBackgroundColor = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)> _
        Public Property TextAlignment() As ZallaLor.MathResourceStudio.Enums.AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(ByVal Value As ZallaLor.MathResourceStudio.Enums.AlignmentEnumeration)
                _textAlignment = Value
            End Set
        End Property
        ''' <summary>
        ''' Shown through the generic converter; GetProperties gives this row an edit button rather
        ''' than a plain text field.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
         Public Property EditBorder() As String
            Get
                Return _editBorder
            End Get
            Set(ByVal Value As String)
                _editBorder = Value
            End Set
        End Property
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Methods
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Public Methods "
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Properties used to populate the browser.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            ' All rows go into one General root category. The string after Me names the property
            ' to bind, so renaming Text, MyFont, MyColor, MyBackgroundColor, TextAlignment or
            ' EditBorder breaks the grid unless these strings change with it. Each row is tagged
            ' DocumentRefresh.
            Dim cate As PropertyEnumerator = propGrid.AppendRootCategory(PropertyIdEnumeration.General, "General")
            cate.Property.Tag = PropertyTagEnumeration.Category
            Dim propTitleText As PropertyEnumerator = Nothing
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.General, "Text", Me, "Text", "")
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "Sets the text for the title. Maximum length is 1000 characters."
            ' The Font row hides the GdiCharSet, GdiVerticalFont, Strikeout and Unit
            ' sub-properties of the font.
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.General, "Font", Me, "MyFont", "", New PropertyHideAttribute("GdiCharSet"), New PropertyHideAttribute("GdiVerticalFont"), New PropertyHideAttribute("Strikeout"), New PropertyHideAttribute("Unit"))
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.General, "Color", Me, "MyColor", "")
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.General, "Background Color", Me, "MyBackgroundColor", "")
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.General, "Text Alignment", Me, "TextAlignment", "")
            propTitleText.Property.Value.ForeColor = Color.MidnightBlue
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "Determines the alignment for the text."
            ' This row gets its own id, ButtonEditBorder, and the registered "editbutton" feel.
            propTitleText = propGrid.AppendProperty(cate, PropertyIdEnumeration.ButtonEditBorder, "Edit Border", Me, "EditBorder", "")
            propTitleText.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            propTitleText.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            propTitleText.Property.Comment = "Sets the border visibility, color, style, and line width."
            ' The padding rows come after the General category, supplied by the padding object
            ' itself.
            Padding.GetProperties(propGrid, Nothing)
        End Sub
#Region " Constructors "
        ''' <summary>
        ''' ElementName becomes the XML element name in WriteElement and WriteOptions, so changing
        ''' it changes the saved format. The title also gets a 16-point font, 10 units of padding on
        ''' each side and a one-unit border.
        ''' </summary>
        Public Sub New()
            MyFont = Utilities.GetFullStyleSansSerifFont(16)
            ElementName = "TitleElement"
            Name = "Title"
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 1
            OkToPrintForEvaluation = True
        End Sub
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Edit
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Edit "
        ''' <summary>
        ''' Builds one DisplayElement for the title and appends it to the column, growing the
        ''' column's height by the element's height.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim displayTextLines() As String = Nothing
            ' Blank or whitespace-only text is replaced through the Text setter with a resource
            ' label, so the stored text changes too, not just what is shown.
            If Text.Trim = String.Empty Then
                Text = My.Resources.LabelSpace
            End If
            Dim titleLeftBorder As Integer = Padding.Left + Border.LineWidth
            Dim titleRightBorder As Integer = Padding.Right + Border.LineWidth
            ' For example, a column 600 wide with padding 10 and a border of 1 gives 600 - 11 - 11
            ' = 578 for the text.
            Dim columnTextWidth As Integer = column.Width - titleLeftBorder - titleRightBorder
            Dim titleText As New DisplayElement
            titleText.DataElementIndex = Index
            titleText.DataSectionIndex = column.SectionIndex
            titleText.Width = column.Width
            titleText.BackgroundColor = MyBackgroundColor
            ' Padding and Border are assigned as the same objects, not copies.
            titleText.Padding = Padding
            titleText.Border = Border
            titleText.OkToPrintForEvaluation = OkToPrintForEvaluation
            displayTextLines = Utilities.GetTextLines(Text, columnTextWidth, MyFont)
            Dim textLineHeight As Integer = Utilities.GetFontHeight(MyFont)
            Dim currentDisplayRow As DisplayRow
            ' Rows are built for indices 0 through Length - 2, so the last entry of the returned
            ' array gets no row. Each row is one font height tall and starts at the left border
            ' offset.
            For ctr As Integer = 0 To displayTextLines.Length - 2
                currentDisplayRow = New DisplayRow(columnTextWidth, titleLeftBorder)
                Dim textItem As New TextLineItem(displayTextLines(ctr), MyFont, MyColor, columnTextWidth, TextAlignment)
                textItem.ElementIndex = Index
                textItem.SectionIndex = column.SectionIndex
                textItem.SetLocationLeft(currentDisplayRow.CurrentLeft, columnTextWidth)
                textItem.SetLocationTop(currentDisplayRow.CurrentTop)
                textItem.Height = textLineHeight
                currentDisplayRow.Height = textLineHeight
                currentDisplayRow.MyItems.Add(textItem)
                titleText.Height += currentDisplayRow.Height
                titleText.Rows.Add(currentDisplayRow)
            Next
            ' The padding at both ends and two border widths are added once. Example: 3 lines of
            ' height 20 with padding 10 and border 1 give 60 + 20 + 2 = 82.
            titleText.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))
            column.Height += titleText.Height
            column.Elements.Add(titleText)
        End Sub
        ''' <summary>
        ''' Acts only when the Titles flag is set and the font is not Nothing, and even then the
        ''' MyFont setter refuses a font of size 145 or more.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)
            If applyChangeTo.Titles Then
                If newFont IsNot Nothing Then
                    MyFont = newFont
                End If
            End If
        End Sub
        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As Color)
            If applyChangeTo.Titles Then
                ' Nothing here means the default Color, so an empty color leaves MyColor
                ' unchanged.
                If newColor <> Nothing Then
                    MyColor = newColor
                End If
            End If
        End Sub
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' File Operations
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " File Operations "
        ''' <summary>
        ''' Writes the General properties, border and padding inside an element named by ElementName
        ''' in the namespace; WriteOptions writes exactly the same content.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function
        ''' <summary>
        ''' A Nothing iterator is ignored here, while the write methods throw on Nothing. Reads the
        ''' three groups in the order they were written; ReadOptions does the same.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End Sub
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If
            Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End Sub
#End Region
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Editing and cloning
        ''' </summary>
        ''' -----------------------------------------------------------------------------
#Region " Cloning "
        ''' <summary>
        ''' propertyId is not consulted, so any edit request opens the text dialog. OK assigns the
        ''' result through the Text setter, so the 1000-character limit applies, and returns True;
        ''' any other result returns False with the text unchanged. The Using block disposes the
        ''' dialog either way.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            Using dlgEditor As New Dialogs.FormTextEditor
            dlgEditor.MyText = Text
            Dim result As DialogResult = dlgEditor.ShowDialog()
            If result = DialogResult.OK Then
                Text = dlgEditor.MyText
                Return True
            Else
                Return False
            End If
            End Using
        End Function
        ''' <summary>
        ''' MemberwiseClone would leave Border and Padding shared with the original, so both are
        ''' replaced by their own clones before the copy is handed to the Clone overload that takes
        ''' an object; that overload's result is what gets returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedObject As TitleElement = DirectCast(MemberwiseClone(), TitleElement)
            clonedObject.Border = DirectCast(Border.Clone, Properties.Common.BorderProperties)
            clonedObject.Padding = DirectCast(Padding.Clone, Properties.Common.PaddingProperties)
            clonedObject = DirectCast(Clone(clonedObject), TitleElement)
            Return clonedObject
        End Function
#End Region
#End Region
    End Class
#End Region
End Namespace
