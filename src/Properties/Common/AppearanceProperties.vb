' Holds the appearance settings of an element: row spacing, a font, text, background and key
' colors, plus one nested padding object and one nested border object. The attributes tell a
' SmartPropertyGrid how to show and check each value. WriteProperties and ReadProperties pass the
' whole set through XmlUtilities: first this object's own values under the name Appearance, then
' the border, then the padding.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

Namespace Properties.Common
Public Class AppearanceProperties
    Implements ICloneable

    Private _rowSpacing As Integer = 25
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _myBackgroundColor As Color = Color.White
    Private _myKeyColor As Color = Color.Red

    ''' <summary>
    ''' Each instance creates its own padding and border objects, so neither property is Nothing
    ''' unless a caller assigns Nothing.
    ''' </summary>
    Private _padding As New PaddingProperties
    Private _border As New BorderProperties

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies references, so a clone shares the same Padding, Border and Font
        ' objects as the original; setting the clone's Border.Left also changes the original's.
        Return DirectCast(Me.MemberwiseClone(), AppearanceProperties)
    End Function

    ''' <summary>
    ''' The validator limits entry in the grid to 0 through 300; the setter itself accepts any
    ''' integer assigned from code.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 300)> _
     Public Property RowSpacing() As Integer
        Get
            Return _rowSpacing
        End Get
        Set(ByVal value As Integer)
            _rowSpacing = value
        End Set
    End Property
    
    <Browsable(True), PropertyLook("Name", GetType(PropertyFontNameLook))> _
     Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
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

    <Browsable(True), Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()> _
       Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(ByVal value As Color)
            _myBackgroundColor = value
        End Set
    End Property

    <Browsable(True), Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor()> _
      Public Property MyKeyColor() As Color
        Get
            Return _myKeyColor
        End Get
        Set(ByVal value As Color)
            _myKeyColor = value
        End Set
    End Property

    Public Property Padding() As PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal value As PaddingProperties)
            _padding = value
        End Set
    End Property

    Public Property Border() As BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal value As BorderProperties)
            _border = value
        End Set
    End Property

    Public Sub New()
        ' Gives each new instance a font at size 12 before any XML is read over it.
        MyFont = Utilities.GetFullStyleSansSerifFont(12)
    End Sub

#Region " ReadWriteProperties "
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A Nothing writer writes nothing and is returned as Nothing; otherwise the same writer is
        ' handed back, so calls can be chained.
        If writer IsNot Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Appearance")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
        End If
        Return writer
    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "Appearance", "AppearanceProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub
#End Region
End Class
End Namespace
