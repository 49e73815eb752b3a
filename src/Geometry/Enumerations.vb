Option Explicit On 
Option Strict On

Namespace Geometry

#Region "Enumerations"
    Public Enum PerimeterAreaFractionalEnumeration
        None
        Decimals
        Common
    End Enum

    ''' <summary>
    ''' Rectangles 1, Triangles 2, LShapes 4. Any mix is an Or of these, and 7 selects all three.
    ''' </summary>
    <Flags()> _
    Public Enum PerimeterAreaPolygonEnumerations
        Rectangles = CInt(2 ^ 0)
        Triangles = CInt(2 ^ 1)
        LShapes = CInt(2 ^ 2)
    End Enum

    Public Enum PerimeterAreaTaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum

    Public Enum PerimeterAreaUnitSizeEnumeration
        Small
        Medium
        Large
    End Enum

    Public Enum PolygonsTaskEnumeration
        Identify
        IdentifySidesVertices
    End Enum
#End Region

End Namespace
