Option Explicit On 
Option Strict On

Namespace Items

#Region "Enumerations"
    ''' <summary>
    ''' Same members and values as DocData.FormatStyleEnumeration, though the two are separate types
    ''' and need a conversion between them.
    ''' </summary>
    Public Enum ExerciseFormatStyleEnumeration
        Normal
        Padded
        Currency
    End Enum
#End Region

End Namespace
