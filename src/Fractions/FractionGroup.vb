' Wraps a collection of fractions and clones it by giving the copy its own clone of that
' collection instead of sharing the original's.
Namespace Fractions
Public Class FractionGroup
    Implements ICloneable

#Region " Constants "

    Const M_ModuleName As String = "FractionGroup"

#End Region

    Public ReadOnly Property Fractions() As New MyCollections.TCollection(Of Fraction)

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As FractionGroup = CType(Me.MemberwiseClone(), FractionGroup)
        copy._Fractions = CType(Me.Fractions.Clone(), MyCollections.TCollection(Of Fraction))
        Return copy
    End Function

End Class
End Namespace
