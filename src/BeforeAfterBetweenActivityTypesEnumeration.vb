Option Explicit On
Option Strict On

'Enumeration for Before, After, Between activity types
<Flags()> _
Public Enum BeforeAfterBetweenActivityTypesEnumeration
    Before = 1
    After = 2
    ''' <summary>
    ''' BeforeAfter is its own bit, not the same as Before Or After, which is 3.
    ''' </summary>
    BeforeAfter = 4
    Between = 8
End Enum
