Option Explicit On 
Option Strict On

Namespace Numeration

#Region "Enumerations"
    ''' <summary>
    ''' Ascend is 0, the value of an unset field of this type.
    ''' </summary>
    Public Enum CountingPatternsDirectionEnumeration
        Ascend
        Descend
    End Enum
#End Region

End Namespace
