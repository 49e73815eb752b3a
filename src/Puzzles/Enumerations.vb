Option Explicit On 
Option Strict On

Namespace Puzzles

#Region "Enumerations"
#Region "Operation"
    ''' <summary>
    ''' AdditionSubtraction is one choice with value 2, not a combination of bits.
    ''' </summary>
    Public Enum AcrossDownsOperationEnumeration
        Addition
        Subtraction
        AdditionSubtraction
    End Enum

    Public Enum SecretTrailsOperationEnumeration
        Addition
        Subtraction
    End Enum
#End Region

#Region "Specific to Puzzles"
    Public Enum SecretTrailsTrailSizeEnumeration
        ThreeXThree
        FourXFour
    End Enum
#End Region
#End Region

End Namespace
