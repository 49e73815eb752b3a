Option Explicit On 
Option Strict On

Namespace RatioPercent

#Region "Enumerations"
    ''' <summary>
    ''' Mixed is last at 4; the four display kinds take 0 to 3.
    ''' </summary>
    Public Enum RatioConversionsDisplayedValuesEnumeration
        Percent
        Decimals
        Fraction
        Ratio
        Mixed
    End Enum

    Public Enum RatioConversionsRatioAsEnumeration
        PartToWhole
        PartToPart
    End Enum
#End Region

End Namespace
