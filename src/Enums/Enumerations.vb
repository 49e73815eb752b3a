Option Explicit On 
Option Strict On

Namespace Enums

#Region "Enumerations"
    Public Enum AlignmentEnumeration
        Left
        Center
        Right
    End Enum

    ''' <summary>
    ''' None is 0, so each W member's value equals its number: W3 is 3.
    ''' </summary>
    Public Enum BorderWidthEnumeration
        None
        W1
        W2
        W3
        W4
        W5
    End Enum

    Public Enum CellSizeEnumeration
        Small
        Medium
        Large
    End Enum

    Public Enum CellStyleEnumeration
        NonAnswer
        Answer
    End Enum

    ''' <summary>
    ''' Shares values 0 to 14 with the Algebra and AdvancedOps component types but stops at Answer.
    ''' </summary>
    Public Enum ComponentTypeEnumeration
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
    End Enum

    ''' <summary>
    ''' RoundTo1 is 0 here but 1 in DecimalRoundingWithNoneEnumeration, so converting between the
    ''' two by number shifts the place count by one.
    ''' </summary>
    Public Enum DecimalRoundingEnumeration
        RoundTo1
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    Public Enum DecimalRoundingWithNoneEnumeration
        DoNotRound
        RoundTo1
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    Public Enum DistributionEnumeration
        Normal
        Balanced
    End Enum

    Public Enum ElementTypeEnumeration
        DesignElement
        ExerciseSet
    End Enum

    ''' <summary>
    ''' Values run 0 to 6 and are not percentages: Fifty is 5.
    ''' </summary>
    Public Enum HintsEnumeration
        None
        Ten
        Twenty
        TwentyFive
        ThirtyThree
        Fifty
        Hundred
    End Enum

    Public Enum NumberingDirectionEnumeration
        ByRow
        ByColumn
    End Enum

    Public Enum NumberingStyle
        Period
        Parenthesis
        Circle
    End Enum

    Public Enum NumberingSystemEnumeration
        None
        Document
        ExerciseSet
        ExerciseSetLetterOnly
    End Enum

    Public Enum ObjectTypeEnumeration
        Section
        Element
    End Enum

    Public Enum OperationsEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    Public Enum OrderEnumeration
        Random
        Ascending
        Descending
    End Enum

    Public Enum OrientationEnumeration
        Vertical
        Horizontal
    End Enum

    Public Enum PageNumberFieldEnumeration
        None
        Left
        Center
        Right
    End Enum

    Public Enum PastePositionEnumeration
        PasteAfter
        PasteBefore
    End Enum

    Public Enum PictureSizeModeEnumeration
        Normal
        Stretch
    End Enum

    Public Enum PropertyIdEnumeration
        None
        General
        CheckBox
        RadioButton
        UpDownButton1
        UpDownButton5
        CurrencyCheckBox
        ButtonEditInstructions
        ButtonEditNumbering
        ButtonEditAppearance
        ButtonEditAnswerBank
        ButtonEditBorder
        ButtonEditElement
        ButtonEditElementExtra1
        ButtonEditElementExtra2
        ButtonEditPolygonItems
        ButtonEditMoneyImages
        ExerciseSetOptionsNumberingFrequencyFieldsOnDocument
        ExerciseSetOptionsNumberingFrequencyNumberOfFieldsInNumber
        ExerciseSetOptionsNumberingIfOnDocumentStartGlobalNumberingAtEachSection
        TableSpacingTable_Column_Spacing
        ' The ids below name rows by what they hold and share the value of the kind of row
        ' they are: a check box, a plain value, the element edit button or an up-down box.
        AnswerLine = CheckBox
        RangeHigh = General
        SelectProblems = ButtonEditElement
        TextWrapping = UpDownButton5
        ColumnSpacing = UpDownButton5
    End Enum

    Public Enum PropertyNameEnumeration
        MyFont
        MyColor
    End Enum

    Public Enum PropertyTagEnumeration
        ExerciseSetGenerate
        ExerciseSetUpdate
        DocumentRefresh
        Category
        KeyColorRefresh
        NumberingSystemRefresh
        SetAnswerLines
        ExerciseSetUpdateSecondary
    End Enum

    Public Enum RegroupingEnumeration
        Yes
        No
        Random
    End Enum

    Public Enum RegroupingMultiplicationEnumeration
        None
        TwoByOne
        ThreeByOne
        FourByOne
    End Enum

    Public Enum RemaindersEnumeration
        WholeNumber
        Decimals
    End Enum

    Public Enum RoundingMethodEnumeration
        Common
        Unbiased
    End Enum

    ''' <summary>
    ''' None is 0, so RC1 to RC12 carry their own count as their value.
    ''' </summary>
    Public Enum RowsColumnsEnumeration
        None
        RC1
        RC2
        RC3
        RC4
        RC5
        RC6
        RC7
        RC8
        RC9
        RC10
        RC11
        RC12
    End Enum

    Public Enum SectionTypeEnumeration
        OneColumn
        TwoColumn
        AutoColumn
    End Enum

    Public Enum SymbolsEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    Public Enum ItemTypeEnumeration
        Exercise
        Instructions
        AnswerBank
        ElementInfo
        Image
        Line
        Text
        TextLine
        TopPadding
        BottomPadding
        InstructionsSpacing
        AnswerBankLeadSpacing
        RowSpacing
        BorderBottomSpacing
        NumberLine
        ReferenceList
    End Enum

    ''' <summary>
    ''' ApplicationSettings.VerticalDivisionFormat: 0 draws the bracket over the dividend, 1 the
    ''' divisor beside the dividend with the answer below.
    ''' </summary>
    Public Enum VerticalDivisionFormatEnumeration
        Standard
        NonStandard
    End Enum

    Public Enum HiddenValueDisplayStyleEnumeration
        Line
        Box
        Blank
    End Enum

    ''' <summary>
    ''' Same layout as BorderWidthEnumeration with five more widths; W10 is 10.
    ''' </summary>
    Public Enum LineWidthEnumeration
        None
        W1
        W2
        W3
        W4
        W5
        W6
        W7
        W8
        W9
        W10
    End Enum
#End Region

End Namespace
