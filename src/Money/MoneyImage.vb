' Describes one money denomination: its value, index and active flag, plus obverse and reverse
' images. Only the value, index and active flag are saved, as attributes in that order, and
' ReadXml reads them back by position, so the two methods must keep the same order. The images are
' not written to XML.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports ZallaLor.MathResourceStudio.Math

Namespace Money
Public Class MoneyImage
    Implements ICloneable

    Public Sub New()
    End Sub

#Region " Properties "
    Public Property Value() As Decimal

    Public Property Index() As Integer

    Public Property Active() As Boolean

    Public Property ObverseImage() As Image

    Public Property ReverseImage() As Image
#End Region

#Region " Saving/Loading "
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (writer IsNot Nothing) Then
            writer.WriteStartElement("moneyUnit")
            ' Uses the invariant culture so the decimal separator does not depend on the user's
            ' locale, which matches the invariant parse in ReadXml.
            writer.WriteAttributeString("value", Value.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("index", Index.ToString(CultureInfo.InvariantCulture))
            ' CStr writes the Boolean as "True" or "False", which CBool reads back.
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If (iterator IsNot Nothing) Then
            ' Read value attribute(s).
            iterator.Current.MoveToFirstAttribute()
            Value = Math.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Index = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Active = CBool(iterator.Current.Value)

            ' Move back to the parent.
            iterator.Current.MoveToParent()
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy: the clone refers to the same obverse and reverse Image objects as the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim image As MoneyImage
        image = DirectCast(Me.MemberwiseClone, MoneyImage)

        Return image
    End Function
#End Region

End Class

End Namespace
