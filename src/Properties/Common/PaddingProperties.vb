' Holds the inner spacing between an element's four borders and its text. GetProperties adds a
' Padding category of four up-down rows bound to this object. WriteProperties and ReadProperties
' move the four values to and from XML through XmlUtilities under the name Padding.
' AppearanceProperties owns one instance and writes and reads it after its border.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

Namespace Properties.Common
Public Class PaddingProperties
    Implements ICloneable


    ''' <summary>
    ''' All four sides start at 0, and the grid help text below gives the unit as hundredths of an
    ''' inch.
    ''' </summary>
    Private _left As Integer
    Private _right As Integer
    Private _top As Integer
    Private _bottom As Integer

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All fields are integers, so the clone is fully independent.
        Return DirectCast(Me.MemberwiseClone(), PaddingProperties)
    End Function

    ''' <summary>
    ''' Grid entry is limited to 0 through 100, matching the range stated in each row's help text;
    ''' code may still set any integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
     Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
     Public Property Right() As Integer
        Get
            Return _right
        End Get
        Set(ByVal value As Integer)
            _right = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
     Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
     Public Property Bottom() As Integer
        Get
            Return _bottom
        End Get
        Set(ByVal value As Integer)
            _bottom = value
        End Set
    End Property

#Region " GetProperties "
    ''' <summary>
    ''' Uses the same layout as the border rows: the category goes at root level when underCategory
    ''' is Nothing, and is otherwise nested under it.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal underCategory As PropertyEnumerator)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As PropertyEnumerator

        If underCategory Is Nothing Then
            category = propGrid.AppendRootCategory(Enums.PropertyIdEnumeration.General, "Padding")
        Else
            category = propGrid.AppendSubCategory(underCategory, Enums.PropertyIdEnumeration.General, "Padding")
        End If
        ' The category row is tagged Category and every value row DocumentRefresh, so the two
        ' kinds of row can be told apart by tag.
        category.Property.Tag = Enums.PropertyTagEnumeration.Category

        Dim propEn As PropertyEnumerator = Nothing
        ' Binds to the Left property by name. The help text's example is 25 for a quarter inch, so
        ' the maximum of 100 is one inch.
        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton5, "Left", Me, "Left", "")
        ' The editupdown feel gives an up-down box, and the 0 to 100 validator on the property
        ' limits its values.
        propEn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Sets the padding between the left border of this object and the text in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton5, "Right", Me, "Right", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Sets the padding between the right border of this object and the text in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton5, "Top", Me, "Top", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Sets the padding between the top border of this object and the text in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        propEn = propGrid.AppendProperty(category, Enums.PropertyIdEnumeration.UpDownButton5, "Bottom", Me, "Bottom", "")
        propEn.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEn.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        propEn.Property.Comment = "Sets the padding between the bottom border of this object and the text in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."
    End Sub
#End Region

#Region " Reading and Writing properties to and from XML "
    ''' <summary>
    ''' Returns the writer passed in, or Nothing without writing when it was Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Padding")
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Does nothing for a Nothing iterator.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
        End If
    End Sub
#End Region


End Class
End Namespace
