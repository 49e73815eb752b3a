' Holds a grid position (X, Y, row and column) and a top-left point, and copies itself member by
' member.
Namespace Coordinates
Public Class Coordinate
    Implements ICloneable

#Region "Properties"
    Public Property CoordinateX As Integer
    Public Property CoordinateY As Integer
    Public Property Row As Integer
    Public Property Column As Integer
    Public Property Top As Single
    Public Property Left As Single
#End Region

#Region "Clone"
    ''' <summary>
    ''' All fields are value types, so the copy is independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return CType(Me.MemberwiseClone, Coordinate)
    End Function
#End Region
End Class
End Namespace
