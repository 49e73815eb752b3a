Option Explicit On 
Option Strict On

#Region "Angles"
''' <summary>
''' Values follow declaration order from zero, so adding or reordering members changes the
''' number behind every later member.
''' </summary>
Public Enum AnglesTaskEnumeration
    Classify
    Measure
    ClassifyAndMeasure
End Enum

''' <summary>
''' The number in each name is the step size, not the stored value: Degrees1 is 0 and Degrees15
''' is 3.
''' </summary>
Public Enum AnglesIncrementEnumeration
    Degrees1
    Degrees5
    Degrees10
    Degrees15
End Enum

Public Enum AnglesEnumeration
    Inside
    Outside
    InsideAndOutside
End Enum
#End Region

#Region "Before After Between"
''' <summary>
''' Each member is a separate power of two, so several can be combined with Or and tested with
''' And. Before Or Between gives 1 + 8 = 9, and 0 means none chosen.
''' </summary>
<Flags()> Public Enum BeforeAfterBetweenActivityTypeEnumerations
    Before = CInt(2 ^ 0)
    After = CInt(2 ^ 1)
    BeforeAfter = CInt(2 ^ 2)
    Between = CInt(2 ^ 3)
End Enum
#End Region

#Region "Circles"
Public Enum CirclesTaskEnumeration
    Circumference
    Area
    CircumferenceAndArea
End Enum

Public Enum CirclesDisplayedValuesEnumeration
    Radius
    Diameter
    RadiusAndDiameter
End Enum
#End Region

#Region "Clocks"
''' <summary>
''' Same bit values as TimePassagesClockFaceEnumerations, but the two are distinct types, so
''' moving a value between them needs an explicit conversion.
''' </summary>
<Flags()> Public Enum TellingTimeClockFaceEnumerations
    Standard = CInt(2 ^ 0)
    Minimal = CInt(2 ^ 1)
    RomanNumeral = CInt(2 ^ 2)
    NoMinutes = CInt(2 ^ 3)
End Enum

Public Enum TellingTimeConversionEnumeration
    DigitalToAnalog
    AnalogToDigital
    Mixed
End Enum

''' <summary>
''' Minute1 is 0 and Minutes60 is 5, so map to minutes through the member, not the underlying
''' number.
''' </summary>
Public Enum TellingTimeIncrementEnumeration
    Minute1
    Minutes5
    Minutes10
    Minutes15
    Minutes30
    Minutes60
End Enum

<Flags()> Public Enum TimePassagesClockFaceEnumerations
    Standard = CInt(2 ^ 0)
    Minimal = CInt(2 ^ 1)
    RomanNumeral = CInt(2 ^ 2)
    NoMinutes = CInt(2 ^ 3)
End Enum

Public Enum TimePassagesIncrementEnumeration
    Minute1
    Minutes5
    Minutes10
    Minutes15
    Minutes30
    Minutes60
End Enum

Public Enum TimePassagesTaskEnumeration
    TimeFuture
    TimePast
    Mixed
End Enum

Public Enum TimeClockEnumeration
    Hour12
    Hour24
End Enum

Public Enum TimeFormat24HourEnumeration
    Colon
    NoColon
End Enum

''' <summary>
''' The face code of one clock, as SelectedClockFaceArray gives it: the bit number of the face in
''' TellingTimeClockFaceEnumerations and TimePassagesClockFaceEnumerations.
''' </summary>
Public Enum ClockFaceEnumeration
    Standard
    Minimal
    Roman
    NoMinutes
End Enum
#End Region

#Region "Hidden Values"
Public Enum HiddenStyleEnumeration
    Line
    Box
    Blank
End Enum

Public Enum HiddenValueEnumeration
    Value1
    Value2
    Answer
    Random
End Enum
#End Region

#Region "Magic Squares"
Public Enum MagicSquaresSizeEnumeration
    ThreeXThree
    FourXFour
End Enum
#End Region

#Region "Measurement"
Public Enum MetricLiterFormatEnumeration
    Lowercase
    Uppercase
End Enum

Public Enum MetricCategoryEnumeration
    Length
    Mass
    Capacity
End Enum

Public Enum MetricConversionDirectionEnumeration
    SmallLarge
    LargeSmall
    Mixed
End Enum

Public Enum USMeasureConversionDirectionEnumeration
    SmallLarge  'from small unit to large unit
    LargeSmall  'from large unit to small unit
    Mixed
End Enum

Public Enum USMeasureRemaindersEnumeration
    Remainders
    NoRemainders
    DecimalRemainders
End Enum
#End Region

#Region "Number Patterns"
Public Enum NumberPatternsDifficultyEnumeration
    Easy
    Difficult
    Mixed
End Enum

Public Enum NumberPatternsDecimalsEnumeration
    NoDecimals
    Decimals
    Mixed
End Enum
#End Region

#Region "Order of Operations"
''' <summary>
''' Bit values do not equal the root: Two is 1 and Six is 16.
''' </summary>
<Flags()> Public Enum RootTypeEnumerations
    Two = CInt(2 ^ 0)
    Three = CInt(2 ^ 1)
    Four = CInt(2 ^ 2)
    Five = CInt(2 ^ 3)
    Six = CInt(2 ^ 4)
End Enum
#End Region

#Region "Ordering Numbers"
Public Enum OrderingNumbersGroupingEnumeration
    Mixed
    Matched
End Enum

Public Enum OrderingNumbersOrderEnumeration
    LeastToGreatest
    GreatestToLeast
End Enum
#End Region

#Region "Percents"
Public Enum PercentBasicHiddenValueType
    Percent
    Number
    Answer
    Random
End Enum

Public Enum PercentAdvancedHiddenValueType
    Percent
    Number
    Answer
    Random
End Enum
#End Region

#Region "Quick Facts"
''' <summary>
''' This Flags version holds any set of operations, while QuickFactsOperationEnumeration below
''' holds exactly one. Its values (0 to 3) do not line up with these bits (1, 2, 4, 8).
''' </summary>
<Flags()> Public Enum QuickFactsOperationEnumerations
    Addition = CInt(2 ^ 0)
    Subtraction = CInt(2 ^ 1)
    Multiplication = CInt(2 ^ 2)
    Division = CInt(2 ^ 3)
End Enum

Public Enum QuickFactsOperationEnumeration
    Addition
    Subtraction
    Multiplication
    Division
End Enum
#End Region

#Region "Roman Numerals"
Public Enum RomanNumeralsConversionType
    ArabicToRoman
    RomanToArabic
    Mixed
End Enum
#End Region

#Region "Scientific Notation"
Public Enum ScientificNotationTaskEnumeration
    NotationToNumber
    NumberToNotation
    Mixed
End Enum
#End Region

#Region "Zeros"
''' <summary>
''' Bits grow as the multiplier shrinks: OneThousand is 1 and OneThousandth is 32.
''' </summary>
<Flags()> Public Enum MultiplierEnumerations
    OneThousand = CInt(2 ^ 0)
    OneHundred = CInt(2 ^ 1)
    Ten = CInt(2 ^ 2)
    OneTenth = CInt(2 ^ 3)
    OneHundredth = CInt(2 ^ 4)
    OneThousandth = CInt(2 ^ 5)
End Enum

<Flags()> Public Enum ZerosEnumerations
    Ones = CInt(2 ^ 0)
    Tens = CInt(2 ^ 1)
    Hundreds = CInt(2 ^ 2)
End Enum
#End Region
