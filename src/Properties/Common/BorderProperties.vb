' Holds the border settings of an element: which of the four sides are drawn, the color, the line
' width and whether the corners are rounded. GetProperties adds one grid row per setting under a
' Border category and binds each row to this object by property name. WriteProperties and
' ReadProperties pass the same values to and from XML through XmlUtilities under the name Border.
' A new instance draws all four sides in black, with width 0 and square corners.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid

Namespace Properties.Common
Public Class BorderProperties
    Implements ICloneable

    Private _left As Boolean = True
    Private _right As Boolean = True
    Private _top As Boolean = True
    Private _bottom As Boolean = True
    Private _myColor As Color = Color.Black
    Private _lineWidth As Integer
    Private _rounded As Boolean

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy is independent because every field is a value type.
        Return DirectCast(Me.MemberwiseClone(), BorderProperties)
    End Function

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
         Public Property Left() As Boolean
        Get
            Return _left
        End Get
        Set(ByVal value As Boolean)
            _left = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
     Public Property Right() As Boolean
        Get
            Return _right
        End Get
        Set(ByVal value As Boolean)
            _right = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
         Public Property Top() As Boolean
        Get
            Return _top
        End Get
        Set(ByVal value As Boolean)
            _top = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
             Public Property Bottom() As Boolean
        Get
            Return _bottom
        End Get
        Set(ByVal value As Boolean)
            _bottom = value
        End Set
    End Property

    <Browsable(True), Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()> _
     Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    ''' <summary>
    ''' The grid accepts widths from 0 to 5 only; code can still assign any integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 5)> _
         Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            _lineWidth = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("", "")> _
     Public Property Rounded() As Boolean
        Get
            Return _rounded
        End Get
        Set(ByVal value As Boolean)
            _rounded = value
        End Set
    End Property

#Region " GetProperties "
    ''' <summary>
    ''' Builds the Border category in the given grid, at root level when underCategory is Nothing
    ''' and as a sub-category of it otherwise, then appends seven rows bound to this instance.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal underCategory As PropertyEnumerator)
        ' A Nothing grid is rejected at once, before any category is added.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator
        If underCategory Is Nothing Then
            category = propGrid.AppendRootCategory(Enums.PropertyIdEnumeration.General, "Border")
        Else
            category = propGrid.AppendSubCategory(underCategory, Enums.PropertyIdEnumeration.General, "Border")
        End If
        ' Marks the category row so it can be told apart from the value rows, which all carry
        ' DocumentRefresh instead.
        category.Property.Tag = Enums.PropertyTagEnumeration.Category

        Dim propEn As PropertyEnumerator = Nothing


        ' The fifth argument names the bound property as a string and the third is the label shown
        ' in the grid. Renaming Left, Right, Top, Bottom, MyColor, LineWidth or Rounded therefore
        ' means updating these strings too.
        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Left", Me, "Left", "")
        ' The registered checkbox feel plus PropertyCheckboxLook let the Boolean be toggled as a
        ' check box.
        propEn.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEn.Property.Value.Look = New PropertyCheckboxLook
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Indicates whether a border is visible on the left side of the element."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Right", Me, "Right", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEn.Property.Value.Look = New PropertyCheckboxLook
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Indicates whether a border is visible on the right side of the element."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Top", Me, "Top", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEn.Property.Value.Look = New PropertyCheckboxLook
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Indicates whether a border is visible on the top side of the element."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Bottom", Me, "Bottom", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEn.Property.Value.Look = New PropertyCheckboxLook
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Indicates whether a border is visible on the bottom side of the element."

        ' Shown as Color but bound to MyColor; no feel is set, so this row relies on the editor
        ' named in the MyColor attributes.
        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.General, "Color", Me, "MyColor", "")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

        ' Shown as Width but bound to LineWidth; the editupdown feel gives an up-down box, and the
        ' 0 to 5 validator on LineWidth limits its entries.
        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton1, "Width", Me, "LineWidth", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Determines the width of the border line."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.CheckBox, "Rounded", Me, "Rounded", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEn.Property.Value.Look = New PropertyCheckboxLook
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Determines whether the corners of the border are rounded."
    End Sub
#End Region
    ''' <summary>
    ''' A Nothing writer writes nothing and is returned unchanged; otherwise the same writer is
    ''' returned so calls can be chained, as AppearanceProperties does.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Border")
        End If
        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator leaves every value as it is.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
        End If
    End Sub
End Class
End Namespace
