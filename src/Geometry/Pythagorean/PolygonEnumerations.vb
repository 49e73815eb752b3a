Option Explicit On 
Option Strict On

Namespace Geometry.Pythagorean

#Region "Enumerations"
#Region "Check Boxes"
    ''' <summary>
    ''' Same bits as Geometry.PerimeterAreaPolygonEnumerations but a separate type. Rectangles Or
    ''' LShapes is 5.
    ''' </summary>
    <Flags()> _
   Public Enum PolygonEnumerations
        Rectangles = CInt(2 ^ 0)
        Triangles = CInt(2 ^ 1)
        LShapes = CInt(2 ^ 2)
    End Enum
#End Region

    Public Enum FractionalEnumeration
        None
        Decimals
        Common
    End Enum

    Public Enum TaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum

    Public Enum UnitSizeEnumeration
        Small
        Medium
        Large
    End Enum
#End Region

End Namespace
