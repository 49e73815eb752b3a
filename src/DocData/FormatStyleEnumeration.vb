Option Explicit On
Option Strict On

Imports System.ComponentModel

Namespace DocData

#Region "Enumerations"
    ''' <summary>
    ''' Browsable(False) hides this type from designer property grids.
    ''' </summary>
    <Browsable(False)> _
    Public Enum FormatStyleEnumeration
        Normal
        Padded
        Currency
    End Enum
#End Region

End Namespace
