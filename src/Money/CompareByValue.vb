' Orders MoneyUnit objects by Value for sorting, either ascending or descending as chosen at
' construction. Descending order comes from swapping the two arguments, not from negating the
' result.
Imports System
Imports System.Collections.Generic
Imports ZallaLor.MathResourceStudio.Money
Namespace Money
    Public Class CompareByValue
        Implements IComparer(Of MoneyUnit)

#Region " Member Variables "

        Private _ascending As Boolean

#End Region

#Region " Constructor "

        Public Sub New(ByVal ascending As Boolean)
            _ascending = ascending
        End Sub

#End Region

#Region " IComparer(Of MoneyUnit) Interface "

        Public Function Compare(ByVal x As MoneyUnit, ByVal y As MoneyUnit) As Integer Implements IComparer(Of MoneyUnit).Compare
            ' These null checks run before the swap, so Nothing sorts after any real unit in both
            ' directions, and two Nothing values compare equal.
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing And y IsNot Nothing Then
                Return 1
            ElseIf x IsNot Nothing And y Is Nothing Then
                Return -1
            End If
            Dim low As MoneyUnit
            Dim high As MoneyUnit
            If _ascending Then
                low = x
                high = y
            Else
                low = y
                high = x
            End If
            Return low.Value.CompareTo(high.Value)
        End Function

#End Region

    End Class

End Namespace
