Option Explicit On 
Option Strict On

Namespace Fractions

#Region "Enumerations"
#Region "Check Boxes"
    ''' <summary>
    ''' Flag bits: Proper is 1, Improper 2, ImproperNoRemainder 4. A value of 3 asks for proper and
    ''' improper together.
    ''' </summary>
    <Flags()> _
    Public Enum FractionFormatEnumerations
        Proper = CInt(2 ^ 0)
        Improper = CInt(2 ^ 1)
        ImproperNoRemainder = CInt(2 ^ 2)
    End Enum

    <Flags()> _
    Public Enum IncludeEnumerations
        Proper = CInt(2 ^ 0)
        Improper = CInt(2 ^ 1)
        Equivalent = CInt(2 ^ 2)
        WholeNumber = CInt(2 ^ 3)
    End Enum

    <Flags()> _
    Public Enum OperationEnumerations
        Addition = CInt(2 ^ 0)
        Subtraction = CInt(2 ^ 1)
        Multiplication = CInt(2 ^ 2)
        Division = CInt(2 ^ 3)
    End Enum
#End Region

#Region "Conversion"
    Public Enum ConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum
#End Region

#Region "Hidden Values"
    Public Enum HiddenValuesEnumeration
        Numerators
        Denominators
        Mixed
    End Enum
#End Region

#Region "Number of Fractions"
    ''' <summary>
    ''' One is 0, Two 1 and Three 2, so the fraction count is the value plus one.
    ''' </summary>
    Public Enum NumberOfFractionsEnumeration
        One
        Two
        Three
    End Enum
#End Region

#Region "Task"
    Public Enum MultiplicationTaskEnumeration
        FractionsOfWholeNumbers
        WholeNumbersXFractions
        Mixed
    End Enum

    Public Enum TaskEnumeration
        WholeNumbersByFractions
        FractionsByWholeNumbers
        Mixed
    End Enum
#End Region
#End Region

End Namespace
