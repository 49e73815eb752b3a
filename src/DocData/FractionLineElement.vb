' Defines a design element that lays out a single fraction line from its unit count, start point,
' fraction, font, color and line width. GetProperties binds each setting to a property-grid entry
' by property name. AddToDisplayColumn turns the current values into one row holding one
' FractionLineItem, then grows the column by the element's height. The Write and Read methods emit
' and consume the same "General" property group followed by the padding, so the two sides must
' stay in step. The element owns its font: Clone copies it and Dispose releases it.
Namespace DocData
Public Class FractionLineElement : Inherits DesignElement

#Region "Properties"

    ''' <summary>
    ''' Number of units passed to the line item, default 2; the grid validator limits edits to 1 to
    ''' 10, but assignments made in code are not checked.
    ''' </summary>
    Private _units As Integer = 2
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 10), System.ComponentModel.Browsable(True)> _
    Public Property Units() As Integer
        Get
            Return _units
        End Get
        Set(ByVal Value As Integer)
            _units = Value
        End Set
    End Property

    ''' <summary>
    ''' First value on the line, default 0; the grid validator limits edits to -1000 to 1000.
    ''' </summary>
    Private _startPoint As Integer
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -1000, 1000), System.ComponentModel.Browsable(True)> _
    Public Property StartPoint() As Integer
        Get
            Return _startPoint
        End Get
        Set(ByVal Value As Integer)
            _startPoint = Value
        End Set
    End Property

    ''' <summary>
    ''' Fraction value passed to the line item together with Units, default 5; grid edits are
    ''' limited to 1 to 12.
    ''' </summary>
    Private _fraction As Integer = 5
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 12), System.ComponentModel.Browsable(True)> _
    Public Property Fraction() As Integer
        Get
            Return _fraction
        End Get
        Set(ByVal Value As Integer)
            _fraction = Value
        End Set
    End Property

    Private _showUnitNumbers As Boolean = True
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property ShowUnitNumbers() As Boolean
        Get
            Return _showUnitNumbers
        End Get
        Set(ByVal Value As Boolean)
            _showUnitNumbers = Value
        End Set
    End Property

    ''' <summary>
    ''' This field has no initializer; the constructor assigns a 12-point font, and Clone and
    ''' Dispose both dereference this field, so it must be set before either runs.
    ''' </summary>
    Private _myFont As System.Drawing.Font
    <VisualHint.SmartPropertyGrid.PropertyLook("Name", GetType(VisualHint.SmartPropertyGrid.PropertyFontNameLook)), _
    VisualHint.SmartPropertyGrid.PropertyFeel("Size", "editupdown"), VisualHint.SmartPropertyGrid.PropertyFeel("Size", "editupdown"), VisualHint.SmartPropertyGrid.PropertyFeel("Underline", "list"), _
     VisualHint.SmartPropertyGrid.PropertyFeel("Bold", "list"), VisualHint.SmartPropertyGrid.PropertyFeel("Italic", "list"), _
    VisualHint.SmartPropertyGrid.PropertyFeel("Name", "editlist"), _
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Bold", "Yes", "No"), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Italic", "Yes", "No"), _
    VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Underline", "Yes", "No"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MyFont() As System.Drawing.Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            _myFont = Value
        End Set
    End Property

    Private _myColor As System.Drawing.Color = System.Drawing.Color.Black
    <VisualHint.SmartPropertyGrid.ForceEditor(), _
        System.ComponentModel.Browsable(True), System.ComponentModel.Editor(GetType(ZallaLor.MathResourceStudio.Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MyColor() As System.Drawing.Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _myColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Pen width passed to the FractionLineItem constructor, default 1; grid edits are limited to 1
    ''' to 4.
    ''' </summary>
    Private _lineWidth As Integer = 1
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 4), System.ComponentModel.Browsable(True)> _
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
    End Property

#End Region

#Region "Functions"

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator
        Dim prop1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        category = propGrid.AppendRootCategory(Enums.PropertyIdEnumeration.General, "General")
        category.Property.Tag = Enums.PropertyTagEnumeration.Category

        ' Each entry binds to this instance through a property-name string such as "Units", so
        ' renaming a property without updating its string breaks the binding; every entry here is
        ' tagged DocumentRefresh.
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Units", Me, "Units", "")
        prop1.Property.Comment = "Sets the number of units shown on the fraction line. Valid range: 1 to 10"
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Start Point", Me, "StartPoint", "")
        prop1.Property.Comment = "Sets the first point on the fraction line. Valid range: 1000 to +1000"
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Fraction", Me, "Fraction", "")
        prop1.Property.Comment = "Sets the unit fraction. Valid range: 1 to 12"
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        ' The boolean uses the CheckBox id with the checkbox feel and look in place of the default
        ' text editor.
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
        prop1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop1.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1.Property.Comment = "Sets whether the unit numbers are shown on the fraction line."
        ' Hides GdiCharSet, GdiVerticalFont, Strikeout and Unit, so only name, size, bold, italic
        ' and underline stay editable, matching the feel and display attributes declared on
        ' MyFont.
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Font", Me, "MyFont", "", New VisualHint.SmartPropertyGrid.PropertyHideAttribute("GdiCharSet"), New VisualHint.SmartPropertyGrid.PropertyHideAttribute("GdiVerticalFont"), New VisualHint.SmartPropertyGrid.PropertyHideAttribute("Strikeout"), New VisualHint.SmartPropertyGrid.PropertyHideAttribute("Unit"))
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1.Property.Comment = "The font used to display the fraction line units. Press the ellipsis button to display the font selection dialog."
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Color", Me, "MyColor", "")
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."
        prop1 = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton1, "Line Width", Me, "LineWidth", "")
        prop1.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        prop1.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop1.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

        ' Padding entries are appended last, after the General category is complete.
        Padding.GetProperties(propGrid, Nothing)
    End Sub
#End Region

#Region "New"

    Public Sub New()
        ' Sets the default font that Clone and Dispose rely on being present.
        MyFont = Utilities.GetFullStyleSansSerifFont(12.0F)

        ' ElementName becomes the XML element name written by WriteElement and WriteOptions, so
        ' changing it changes the saved tag.
        Me.ElementName = "FractionLineElement"
        Me.Name = "Fraction Line"
        Me.Padding.Left = 0
        Me.Padding.Right = 0
        ' Vertical padding of 5 on each side, with no border, adds 10 to the element height in
        ' AddToDisplayColumn.
        Me.Padding.Top = 5
        Me.Padding.Bottom = 5
        Me.Border.LineWidth = 0
        Me.Border.Left = False
        Me.Border.Right = False
        Me.Border.Top = False
        Me.Border.Bottom = False
        Me.OkToPrintForEvaluation = True
    End Sub

#End Region

#Region "Add to Document"

    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim leftPadding As Integer = Me.Padding.Left
        Dim rightPadding As Integer = Me.Padding.Right
        ' The line spans the column minus the horizontal padding: a column width of 400 with left
        ' and right padding of 10 gives itemWidth 380, while displayElement.Width stays 400.
        Dim itemWidth As Integer = column.Width - leftPadding - rightPadding

        Dim displayElement As New DisplayElement
        displayElement.DataElementIndex = Me.Index
        displayElement.DataSectionIndex = column.SectionIndex
        displayElement.Width = column.Width
        displayElement.Padding = Me.Padding
        displayElement.Border = Me.Border
        displayElement.OkToPrintForEvaluation = Me.OkToPrintForEvaluation

        ' The row starts offset by the left padding, and its CurrentLeft and CurrentTop give the
        ' position handed to Setup, so the row must be created before the item is set up.
        Dim row As New DisplayRow(column.Width, leftPadding)

        Dim lineItem As New ZallaLor.MathResourceStudio.Items.FractionLineItem(Me.MyColor, itemWidth, Me.LineWidth)
        lineItem.ElementIndex = Me.Index
        lineItem.SectionIndex = column.SectionIndex
        ' Setup receives every display setting; the row height is read from the item only after
        ' this call.
        lineItem.Setup(row.CurrentLeft, row.CurrentTop, Me.Units, Me.StartPoint, Me.Fraction, Me.ShowUnitNumbers, MyFont)
        row.Height = lineItem.Height
        row.MyItems.Add(lineItem)

        displayElement.Height += row.Height

        displayElement.Rows.Add(row)

        displayElement.Height += Padding.Top + Padding.Bottom + Border.LineWidth * 2

        column.Height += displayElement.Height

        column.Elements.Add(displayElement)
    End Sub

#End Region

#Region "Apply Changes"

    ''' <summary>
    ''' Font and color changes applied across the document leave this element untouched; its font
    ''' and color change only through MyFont and MyColor.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As System.Drawing.Font)
    End Sub

    Public Overrides Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
    End Sub

#End Region

#Region "Write"

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Writes one element holding the General property group followed by the padding;
        ' ReadElement reads them back in the same order.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = Me.Padding.WriteProperties(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Options are written in exactly the same form as the element itself.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        writer = Me.Padding.WriteProperties(writer)
        writer.WriteEndElement()

        Return writer
    End Function

#End Region

#Region "Read"

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' A null iterator is silently ignored, whereas the writers throw on a null writer.
        If Not iterator Is Nothing Then
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            Padding.ReadProperties(iterator)
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
            Padding.ReadProperties(iterator)
        End If
    End Sub

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the font and padding are copied separately;
        ' otherwise disposing the clone would dispose the original's font, and padding edits on
        ' one element would show in the other.
        Dim newElement As FractionLineElement = DirectCast(Me.MemberwiseClone, FractionLineElement)
        newElement.MyFont = DirectCast(Me.MyFont.Clone, System.Drawing.Font)
        newElement.Padding = DirectCast(Me.Padding.Clone, ZallaLor.MathResourceStudio.Properties.Common.PaddingProperties)

        ' The copy then passes through the Clone overload that takes an element, and the result is
        ' cast back.
        newElement = DirectCast(Clone(newElement), FractionLineElement)

        Return newElement
    End Function

#End Region

#Region "Edit Item"

    Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean

    End Function

#End Region

#Region "Declarations"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The font is released only on the first call made with disposing True; a call with
        ' disposing False or a repeat call only sets Disposed.
        If Not Me.Disposed Then
            If disposing Then
                _myFont.Dispose()
            End If
        End If

        Me.Disposed = True
    End Sub

#End Region

End Class
End Namespace
