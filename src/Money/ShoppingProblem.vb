Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

Namespace Money

    ''' <summary>
    ''' Stores the data of an active problem type. For instance if there is a toy with a
    ''' price, then a shopping problem could be created for finding two of the item, three of
    ''' the item, etc.
    ''' </summary>
    Public Class ShoppingProblem
        Implements ICloneable

        ''' <summary>
        ''' The number of items.
        ''' </summary>
        ''' <remarks>
        ''' Do not store this value in a database field as it refers to an index.
        ''' </remarks>
        Public Property Index() As Integer

        ''' <summary>
        ''' The value associated with the problem, including for instance, decimals.
        ''' </summary>
        Public Property Value() As String

        ''' <summary>
        ''' Determines if the problem is active.
        ''' </summary>
        Public Property Active() As Boolean

        ''' <summary>
        ''' A shallow copy is enough because every property is an Integer, a String or a Boolean.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Return TryCast(Me.MemberwiseClone(), ShoppingProblem)

        End Function

        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

            If writer IsNot Nothing Then
                writer.WriteStartElement("problem")
                ' Invariant culture keeps the number the same whatever the machine's locale.
                writer.WriteAttributeString("index", Index.ToString(System.Globalization.CultureInfo.InvariantCulture))
                ' The Boolean becomes "True" or "False", which CBool reads back in ReadXml.
                writer.WriteAttributeString("active", Active)
                writer.WriteEndElement()
            End If

            Return writer

        End Function

        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

            If iterator IsNot Nothing Then
                ' Attributes are read by position, not by name, so index must stay first and
                ' active second, as WriteXml writes them.
                iterator.Current.MoveToFirstAttribute()
                Index = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Active = CBool(iterator.Current.Value)
            End If

        End Sub

    End Class

End Namespace
