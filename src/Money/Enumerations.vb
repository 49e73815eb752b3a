Option Explicit On 
Option Strict On

Namespace Money

#Region "Enumerations"
#Region "Others"
    Public Enum CountingMoneyAnswerFormatEnumeration
        Dollars
        Cents
    End Enum

    ''' <summary>
    ''' Custom is last at 7; a member added before it moves Custom's value.
    ''' </summary>
    Public Enum CountingMoneyCurrencyEnumeration
        Australian
        Canadian
        European
        GreatBritain
        NewZealand
        UnitedStates
        Generic
        Custom
    End Enum

    ''' <summary>
    ''' Descending is 0 here, whereas Enums.OrderEnumeration has Random as 0.
    ''' </summary>
    Public Enum CountingMoneyUnitOrderEnumeration
        Descending
        Ascending
        Random
    End Enum

    Public Enum CountingMoneyUnitSideEnumeration
        Obverse
        Reverse
        Mixed
    End Enum

    ''' <summary>
    ''' The side of one coin or note as MoneyUnit.UnitSide holds it: 0 draws the obverse.
    ''' </summary>
    Public Enum CoinImageSideEnumeration
        Obverse
        Reverse
    End Enum

    Public Enum MoneyInWordsCurrencyEnumeration
        Dollar
        Pound
        Euro
    End Enum

    Public Enum MoneyInWordsTaskEnumeration
        StandardToWords
        WordsToStandard
    End Enum
#End Region
#End Region

End Namespace
