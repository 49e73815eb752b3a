Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' AdvancedDivisionRemainders class
''' </summary>
''' <remarks></remarks>
Public Class AdvancedDivisionRemainders : Inherits AdvancedOperations

#Region "Class Variables"

    ' Variables
    Private _dividend As New RemaindersDividendProperties
    ''' <summary>
    ''' Each exercise's NumberGroup holds two numbers: index 0 is the dividend and index 1 is the
    ''' divisor. Every method below relies on that order.
    ''' </summary>
    Private _divisor As New RemaindersDivisorProperties

    ' Properties
    Public Property Dividend() As RemaindersDividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal value As RemaindersDividendProperties)
            _dividend = value
        End Set
    End Property

    Public Property Divisor() As RemaindersDivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal value As RemaindersDivisorProperties)
            _divisor = value
        End Set
    End Property

#End Region

#Region "Class Functions"

    ''' <summary>
    ''' Get properties for the user interface
    ''' </summary>
    ''' <param name="propGrid"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Get the properties
        Dim pe As PropertyEnumerator = Nothing

        ' Get properties defined in base classes
        pe = GetSecondaryProperties(propGrid)

        ' Get the remaining properties
        Dividend.GetProperties(propGrid, pe, "Dividend")
        Divisor.GetProperties(propGrid, pe, "Divisor")
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "Division Specific Functions"

    ''' <summary>
    ''' Initializes a new instance of the AdvancedDivisionRemainders class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' ElementName becomes the XML element name in WriteElement.
        ElementName = "AdvancedDivisionRemainders"
        Name = "Advanced Division - Remainders"
        Instructions.Text = My.Resources.InstructionsDivision
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Generate exercises
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        ' Clearing first makes regeneration replace the old exercises instead of adding to them.
        NumberSet.Groups.Clear()

        Dim i As Integer
        Dim g As NumberGroup
        Dim n As Math.Number

        ' Each group gets exactly two numbers, dividend then divisor, because later code reads
        ' Numbers(0) and Numbers(1) directly.
        For i = 0 To NumberOfExercises - 1
            ' Create and add numbers to the set
            g = New NumberGroup()
            n = New Math.Number()
            g.Numbers.Add(n)
            n = New Math.Number()
            g.Numbers.Add(n)
            NumberSet.Groups.Add(g)
        Next

        ' Generate the numbers
        GenerateNumberPairs()

        ' Enable show duplicates if necessary
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Generate number pairs
    ''' </summary>
    ''' <remarks>Creates random value for the numbers without violating duplicate rules</remarks>
    Private Sub GenerateNumberPairs()
        ' Default properties
        Dim dividendLow As Long = Dividend.RangeLow
        Dim divisorLow As Long = Divisor.RangeLow
        Dim dividendHigh As Long = Dividend.RangeHigh
        Dim divisorHigh As Long = Divisor.RangeHigh
        Dim dividendDistribution As DistributionEnumeration = Dividend.Distribution
        Dim divisorDistribution As DistributionEnumeration = Divisor.Distribution
        Dim collectionDigits1 As TCollection(Of DigitRange)
        Dim collectionDigits2 As TCollection(Of DigitRange)

        ' Initialize
        Dim i As Integer
        Dim intGroupIndex As Integer
        ' Reset so the count covers only this generation run.
        DuplicateCount = 0

        ' Check the minimum values
        dividendLow = Math.NumberSet.CheckMinValue(dividendLow, dividendHigh)
        divisorLow = Math.NumberSet.CheckMinValue(divisorLow, divisorHigh)

        ' Get a collection of digit ranges for use in generating the numbers
        collectionDigits1 = Utilities.SetRanges(dividendLow, dividendHigh)
        collectionDigits2 = Utilities.SetRanges(divisorLow, divisorHigh)

        For Each g As NumberGroup In NumberSet.Groups
            ' Assign numbers in group
            Dim n1 As Math.Number = g.Numbers(0)
            Dim n2 As Math.Number = g.Numbers(1)

            ' 0 To 1000 allows up to 1001 attempts per group. If every attempt is a duplicate, the
            ' last pair drawn is kept.
            For i = 0 To 1000
                ' Create two random numbers
                n1.GeneratedValue = Utilities.GetRandomLong(dividendLow, dividendHigh, dividendDistribution, collectionDigits1)
                n2.GeneratedValue = Utilities.GetRandomLong(divisorLow, divisorHigh, divisorDistribution, collectionDigits2)

                ' Make sure it isn't zero
                If n1.GeneratedValue = 0 Then
                    n1.GeneratedValue = 1
                End If
                ' A zero divisor would make the exercise undefined. The swap to 1 happens before
                ' the duplicate check, so the check sees the final values.
                If n2.GeneratedValue = 0 Then
                    n2.GeneratedValue = 1
                End If

                ' intGroupIndex must stay equal to g's position in NumberSet.Groups, so it
                ' advances exactly once per group.
                If Not NumberSet.CheckForDuplicates(intGroupIndex, g) Then
                    Exit For
                Else
                    ' Increment duplicate count if 1000 exceeded
                    If i = 1000 Then
                        ' This adds one per group that never found a unique pair, not one per
                        ' failed attempt.
                        DuplicateCount += 1
                    End If
                End If
            Next

            intGroupIndex += 1
        Next

        ' Enable show duplicates if necessary
        If DuplicateCount > 0 Then
            ' This only switches ShowDuplicates on. A run with no duplicates leaves an earlier
            ' True in place.
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Create exercises
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CreateExercises()
        Items.Clear()

        ' Create exercises from numbers and add to collection
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim ex As New AdvancedDivisionRemaindersExercise(NumberSet.Groups(i))
            ex.CalculateSolution()
            ' ExerciseIndex must equal the group's position, because EditItem uses it to find the
            ' matching answer bank entry.
            ex.ExerciseIndex = i
            Items.Add(ex)
        Next
    End Sub

    ''' <summary>
    ''' Set decimal places for numbers
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetDecimalPlaces()
    End Sub

    ''' <summary>
    ''' Set numbers to rounded values
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRounding()
        For Each g As NumberGroup In NumberSet.Groups
            If Dividend.Round Then
                ' Rounding writes only ModifiedValue. GeneratedValue stays untouched, so turning
                ' rounding off restores the original value.
                g.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(g.Numbers(0).GeneratedValue)
                g.Numbers(0).Rounded = True
            Else
                g.Numbers(0).ModifiedValue = g.Numbers(0).GeneratedValue
                g.Numbers(0).Rounded = False
            End If

            If Divisor.Round Then
                g.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(g.Numbers(1).GeneratedValue)
                g.Numbers(1).Rounded = True
            Else
                g.Numbers(1).ModifiedValue = g.Numbers(1).GeneratedValue
                g.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Set formatting for exercises
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetFormatting()
        For Each g As NumberGroup In NumberSet.Groups
            ' Both numbers get identical formatting: decimal padding on and currency off.
            g.Numbers(0).DecimalPadding = True
            g.Numbers(0).Currency = False
            g.Numbers(0).SetDecimalFormatting()
            g.Numbers(1).DecimalPadding = True
            g.Numbers(1).Currency = False
            g.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    ''' <summary>
    ''' Write to XML document
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' This namespace URI must match the one ReadElement passes to SelectDescendants, or saved
        ' exercises will not be found.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' Write division properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")

        ' Write base class properties
        writer = MyBase.WriteElement(writer)

        ' Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' Exercises are written after all property sections, each inside the Exercises element.
        For Each ex As AdvancedDivisionRemaindersExercise In Items
            writer = ex.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Write options
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Options holds the same property sections as WriteElement but no exercises.
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Write division properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")

        ' Write base class properties
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Read from XML document
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' Unlike the write methods, a missing iterator reads nothing and raises no error.
        If iterator Is Nothing Then Exit Sub

        ' Read division properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        ' The section names General, Dividend and Divisor match those written by WriteElement and
        ' WriteOptions.
        XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")

        ' Read base class properties
        MyBase.ReadElement(iterator)

        ' Read exercises
        Dim nItT As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Only the first Exercises descendant is read.
        nItT.MoveNext()

        Dim it As XPathNodeIterator = nItT.Current.SelectChildren(XPathNodeType.Element)
        Dim itExName As XPathNodeIterator

        ' Each child element of Exercises becomes one NumberGroup, and each of its child elements
        ' becomes one Number.
        If it.Count > 0 Then
            Dim g As NumberGroup
            Dim n As Math.Number
            While (it.MoveNext)

                g = New NumberGroup()
                itExName = it.Current.SelectChildren(XPathNodeType.Element)

                While itExName.MoveNext
                    n = New Math.Number()
                    ' Attributes are read by position, not name: the first is the value and the
                    ' second is the decimal places. Both parse with InvariantCulture, so files
                    ' read the same under any locale.
                    itExName.Current.MoveToFirstAttribute()
                    n.GeneratedValue = Long.Parse(itExName.Current.Value, CultureInfo.InvariantCulture)

                    itExName.Current.MoveToNextAttribute()
                    n.DecimalPlaces = Integer.Parse(itExName.Current.Value, CultureInfo.InvariantCulture)

                    g.Numbers.Add(n)
                    ' This returns from the attribute to the element so MoveNext continues over
                    ' the sibling elements.
                    itExName.Current.MoveToParent()
                End While

                ' Groups are appended to NumberSet as read.
                NumberSet.Groups.Add(g)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Read options
    ''' </summary>
    ''' <param name="iterator"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Read division properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Dividend, "Dividend", "DividendProperties")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor", "DivisorProperties")

        ' Read base class properties
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Edit item
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        ' When nothing is returned explicitly, the function yields False. That covers a null item,
        ' a non-exercise item and a cancelled edit.
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As AdvancedDivisionRemaindersExercise = DirectCast(item, AdvancedDivisionRemaindersExercise)
                If ex.Edit() Then
                    ' The answer bank entry is located by ExerciseIndex and receives the
                    ' recalculated, formatted solution.
                    AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.NumberGroup.Solution.FormattedValue)
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Create a copy of the operation
    ''' </summary>
    ''' <returns>AdvancedDivisionRemainders</returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields. The lines below replace NumberSet, Dividend and
        ' Divisor with copies so the clone and the original do not share them.
        Dim local As AdvancedDivisionRemainders = CType(MemberwiseClone(), AdvancedDivisionRemainders)
        local = CType(Clone(local), AdvancedDivisionRemainders)

        ' Create a deep copy of the numbers collection 
        local.NumberSet = CType(NumberSet.Clone, Math.NumberSet)

        ' Create a deep copy of the dividend and divisor properties
        local.Dividend = CType(Dividend.Clone, RemaindersDividendProperties)
        local.Divisor = CType(Divisor.Clone, RemaindersDivisorProperties)

        Return local
    End Function

#End Region

End Class
