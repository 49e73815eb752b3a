Option Explicit On 
Option Strict On

Namespace Graphing

#Region "Enumerations"
    Public Enum GraphingCoordinateStyleEnumeration
        Numbers
        Letters
    End Enum

    Public Enum GraphingCoordinatesEnumeration
        Line
        Bar
        XY
    End Enum

    Public Enum GraphingLineStyleEnumeration
        Solid
        Dots
    End Enum

    ''' <summary>
    ''' Ascending is 0, so an unset field of this type holds Ascending.
    ''' </summary>
    Public Enum GraphingOrderEnumeration
        Ascending
        Descending
    End Enum
#End Region

enD nameSpace
