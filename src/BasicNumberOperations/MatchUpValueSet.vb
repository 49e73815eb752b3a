' Holds the list of OperationValues for one match-up and prepares it: CalculateSolution numbers
' the entries from 1 and solves them, and SetMatchingIndexes gives each entry a random letter and
' a match position. The XML and Clone methods save, load and copy the list, and MatchUpExercise
' builds one question and one answer per entry, using MatchIndex to line answers up with
' questions.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Math
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace BasicNumberOperations
''' <summary>
''' Basic container object for all variables and values associated with a match up.
''' </summary>
Public Class MatchUpValueSet
    Implements ICloneable

	#Region "Private Variables"
    Private _operationValuesCollection As New TCollection(Of OperationValues)
#End Region

	#Region "Properties"
    Public ReadOnly Property OperationValuesCollection() As TCollection(Of OperationValues)
        Get
            Return _operationValuesCollection
        End Get
    End Property
#End Region

    Public Sub AddOperationValuesCollection(ByVal collection As TCollection(Of OperationValues))
        ' Replaces the stored list with the caller's collection instead of copying entries, so
        ' later changes through either reference affect both.
        _operationValuesCollection = collection
    End Sub

    Public Sub SetMatchingIndexes()
        Dim indexLetters As TCollection(Of Integer)
        Dim indexValues As TCollection(Of Integer)

        ' Two separate scrambles, so the letter and the match position of an entry are chosen
        ' independently; entry x takes element x of each list.
        indexLetters = Utilities.GetScrambledIntegers(OperationValuesCollection.Count)
        indexValues = Utilities.GetScrambledIntegers(OperationValuesCollection.Count)

        Dim x As Integer
        For Each ov As OperationValues In OperationValuesCollection
            ov.MatchLetter = Utilities.GetLetterForNumber(indexLetters(x) + 1).ToUpper(CultureInfo.CurrentCulture)
            ov.MatchIndex = indexValues(x)
            x += 1
        Next

    End Sub

    Public Sub CalculateSolution()
        ' Indexes start at 1, so three entries are numbered 1, 2 and 3 in list order.
        Dim index As Integer = 1
        For Each ov As OperationValues In OperationValuesCollection
            ov.CalculateSolution()
            ov.Index = index
            index += 1
        Next
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A null writer is returned as it is, and nothing is written.
        If writer Is Nothing Then

        Else
            writer.WriteStartElement("valueSet")

            writer.WriteStartElement("operationValuesCollection")
            For Each vc As OperationValues In OperationValuesCollection
                writer = vc.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then

        Else
            ' Expects the iterator on the valueSet element; it steps to the first child element,
            ' operationValuesCollection, and reads one OperationValues from each child of that
            ' element.
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            iterator.MoveNext()

            Dim iter As XPathNodeIterator
            Dim vc As OperationValues
            iter = iterator.Current.SelectChildren(XPathNodeType.Element)
            If iter.Count > 0 Then
                Do While iter.MoveNext()
                    vc = New OperationValues

                    Dim valContentIterator As XPathNodeIterator
                    valContentIterator = iter.Current.SelectChildren(XPathNodeType.Element)

                    vc.ReadXml(valContentIterator)
                    ' Entries are appended, so reading into a set that already holds values keeps
                    ' the old entries first.
                    OperationValuesCollection.Add(vc)
                Loop
            End If
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newValueSet As MatchUpValueSet = CType(MemberwiseClone(), MatchUpValueSet)

        newValueSet._operationValuesCollection = CType(_operationValuesCollection.Clone, TCollection(Of OperationValues))

        Return newValueSet
    End Function
End Class
End Namespace
