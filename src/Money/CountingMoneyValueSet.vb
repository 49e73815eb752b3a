' Holds the money units of one counting exercise and turns them into a formatted solution string,
' and also compares, saves, loads and copies them. Units are added through MoneyUnits or loaded by
' ReadXml, and only afterwards does CalculateSolution set Solution from their total. Until then,
' Solution keeps whatever was assigned or read from XML. WriteXml and ReadXml share a layout: a
' valueSet element whose first attribute is the solution, holding a namespaced units element with
' one child per unit.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Namespace Money
Public Class CountingMoneyValueSet
    Implements ICloneable

    ''' <summary>
    ''' Clone replaces this field so that a copy gets its own collection object instead of sharing
    ''' this one.
    ''' </summary>
    Private _moneyUnits As New TCollection(Of MoneyUnit)

    Public Sub New()
    End Sub

#Region " Properties "
    Public ReadOnly Property MoneyUnits() As TCollection(Of MoneyUnit)
        Get
            Return _moneyUnits
        End Get
    End Property

    Public Property Solution() As String

    Public Property AnswerCents() As Boolean

    Public Property Currency() As CountingMoneyCurrencyEnumeration

#End Region

#Region " Functions "

    ''' <summary>
    ''' Sums the unit values, then formats the total. For example, units of 0.25 and 0.10 give 0.35;
    ''' with AnswerCents this becomes "35" plus the cent symbol. Otherwise the five dollar
    ''' currencies give the dollar symbol plus "0.35", Great Britain puts the pound symbol first,
    ''' and European puts the euro symbol after the number. Any other Currency value matches no case
    ''' and leaves Solution unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim value As Decimal
        value = CalculateTotalValue(MoneyUnits)

        ' Based upon the answer type calculate the value.
        If (AnswerCents) Then
            Solution = ((value * 100D).ToString("n0", CultureInfo.CurrentCulture) + My.Resources.SymbolCurrencyCent)
        Else
            Select Case (Currency)
                Case CountingMoneyCurrencyEnumeration.Australian, CountingMoneyCurrencyEnumeration.Canadian, CountingMoneyCurrencyEnumeration.NewZealand, CountingMoneyCurrencyEnumeration.UnitedStates, CountingMoneyCurrencyEnumeration.Generic
                    Solution = My.Resources.SymbolCurrencyDollar + (value).ToString("N2", CultureInfo.CurrentCulture)

                Case CountingMoneyCurrencyEnumeration.GreatBritain
                    Solution = My.Resources.SymbolCurrencyPound + (value).ToString("N2", CultureInfo.CurrentCulture)

                Case CountingMoneyCurrencyEnumeration.European
                    Solution = (value).ToString("N2", CultureInfo.CurrentCulture) + My.Resources.SymbolCurrencyEuro
            End Select
        End If
    End Sub

    ''' <summary>
    ''' An empty collection returns zero.
    ''' </summary>
    Private Shared Function CalculateTotalValue(ByVal units As TCollection(Of MoneyUnit)) As Decimal
        Dim total As Decimal

        For Each unit As MoneyUnit In units
            total += unit.Value
        Next

        Return total
    End Function

    ''' <summary>
    ''' Compares only Value, position by position, so the same coins in a different order return
    ''' False.
    ''' </summary>
    Public Function IsEqual(ByVal target As CountingMoneyValueSet) As Boolean
        ' Number of units.
        If (target.MoneyUnits.Count <> Me.MoneyUnits.Count) Then Return False

        ' Check each unit.
        For i As Integer = 0 To (target.MoneyUnits.Count - 1)
            If (target.MoneyUnits(i).Value <> Me.MoneyUnits(i).Value) Then Return False
        Next

        Return True
    End Function

#End Region

#Region " Saving/Loading "
    ''' <summary>
    ''' A writer of Nothing is returned untouched and nothing is written. Solution must stay the
    ''' first attribute, because ReadXml reads it by position.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If (writer IsNot Nothing) Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("solution", Solution)

            writer.WriteStartElement("units", "http://www.zallalor.com")
            For Each unit As MoneyUnit In MoneyUnits
                writer = unit.WriteXml(writer)
            Next

            ' End group.
            writer.WriteEndElement()

            ' End value set.
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Expects the iterator to be positioned on a valueSet element. Units are appended to the
    ''' existing list, so reading into a set that already holds units keeps the old ones. Solution
    ''' is taken from the XML rather than recalculated.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim groupIterator As XPathNodeIterator
        Dim unitIterator As XPathNodeIterator

        If (iterator IsNot Nothing) Then
            ' Read value set attribute(s).
            iterator.Current.MoveToFirstAttribute()
            Solution = iterator.Current.Value
            iterator.Current.MoveToParent()

            ' Setup the group iterators.
            unitIterator = iterator.Current.SelectDescendants("units", "http://www.zallalor.com", True)

            ' Read the unit elements.
            If (unitIterator.Count > 0) Then
                ' Move to first unit element.
                unitIterator.MoveNext()

                ' Select all the Unit elements.
                groupIterator = unitIterator.Current.SelectChildren(XPathNodeType.Element)

                ' Each child element of the first units element becomes one MoneyUnit, and that
                ' unit is given the child elements of its own element to read.
                If (groupIterator.Count > 0) Then
                    ' Set up the namespace iterator.
                    While (groupIterator.MoveNext)
                        Dim unit As New MoneyUnit

                        ' Read unit item elements.
                        unitIterator = groupIterator.Current.SelectChildren(XPathNodeType.Element)
                        unit.ReadXml(unitIterator)

                        ' Add the unit to the money units list.
                        MoneyUnits.Add(unit)
                    End While
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone already copies Solution, AnswerCents and Currency.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim valueSet As CountingMoneyValueSet
        valueSet = DirectCast(Me.MemberwiseClone, CountingMoneyValueSet)
        valueSet._moneyUnits = DirectCast(MoneyUnits.Clone, TCollection(Of MoneyUnit))

        Return valueSet
    End Function
#End Region

End Class

End Namespace
