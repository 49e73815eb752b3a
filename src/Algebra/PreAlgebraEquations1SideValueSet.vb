' Holds the inputs for one single-step or two-step equation: an operation name, a number, the
' variable's value, a factor, the letter and which side the operation sits on. CalculateSolution
' turns these into display strings. It picks a random position for the variable term, adjusts the
' numbers for subtraction, division and multiply-subtract so the results come out exact or
' non-negative, and writes the expression and "letter = value" answer. WriteXml and ReadXml
' persist only those two strings, and Clone gives a field-by-field copy.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Math

Namespace Algebra
Public Class PreAlgebraEquations1SideValueSet
  Implements ICloneable

#Region "Private Variables"
  Private _operation As String = String.Empty
  ''' <summary>
  ''' _variable is the value the letter stands for, _number the other operand and _factor the
  ''' coefficient used by the two multiplication-based operations.
  ''' </summary>
  Private _number, _variable, _factor As Decimal
  Private _variableLetter As String = String.Empty
  Private _variablePosition As Integer
  ''' <summary>
  ''' Compared with PreAlgebraVariableSideEnumeration.Left; any other value puts the operation on
  ''' the right of the equals sign.
  ''' </summary>
  Private _variableSide As Integer
  Private _answer As String = String.Empty
  Private _expression As String = String.Empty
#End Region

#Region "Public Properties"
  Public Property Operation() As String
    Get
      Return _operation
    End Get
    Set(ByVal value As String)
      _operation = value
    End Set
  End Property
  Public Property Number() As Decimal
    Get
      Return _number
    End Get
    Set(ByVal value As Decimal)
      _number = value
    End Set
  End Property
  Public Property Variable() As Decimal
    Get
      Return _variable
    End Get
    Set(ByVal value As Decimal)
      _variable = value
    End Set
  End Property
  Public Property Factor() As Decimal
    Get
      Return _factor
    End Get
    Set(ByVal value As Decimal)
      _factor = value
    End Set
  End Property
  Public Property VariableLetter() As String
    Get
      Return _variableLetter
    End Get
    Set(ByVal value As String)
      _variableLetter = value
    End Set
  End Property
  Public Property VariablePosition() As Integer
    Get
      Return _variablePosition
    End Get
    Set(ByVal value As Integer)
      _variablePosition = value
    End Set
  End Property
  Public Property VariableSide() As Integer
    Get
      Return _variableSide
    End Get
    Set(ByVal value As Integer)
      _variableSide = value
    End Set
  End Property
  Public Property Answer() As String
    Get
      Return _answer
    End Get
    Set(ByVal value As String)
      _answer = value
    End Set
  End Property
  Public Property Expression() As String
    Get
      Return _expression
    End Get
    Set(ByVal value As String)
      _expression = value
    End Set
  End Property

#End Region


#Region "Public Methods"
  ''' <summary>
  ''' Adjustments are written back into _number, _variable and _factor, so a second call starts from
  ''' the already adjusted values.
  ''' </summary>
  Public Sub CalculateSolution()
    Dim operationSymbol As String = String.Empty
    Dim y As String = String.Empty
    Dim secondPart As String = String.Empty
    Dim x As String = String.Empty
    Dim factor As String = String.Empty
    factor = String.Empty : secondPart = String.Empty
    Dim position As Integer
    Dim tmpNumber, tmpVariable As Decimal

    ' Position 0 puts the variable term first (x op number); any other value puts the number first
    ' (number op x).
    position = Utilities.GetRandomInteger(0, 2)
    Select Case _operation
      Case "addition"
        operationSymbol = My.Resources.SymbolAddition
        ' Example: number 3 and variable 5 at position 0 give "x + 3 = 8".
        secondPart = Utilities.NumberToCurrentCultureFormat(_number + _variable)
      ' The swap keeps the result non-negative and changes the answer. Variable 2 and number 7 at
      ' position 0 become variable 7 and number 2: "x − 2 = 5", answer 7.
      Case "subtraction"
        tmpVariable = _variable
        tmpNumber = _number
        If position = 0 Then
          If _variable < _number Then
            _variable = tmpNumber
            _number = tmpVariable
          End If
          secondPart = Utilities.NumberToCurrentCultureFormat(_variable - _number)
        Else
          If _variable > _number Then
            _variable = tmpNumber
            _number = tmpVariable
          End If
          secondPart = Utilities.NumberToCurrentCultureFormat(_number - _variable)
        End If
        operationSymbol = My.Resources.SymbolSubtraction
      Case "multiplication"
        operationSymbol = My.Resources.SymbolMultiplication
        secondPart = Utilities.NumberToCurrentCultureFormat(_number * _variable)
      ' Scaling the dividend makes the quotient exact, and a zero divisor becomes 2. Variable 4
      ' and number 3 at position 0 give variable 12: "x ÷ 3 = 4", answer 12.
      Case "division"
        If position = 0 Then
          If _number = 0 Then _number = 2
          _variable *= _number
          secondPart = Utilities.NumberToCurrentCultureFormat( _
          _variable / _number)
        Else
          ' At position 1 the number becomes the dividend. Number 5 and variable 2 give number 10:
          ' "10 ÷ x = 5", answer 2.
          If _variable = 0 Then _variable = 2
          _number *= _variable
          secondPart = Utilities.NumberToCurrentCultureFormat( _
          _number / _variable)
        End If
        operationSymbol = Utilities.GetHorizontalDivisionFormat
      ' The factor is shown in front of the letter. Factor 3, variable 4 and number 2 at position
      ' 0 give "3x + 2 = 14".
      Case "multiplicationAddition"
        operationSymbol = My.Resources.SymbolAddition
        factor = Utilities.NumberToCurrentCultureFormat(_factor)
        secondPart = Utilities.NumberToCurrentCultureFormat(_number + (_factor * _variable))
      Case "multiplicationSubtraction"
        If position = 0 Then
          ' Raises the smaller of variable and factor by one until the product reaches the number.
          ' Number 20, variable 3 and factor 4 step through 16 and then 20 (variable 4, factor 5),
          ' giving "5x − 20 = 0".
          Do While _number > (_variable * _factor)
            If _variable < _factor Then
              _variable += 1
            Else
              _factor += 1
            End If
          Loop
          secondPart = Utilities.NumberToCurrentCultureFormat((_factor * _variable) - _number)
        Else
          ' Adds 10 to the number until it is at least the product. Number 5, factor 3 and
          ' variable 4 become 15, giving "15 − 3x = 3".
          Do While _number < (_variable * _factor)
            _number += 10
          Loop
          secondPart = Utilities.NumberToCurrentCultureFormat(_number - (_factor * _variable))
        End If
        ' Only the two multiplication-based cases fill the factor string; other operations show
        ' the bare letter.
        factor = Utilities.NumberToCurrentCultureFormat(_factor)
        operationSymbol = My.Resources.SymbolSubtraction
    End Select
    'second part
    If position = 0 Then
      x = factor + _variableLetter
      y = Utilities.NumberToCurrentCultureFormat(_number)
    Else
      x = Utilities.NumberToCurrentCultureFormat(_number)
      y = factor + _variableLetter
    End If
    ' The Left side puts the operation left of the equals sign. Any other value mirrors the equation.
    If _variableSide = PreAlgebraVariableSideEnumeration.Left Then
      Me._expression = x + " " + operationSymbol + " " + y + " " + _
        My.Resources.SymbolEquivalent + " " + secondPart
    Else
      Me._expression = secondPart + " " + My.Resources.SymbolEquivalent + _
        " " + x + " " + operationSymbol + " " + y
    End If
    ' Always reports _variable after any swap or scaling above.
    Me._answer = _variableLetter + " " + My.Resources.SymbolEquivalent + _
          " " + Utilities.NumberToCurrentCultureFormat(_variable)
  End Sub

  ''' <summary>
  ''' Saves only the finished expression and answer strings, not the inputs they were built from. A
  ''' null writer is returned unchanged.
  ''' </summary>
  Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
    If Not writer Is Nothing Then
      writer.WriteStartElement("valueSet")
      writer.WriteAttributeString("expression", Me.Expression)
      writer.WriteAttributeString("answer", Me.Answer)
      writer.WriteEndElement()
    End If
    Return writer
  End Function

  ''' <summary>
  ''' Reads attributes by position: the first becomes the expression and the second the answer,
  ''' matching the order WriteXml writes them. A null iterator leaves the fields untouched.
  ''' </summary>
  Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
    If Not iterator Is Nothing Then
      iterator.Current.MoveToFirstAttribute()
      Me.Expression = iterator.Current.Value
      iterator.Current.MoveToNextAttribute()
      Me.Answer = iterator.Current.Value
    End If
  End Sub

  ''' <summary>
  ''' Every field is a Decimal, Integer or String, so the memberwise copy shares no mutable state
  ''' with the original.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim newValueSet As PreAlgebraEquations1SideValueSet
    newValueSet = MyBase.MemberwiseClone
    Return newValueSet
  End Function
#End Region

End Class
End Namespace
