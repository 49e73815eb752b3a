' Holds the pattern and solution strings and stores them as the two attributes of a valueSet
' element. ReadXml takes the first attribute as the pattern and the next as the solution, matching
' the order WriteXml writes them. Clone is a memberwise copy, which is independent because strings
' are immutable.
Imports System.Xml.XPath
Imports System.Xml

Public Class NumberPatternsValueSet
	Implements ICloneable

#Region " Public Properties "
	Public Property Pattern() As String

	Public Property Solution() As String
#End Region

#Region " Public Methods "
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		If (writer IsNot Nothing) Then
			writer.WriteStartElement("valueSet")
			writer.WriteAttributeString("pattern", Pattern)
			writer.WriteAttributeString("solution", Solution)
			writer.WriteEndElement()
		End If

		Return writer
	End Function

	''' <summary>
	''' Reading depends on attribute position, not name, so attributes written in another order
	''' would be swapped.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
		If (iterator IsNot Nothing) Then
			iterator.Current.MoveToFirstAttribute()
			Pattern = iterator.Current.Value
			iterator.Current.MoveToNextAttribute()
			Solution = iterator.Current.Value
		End If
	End Sub

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Return MyBase.MemberwiseClone
	End Function
#End Region

End Class
