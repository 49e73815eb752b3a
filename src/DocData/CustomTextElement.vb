' Stores a block of user text with its font, colours, alignment, border and padding, and lays it
' out as wrapped text rows for display. GetProperties exposes the editable values to the property
' grid, EditItem edits the text in a dialog, and GetRandomCustomText fills it from an external XML
' file. AddToDisplayColumn turns the current text into a DisplayElement of one row per wrapped
' line and adds its height to the column. WriteElement and ReadElement persist the same "General",
' border and padding sections in that order. When the instance was constructed with template True,
' ReadElement replaces whatever text it loaded with a random entry.
Option Explicit On
Option Strict On

Namespace DocData
    ''' <summary>
    ''' This class contains the members and methods that are used
    ''' to store and manipulate a custom text data element.
    ''' </summary>
    Public Class CustomTextElement
        Inherits DesignElement

#Region " Member Variables and Properties "

        ''' <summary>
        ''' Set once from the constructor's template argument; ReadElement checks it to decide
        ''' whether to pick random text after loading.
        ''' </summary>
        Private m_newText As Boolean
        ''' <summary>
        ''' The built-in default text, used until the text is set, loaded or randomised.
        ''' </summary>
        Private _text As String = "You have brains in your head. You have feet in your shoes. You can steer " +
                                  "yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""
        Private _myFont As System.Drawing.Font

        <System.ComponentModel.Browsable(True)>
        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(ByVal value As String)
                ' A Nothing assignment is ignored, so the previous text is kept, and text longer
                ' than 1000 characters is cut to its first 1000, for example 1200 characters leave
                ' 1000.
                If value IsNot Nothing Then
                    If value.Length > 1000 Then
                        Me._text = value.Substring(0, 1000)
                    Else
                        Me._text = value
                    End If
                End If
            End Set
        End Property

        <VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Name", "editlist"),
         VisualHint.SmartPropertyGrid.PropertyLookAttribute("Name", GetType(VisualHint.SmartPropertyGrid.PropertyFontNameLook)),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Bold", New String() {"Yes", "No"}),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Italic", New String() {"Yes", "No"}),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Underline", New String() {"Yes", "No"}),
         VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Bold", "list"),
         VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Italic", "list"),
         VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Underline", "list"),
         VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Size", "editupdown"),
         VisualHint.SmartPropertyGrid.PropertyFeelAttribute("Size", "editupdown")>
        <System.ComponentModel.Browsable(True)>
        Public Overloads Property MyFont() As System.Drawing.Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal value As System.Drawing.Font)
                If value IsNot Nothing Then

                    ' Fonts of 145 points or more are rejected silently, so the effective maximum
                    ' is 144, and a Nothing assignment is also ignored.
                    If value.Size >= 145 Then
                        Exit Property
                    End If

                    Me._myFont = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The text colour defaults to black and the background to white, so new elements print
        ''' dark on light.
        ''' </summary>
        Private _myColor As Color = Color.Black
        <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)),
         VisualHint.SmartPropertyGrid.ForceEditorAttribute, System.ComponentModel.Browsable(True)>
        Public Overloads Property MyColor() As System.Drawing.Color
            Get
                Return Me._myColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                Me._myColor = value
            End Set
        End Property

        Private _myBackgroundColor As Color = Color.White
        <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)),
         VisualHint.SmartPropertyGrid.ForceEditorAttribute, System.ComponentModel.Browsable(True)>
        Public Overloads Property MyBackgroundColor() As System.Drawing.Color
            Get
                Return Me._myBackgroundColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                Me._myBackgroundColor = value
            End Set
        End Property

        Private _textAlignment As Enums.AlignmentEnumeration = Enums.AlignmentEnumeration.Left
        <System.ComponentModel.Browsable(True)>
        Public Overloads Property TextAlignment() As Enums.AlignmentEnumeration
            Get
                Return Me._textAlignment
            End Get
            Set(ByVal value As Enums.AlignmentEnumeration)
                Me._textAlignment = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Bound to the "Edit Border" row of the property grid, which uses the edit-button feel.
        ''' </summary>
        Private _editBorder As String = String.Empty
        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        Public Property EditBorder() As String
            Get
                Return Me._editBorder
            End Get
            Set(ByVal value As String)
                Me._editBorder = value
            End Set
        End Property

        ''' <summary>
        ''' Builds one "General" category with a row for each editable member, each tagged
        ''' DocumentRefresh. The Text and Edit Border rows use the ButtonEdit property IDs with the
        ''' "editbutton" feel; the Font row hides the GDI, unit and strikeout sub-fields. Padding
        ''' rows are appended last by the padding object.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New System.ArgumentNullException("propGrid")
            End If

            Dim child As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(Enums.PropertyIdEnumeration.General, "General")
            child.Property.Tag = Enums.PropertyTagEnumeration.Category

            Dim property1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.ButtonEditElement, "Text", Me, "Text", "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Sets the custom text. Maximum length is 1000 characters. Press the ellipsis button to display" _
                                         & " the custom text selector."

            ' The property-name string must match a member of this class ("MyFont", not "Font"),
            ' because the grid binds by name to Me.
            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.General, "Font", Me, "MyFont", "", New System.Attribute() _
            {
                New VisualHint.SmartPropertyGrid.PropertyHideAttribute("GdiCharSet"),
                New VisualHint.SmartPropertyGrid.PropertyHideAttribute("Unit"),
                New VisualHint.SmartPropertyGrid.PropertyHideAttribute("Strikeout"),
                New VisualHint.SmartPropertyGrid.PropertyHideAttribute("GdiVerticalFont")})
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "The font used to display the quote. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.General, "Color", Me, "MyColor", "")
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "The color used to display the quote text. Press the ellipsis button to display the color selection dialog."

            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.General, "Background Color", Me, "MyBackgroundColor", "")
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.General, "Text Alignment", Me, "TextAlignment", "")
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Determines the alignment for the text."

            property1 = propGrid.AppendProperty(child, Enums.PropertyIdEnumeration.ButtonEditBorder, "Edit Border", Me, "EditBorder", "")
            property1.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            property1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
            property1.Property.Comment = "Sets the border visibility, color, style, and line width."

            MyBase.Padding.GetProperties(propGrid, Nothing)

        End Sub

        ''' <summary>
        ''' MyFont is assigned through the property, so the 144-point limit applies here too, and
        ''' the padding of 10 on each side with a zero-width border gives an unframed block of text.
        ''' </summary>
        Public Sub New(ByVal template As Boolean)
            m_newText = template
            MyFont = Utilities.GetFullStyleSansSerifFont(12)

            ElementName = "CustomTextElement"

            ' Base Element Properties
            Name = "Custom Text"
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 0  ' default no border
            OkToPrintForEvaluation = True
        End Sub

        ''' <summary>
        ''' Builds one DisplayElement for this text and appends it to the column, growing
        ''' column.Height by the element's full height.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            Dim temp() As String = Nothing
            Dim indent As Integer
            Dim myFontHeight As Integer
            Dim rowWidth As Integer

            ' add a non breaking space if the string is completely blank or will not show up in the document.
            If Me.Text.Trim = String.Empty Then
                Me.Text = My.Resources.LabelSpace
            End If

            ' The left indent includes the border, so row content starts inside both the padding
            ' and the frame.
            indent = Me.Padding.Left + Me.Border.LineWidth
            ' The border width is subtracted once on each side. For example, column 500, padding
            ' 10 and 10, and border 2 give indent 12 and rowWidth 500 - 12 - 12 = 476.
            rowWidth = column.Width - indent - (Me.Padding.Right + Me.Border.LineWidth)

            ' The display element takes its width from the whole column, while the rows inside it
            ' use the narrower rowWidth.
            Dim quote As New DisplayElement
            quote.DataElementIndex = Me.Index
            quote.DataSectionIndex = column.SectionIndex
            quote.Width = column.Width
            quote.BackgroundColor = Me.MyBackgroundColor
            quote.Padding = Me.Padding
            quote.Border = Me.Border
            quote.OkToPrintForEvaluation = Me.OkToPrintForEvaluation

            ' The text is wrapped to rowWidth in MyFont, and every row gets the same height, that
            ' of the font.
            temp = Utilities.GetTextLines(Me.Text, rowWidth, Me.MyFont)
            myFontHeight = Utilities.GetFontHeight(Me.MyFont)

            ' skip the last one
            Dim i As Integer
            ' With N entries in temp, N - 1 rows are built; an array of one or zero entries adds
            ' no rows, so only padding and border height remain.
            For i = 0 To temp.Length - 2

                Dim myDisplayRow As New DisplayRow(rowWidth, indent)

                Dim myLineItem As New Items.TextLineItem(temp(i), Me.MyFont, Me.MyColor, rowWidth, Me.TextAlignment)
                myLineItem.ElementIndex = Me.Index
                myLineItem.SectionIndex = column.SectionIndex
                ' The left position is passed along with rowWidth so the line item can place
                ' itself within the row using TextAlignment.
                myLineItem.SetLocationLeft(myDisplayRow.CurrentLeft, rowWidth)
                myLineItem.SetLocationTop(myDisplayRow.CurrentTop)
                myLineItem.Height = myFontHeight
                myDisplayRow.Height = myFontHeight
                myDisplayRow.MyItems.Add(myLineItem)

                quote.Height += myDisplayRow.Height

                quote.Rows.Add(myDisplayRow)
            Next

            ' Padding and two border widths are added once after the rows; for example, two rows
            ' at font height 16 with padding 10 and 10 and border 2 give 32 + 20 + 4 = 56.
            quote.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)

            column.Height += quote.Height

            column.Elements.Add(quote)
        End Sub

        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
            ' The change applies only when the format request includes Quotes and a font is
            ' supplied; MyFont can still reject it above 144 points.
            If Not (applyChangeTo.Quotes AndAlso newFont IsNot Nothing) Then
                Exit Sub
            End If

            Me.MyFont = newFont
        End Sub

        Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
            ' Comparing with Nothing tests for the default Color value, so an empty colour leaves
            ' MyColor unchanged.
            If Not (applyChangeTo.Quotes AndAlso newColor <> Nothing) Then
                Exit Sub
            End If

            Me.MyColor = newColor
        End Sub

        ''' <summary>
        ''' Reports missing or unreadable files with an info message and returns with the text
        ''' unchanged. When the file loads with no entries, the text becomes an empty string, which
        ''' AddToDisplayColumn later replaces with a space resource.
        ''' </summary>
        Public Sub GetRandomCustomText()

            Dim currentQuote As String

            ' get the path to the quote file.
            Dim customFile As String = GlobalSettings.AcquireCustomTextFilePath()

            ' Make sure we have the custom text file.
            If Not System.IO.File.Exists(customFile) Then
                Utilities.ShowInfoMessage("Custom text file is not available.")
                Exit Sub
            End If

            ' Get a random custom quote from the file.
            Dim customTextCollection As ArrayList = Properties.XmlUtilities.GetCustomTextCollection(customFile)
            If customTextCollection Is Nothing Then
                Utilities.ShowInfoMessage("Custom text file not accessible")
                Exit Sub
            End If

            currentQuote = String.Empty

            If customTextCollection.Count <> 0 Then
                ' Next(Count) returns an index in 0 to Count - 1, so every entry can be chosen and
                ' the index stays in range.
                Dim generator As New Random
                Dim index As Integer

                ' Choose a quote randomly.
                index = generator.Next(customTextCollection.Count)
                ' display the random quote.
                currentQuote = CStr(customTextCollection.Item(index))
            End If

            Me.Text = currentQuote

        End Sub

        ''' <summary>
        ''' Writes one XML element named after ElementName, holding the "General" properties
        ''' followed by the border and the padding; ReadElement expects the same order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If (writer Is Nothing) Then
                Throw New System.ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.Border.WriteProperties(writer)
            writer = MyBase.Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Produces the same output as WriteElement, so options and document data share a single
        ''' format.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If (writer Is Nothing) Then
                Throw New System.ArgumentNullException("writer")
            End If

            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.Border.WriteProperties(writer)
            writer = MyBase.Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reading is skipped for a Nothing iterator, but a template element still picks random
        ''' text, so a new template gets fresh text even with no saved data.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If

            If m_newText Then
                Me.GetRandomCustomText()
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Me.Border.ReadProperties(iterator)
                Me.Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Shows the text in a selector dialog and returns True only when OK is pressed. Any other
        ''' result leaves the text unchanged and returns the default Boolean, False, and the dialog
        ''' is disposed on both paths.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
            Dim myCustomTextSelector As New Dialogs.CustomTextSelector
            Dim result As DialogResult

            ' Display this form with the current text.
            myCustomTextSelector.txtSelection.Text = Me.Text
            result = myCustomTextSelector.ShowDialog
            If result = DialogResult.OK Then
                Me.Text = myCustomTextSelector.txtSelection.Text
                myCustomTextSelector.Dispose()
                Return True
            End If
            myCustomTextSelector.Dispose()
            GC.Collect()
        End Function

        ''' <summary>
        ''' After the member copy, Border and Padding are cloned so the copy can change them without
        ''' affecting this element. The final call resolves to the DesignElement.Clone overload for
        ''' the remaining base-class copying.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedElement As CustomTextElement = DirectCast(Me.MemberwiseClone, CustomTextElement)
            clonedElement.Border = DirectCast(Me.Border.Clone, Properties.Common.BorderProperties)
            clonedElement.Padding = DirectCast(Me.Padding.Clone, Properties.Common.PaddingProperties)
            clonedElement = DirectCast(Me.Clone(clonedElement), CustomTextElement)
            Return clonedElement
        End Function

    End Class
End Namespace
