Option Explicit On 
Option Strict On

Namespace Algebra

    ''' <summary>
    ''' None is last, at 19, so the other members keep the same values as in the AdvancedOps and
    ''' Enums component types. A zero value is NumberInteger, not None.
    ''' </summary>
    Public Enum AlgebraComponentTypeEnumeration
        NumberInteger
        NumberDecimal
        Exponent
        ExpSymbol
        LeftParenthesis
        RightParenthesis
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
        SymbolEquivalent
        Spacing
        Solution
        Variable
        Answer
        LeftBracket
        RightBracket
        LeftCurlyBrace
        RightCurlyBrace
        None
    End Enum

    Public Enum DecimalsEnumeration
        None
        Decimals
        Mixed
    End Enum

    Public Enum DefinedVariableSideEnumeration
        LeftSide
        RightSide
        Mixed
    End Enum

    ''' <summary>
    ''' Combined operations have their own bits: MultiplicationAddition is 16, not Multiplication Or
    ''' Addition (4 + 1 = 5).
    ''' </summary>
    <Flags()> _
    Public Enum OperationEnumerations
        Addition = CInt(2 ^ 0)
        Subtraction = CInt(2 ^ 1)
        Multiplication = CInt(2 ^ 2)
        Division = CInt(2 ^ 3)
        MultiplicationAddition = CInt(2 ^ 4)
        MultiplicationSubtraction = CInt(2 ^ 5)
    End Enum

    Public Enum PreAlgebraVariableSideEnumeration
        Left
        Right
        Mixed
    End Enum

    Public Enum VariableSideEnumeration
        LeftSide
        RightSide
        Mixed
    End Enum

End Namespace
