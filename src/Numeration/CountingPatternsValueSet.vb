' Holds one counting-pattern exercise: a start value, a step, a count and a direction. From these
' it expands the run of numbers and the end value. The instruction text and hints are built from
' those same numbers. It saves itself to XML and restores itself from it.
Imports System.Globalization
Imports System.Xml
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio.MySystem
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math

Namespace Numeration

Public Class CountingPatternsValueSet
	Implements ICloneable

	Private _numberOfCounts As Integer
	Private _countBy As Integer
	Private _countFrom As Integer
	Private _countTo As Integer
	''' <summary>
	''' Filled only by CalculateSolution; holds the terms of the pattern in order.
	''' </summary>
	Private _values As New TCollection(Of Integer)
	Private _direction As CountingPatternsDirectionEnumeration
	Private _hints As New Hints
	Private _instructions As String = String.Empty

	Public Property NumberOfCounts() As Integer
		Get
			Return _numberOfCounts
		End Get
		Set(ByVal value As Integer)
			_numberOfCounts = value
		End Set
	End Property

	Public Property CountBy() As Integer
		Get
			Return _countBy
		End Get
		Set(ByVal value As Integer)
			_countBy = value
		End Set
	End Property

	Public Property CountFrom() As Integer
		Get
			Return _countFrom
		End Get
		Set(ByVal value As Integer)
			_countFrom = value
		End Set
	End Property

	Public Property CountTo() As Integer
		Get
			Return _countTo
		End Get
		Set(ByVal value As Integer)
			_countTo = value
		End Set
	End Property

	Public ReadOnly Property Values() As TCollection(Of Integer)
		Get
			Return _values
		End Get
	End Property

	Public Property Direction() As CountingPatternsDirectionEnumeration
		Get
			Return _direction
		End Get
		Set(ByVal value As CountingPatternsDirectionEnumeration)
			_direction = value
		End Set
	End Property

	Public Property Hints() As Hints
		Get
			Return _hints
		End Get
		Set(ByVal value As Hints)
			_hints = value
		End Set
	End Property

	Public Property Instructions() As String
		Get
			Return _instructions
		End Get
		Set(ByVal value As String)
			_instructions = value
		End Set
	End Property

	''' <summary>
	''' Starts at CountFrom and adds or subtracts CountBy once per further term. Ascending from 5 by
	''' 3 with 4 counts gives 5, 8, 11, 14 and CountTo 14. Descending from 20 by 5 with 3 counts
	''' gives 20, 15, 10. With zero counts or another Direction, Values stays empty and CountTo
	''' becomes 0.
	''' </summary>
	Public Sub CalculateSolution()
		Values.Clear()
		Dim current As Integer
		Select Case Direction
			Case CountingPatternsDirectionEnumeration.Ascend
				For i As Integer = 0 To NumberOfCounts - 1
					If i = 0 Then
						current = CountFrom
					Else
						current = current + CountBy
					End If
					Values.Add(current)
				Next
			Case CountingPatternsDirectionEnumeration.Descend
				For j As Integer = 0 To NumberOfCounts - 1
					If j = 0 Then
						current = CountFrom
					Else
						current = current - CountBy
					End If
					Values.Add(current)
				Next
		End Select
		CountTo = current
	End Sub

	''' <summary>
	''' Reads CountTo, so it gives the right end value only after CalculateSolution has run.
	''' </summary>
	Public Sub SetPatternInstructions()
		_instructions = "Count by " & CStr(CountBy) & " from " & CStr(CountFrom) & " to " & CStr(CountTo)
	End Sub

	''' <summary>
	''' Draws hints for as many positions as the pattern has counts.
	''' </summary>
	Public Sub SetHints(ByVal hintsType As HintsEnumeration)
		Hints.GetRandomHints(NumberOfCounts, hintsType)
	End Sub

	''' <summary>
	''' Writes only countBy, startAt, numberOfCounts and instructions, plus each hint's Active
	''' value. Direction, CountTo and Values are not written. The attribute order matters because
	''' ReadXml reads attributes by position.
	''' </summary>
	Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
		If Not (writer Is Nothing) Then
			writer.WriteStartElement("valueSet")

			writer.WriteAttributeString("countBy", CountBy.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("startAt", CountFrom.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("numberOfCounts", NumberOfCounts.ToString(CultureInfo.InvariantCulture))
			writer.WriteAttributeString("instructions", Instructions)

			writer.WriteStartElement("hints")
			For Each currentHint As Hint In Hints.Items
				writer.WriteElementString("hint", currentHint.Active)
			Next
			writer.WriteEndElement()
			writer.WriteEndElement()
		End If

		Return writer
	End Function

	''' <summary>
	''' Attributes are read in the order WriteXml writes them. After returning from the attributes
	''' to the element, the iterator advances, and the element children of that next node become the
	''' hints. Clearing first means loaded hints replace any existing ones.
	''' </summary>
	Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
		If Not (iterator Is Nothing) Then
			iterator.Current.MoveToFirstAttribute()
			CountBy = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			CountFrom = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			NumberOfCounts = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
			iterator.Current.MoveToNextAttribute()
			Instructions = iterator.Current.Value
			iterator.Current.MoveToParent()
			iterator.MoveNext()

			Hints.Items.Clear()
			Dim newHint As Hint
			Dim hintIterator As XPath.XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
			If hintIterator.Count > 0 Then
				Do While hintIterator.MoveNext()
					newHint = New Hint()
					newHint.Active = hintIterator.Current.Value
					Hints.Items.Add(newHint)
				Loop
			End If
		End If
	End Sub

	''' <summary>
	''' MemberwiseClone is shallow, so the copy shares the Values collection and Hints object with
	''' the original. Clearing or refilling one changes what the other sees.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return CType(Me.MemberwiseClone(), CountingPatternsValueSet)
	End Function
End Class
End Namespace
