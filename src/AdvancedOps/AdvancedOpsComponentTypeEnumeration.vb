Option Explicit On 
Option Strict On

Namespace AdvancedOps

    ''' <summary>
    ''' Members match the Algebra component types value for value from NumberInteger (0) to
    ''' RightCurlyBrace (18), with no None member.
    ''' </summary>
    Public Enum AdvancedOpsComponentTypeEnumeration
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
    End Enum

End Namespace
