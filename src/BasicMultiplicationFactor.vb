Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Grid settings for one factor of Basic Multiplication, and so for the quotient and divisor of
''' Basic Division: the random range and distribution of BasicAdditionAddend1, whose defaults of 1
''' to 9 give the basic facts.
''' </summary>
<Serializable()> Public Class BasicMultiplicationFactor
    Inherits BasicAdditionAddend1
End Class
