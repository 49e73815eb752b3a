Option Explicit On 
Option Strict On

Namespace BasicNumberOperations

#Region "Enumerations"
#Region "Matching"
    Public Enum MatchingEnumeration
        Letters
        Lines
        LettersAndLines
    End Enum
#End Region

#Region "Operations"
    ''' <summary>
    ''' Flags set for choosing several operations. OperationEnumeration below names one, and its
    ''' Addition is 0 while this flag is 1.
    ''' </summary>
    <Flags()> _
    Public Enum OperationEnumerations
        Addition = CInt(2 ^ 0)
        Subtraction = CInt(2 ^ 1)
        Multiplication = CInt(2 ^ 2)
        Division = CInt(2 ^ 3)
    End Enum

    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum
#End Region
#End Region

End Namespace
