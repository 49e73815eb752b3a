' Holds the ordered list of ratio values for one conversion problem and passes each operation on
' to every value. CalculateSolution gives each value its 1-based position, HideValues applies the
' display choice, and the XML methods write or read the whole list.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.Xml

Namespace RatioPercent
Public Class RatioConversionsValueSet
	Implements ICloneable

#Region "Properties"

	Private _ratioValues As New TCollection(Of RatioValue)
	Public ReadOnly Property RatioValues() As TCollection(Of RatioValue)
		Get
			Return Me._ratioValues
		End Get
	End Property

#End Region 'Properties

#Region "Methods"

	Public Sub CalculateSolution(ByVal ratioAs As RatioConversionsRatioAsEnumeration)
		'calculate the conversions for each ratio value
		Dim temp1 As Integer
		For temp1 = 0 To Me.RatioValues.Count - 1
			Me.RatioValues(temp1).CalculateConversions(temp1 + 1, ratioAs)
		Next
	End Sub 'CalculateSolution

	Public Sub HideValues(ByVal displayedValues As RatioConversionsDisplayedValuesEnumeration)

		Dim ratioValue As RatioValue
		For Each ratioValue In Me.RatioValues
			ratioValue.HideValues(displayedValues)
		Next

	End Sub 'HideValues

	''' <summary>
	''' Wraps a ratioValuesCollection element inside a valueSet element, and each value writes its
	''' own XML inside that collection; a null writer is returned unchanged with nothing written.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		If writer IsNot Nothing Then
			writer.WriteStartElement("valueSet")

			writer.WriteStartElement("ratioValuesCollection")
			Dim ratioValue As RatioValue
			For Each ratioValue In Me.RatioValues
				writer = ratioValue.WriteXml(writer)
			Next
			writer.WriteEndElement()

			writer.WriteEndElement()
		End If

		Return writer
	End Function 'WriteXml

	''' <summary>
	''' Takes the first element child of the current node, then builds one RatioValue from each of
	''' that element's element children. Values are appended to any already in the list.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		If iterator IsNot Nothing Then
			'move to valueSet node
			iterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
			iterator.MoveNext()

			'loop on each child element
			Dim children As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
			If children.Count > 0 Then
				Do While children.MoveNext
					Dim ratioValuesIterator As System.Xml.XPath.XPathNodeIterator

					Dim ratioValue As New RatioValue
					ratioValuesIterator = children.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

					ratioValue.ReadXml(ratioValuesIterator)

					Me.RatioValues.Add(ratioValue)
				Loop
			End If

		End If
	End Sub 'ReadXml

	''' <summary>
	''' MemberwiseClone copies the field reference, so the clone and the original share one
	''' RatioValues collection.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return CType(Me.MemberwiseClone, RatioConversionsValueSet)
	End Function

#End Region 'Methods

End Class
End Namespace
