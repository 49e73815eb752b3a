Option Explicit On
Option Strict On

'Enumeration of roots to use with individual problem types
<Flags()> _
Public Enum RootTypesEnumeration
    ''' <summary>
    ''' Each root holds one bit, so Two Or Four gives 5.
    ''' </summary>
    Two = 1
    Three = 2
    Four = 4
    Five = 8
    Six = 16
End Enum
