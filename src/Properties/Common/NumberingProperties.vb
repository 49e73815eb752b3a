' Holds how elements are numbered: direction, style, font and color, defaulting to by-row, period
' style, black and a size-12 font. Its values reach the property grid through the Browsable
' attributes. WriteProperties and ReadProperties pass them to and from XML through XmlUtilities
' under the name Numbering.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath

Namespace Properties.Common
Public Class NumberingProperties
    Implements ICloneable

    Private _direction As Enums.NumberingDirectionEnumeration = Enums.NumberingDirectionEnumeration.ByRow
    Private _style As Enums.NumberingStyle = Enums.NumberingStyle.Period
    Private _myFont As Font
    Private _myColor As Color = Color.Black

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The clone shares the same Font object as the original, since MemberwiseClone copies
        ' references.
        Return DirectCast(Me.MemberwiseClone(), NumberingProperties)
    End Function

    <Browsable(True)> _
     Public Property Direction() As Enums.NumberingDirectionEnumeration
        Get
            Return _direction
        End Get
        Set(ByVal value As Enums.NumberingDirectionEnumeration)
            _direction = value
        End Set
    End Property

    <Browsable(True)> _
     Public Property Style() As Enums.NumberingStyle
        Get
            Return _style
        End Get
        Set(ByVal value As Enums.NumberingStyle)
            _style = value
        End Set
    End Property

    <Browsable(True)> _
     Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal value As Font)
            _myFont = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the color properties in the other setting classes, no EditorColor editor is attached
    ''' to this one.
    ''' </summary>
    <Browsable(True)> _
     Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    Public Sub New()
        MyFont = Utilities.GetFullStyleSansSerifFont(12)
    End Sub

#Region " ReadWriteProperties "
    ''' <summary>
    ''' A Nothing writer skips writing and is returned as Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Numbering")
        End If
        Return writer
    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        ' A Nothing iterator leaves all four values unchanged.
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "Numbering", "NumberingProperties")
        End If
    End Sub
#End Region
End Class
End Namespace
