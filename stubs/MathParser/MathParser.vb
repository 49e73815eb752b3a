' Replacement for the Bestcode.MathParser library, written for this program from its callers
' (Algebra/EquationsExpression.vb, Algebra/EquationsDefinedVariableExpression.vb,
' AdvancedOps/MultipleOperationsExpression.vb, AdvancedOps/MultipleOperationsEditor.vb).
' It evaluates numbers, + - * / ^, unary minus and plus, and grouping by ( ), [ ] and { }.
Imports System.Globalization

Namespace Bestcode.MathParser

    ''' <summary>
    ''' Raised for every expression that does not parse. Callers show its Message to the user.
    ''' </summary>
    Public Class ParserException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Evaluates Expression when ValueAsDouble or ValueAsString is read. The decimal point of the
    ''' expression is always "."; callers replace "," themselves after reading CultureInfo.
    ''' Grammar, lowest precedence first:
    '''   sum     = product { ("+" | "-") product }
    '''   product = unary { ("*" | "/") unary }
    '''   unary   = ("-" | "+") unary | power
    '''   power   = operand [ "^" unary ]            (right associative, so 2^3^2 = 2^9)
    '''   operand = number | "(" sum ")" | "[" sum "]" | "{" sum "}"
    ''' Unary minus binds looser than "^": -3^2 is -9 and (-3)^2 is 9. There is no implied
    ''' multiplication; the callers write every "*" themselves, so "](2)" is an error.
    ''' </summary>
    Public Class MathParser

        Private _expression As String = String.Empty
        Private _text As String
        Private _position As Integer

        Public Property Expression() As String
            Get
                Return _expression
            End Get
            Set(ByVal value As String)
                _expression = value
            End Set
        End Property

        ''' <summary>
        ''' The current culture. Callers test its decimal separator to rewrite "," as ".".
        ''' </summary>
        Public ReadOnly Property CultureInfo() As CultureInfo
            Get
                Return Globalization.CultureInfo.CurrentCulture
            End Get
        End Property

        ''' <summary>
        ''' Division by zero gives Infinity or NaN, as Double arithmetic does.
        ''' </summary>
        Public ReadOnly Property ValueAsDouble() As Double
            Get
                Return Evaluate()
            End Get
        End Property

        ''' <summary>
        ''' The value in the current culture, written as CDec(ValueAsDouble) writes it (15
        ''' significant digits, never exponent notation), so that reading it back with CDec or
        ''' Decimal.TryParse gives exactly CDec(ValueAsDouble). A value that Decimal cannot hold
        ''' (Infinity, NaN, beyond about 7.9E28) is written as Double text, which does not parse as
        ''' a Decimal.
        ''' </summary>
        Public ReadOnly Property ValueAsString() As String
            Get
                Dim value As Double = Evaluate()
                Try
                    Return CDec(value).ToString(Globalization.CultureInfo.CurrentCulture)
                Catch ex As OverflowException
                    Return value.ToString(Globalization.CultureInfo.CurrentCulture)
                End Try
            End Get
        End Property

        Private Function Evaluate() As Double
            If _expression Is Nothing Then Throw New ParserException("No expression.")
            _text = _expression
            _position = 0
            SkipSpaces()
            If _position >= _text.Length Then Throw New ParserException("The expression is empty.")
            Dim value As Double = ReadSum()
            If _position < _text.Length Then
                Throw New ParserException("Unexpected """ & _text.Chars(_position) & """ at position " & (_position + 1) & ".")
            End If
            Return value
        End Function

        Private Function ReadSum() As Double
            Dim value As Double = ReadProduct()
            Do
                If Accept("+"c) Then
                    value += ReadProduct()
                ElseIf Accept("-"c) Then
                    value -= ReadProduct()
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ReadProduct() As Double
            Dim value As Double = ReadUnary()
            Do
                If Accept("*"c) Then
                    value *= ReadUnary()
                ElseIf Accept("/"c) Then
                    value /= ReadUnary()
                Else
                    Return value
                End If
            Loop
        End Function

        Private Function ReadUnary() As Double
            If Accept("-"c) Then Return -ReadUnary()
            If Accept("+"c) Then Return ReadUnary()
            Return ReadPower()
        End Function

        Private Function ReadPower() As Double
            Dim value As Double = ReadOperand()
            If Accept("^"c) Then
                Return System.Math.Pow(value, ReadUnary())
            End If
            Return value
        End Function

        Private Function ReadOperand() As Double
            If _position >= _text.Length Then Throw New ParserException("The expression ends too early.")
            Dim opening As Char = _text.Chars(_position)
            Dim closing As Char
            Select Case opening
                Case "("c
                    closing = ")"c
                Case "["c
                    closing = "]"c
                Case "{"c
                    closing = "}"c
                Case Else
                    Return ReadNumber()
            End Select
            Accept(opening)
            Dim value As Double = ReadSum()
            If Not Accept(closing) Then
                Throw New ParserException("""" & closing & """ expected at position " & (_position + 1) & ".")
            End If
            Return value
        End Function

        ''' <summary>
        ''' Digits with at most one "." among them, as in 12, 0.5, .5 or 5.
        ''' </summary>
        Private Function ReadNumber() As Double
            Dim start As Integer = _position
            Dim hasPoint As Boolean
            Do While _position < _text.Length
                Dim c As Char = _text.Chars(_position)
                If c = "."c AndAlso Not hasPoint Then
                    hasPoint = True
                ElseIf Not Char.IsDigit(c) OrElse AscW(c) > 127 Then
                    Exit Do
                End If
                _position += 1
            Loop
            Dim number As String = _text.Substring(start, _position - start)
            If number.Length = 0 OrElse number = "." Then
                If start >= _text.Length Then Throw New ParserException("The expression ends too early.")
                Throw New ParserException("Unexpected """ & _text.Chars(start) & """ at position " & (start + 1) & ".")
            End If
            SkipSpaces()
            Return Double.Parse(number, NumberStyles.AllowDecimalPoint, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Moves past c and any spaces after it when c is next; otherwise moves nothing.
        ''' </summary>
        Private Function Accept(ByVal c As Char) As Boolean
            If _position < _text.Length AndAlso _text.Chars(_position) = c Then
                _position += 1
                SkipSpaces()
                Return True
            End If
            Return False
        End Function

        Private Sub SkipSpaces()
            Do While _position < _text.Length AndAlso Char.IsWhiteSpace(_text.Chars(_position))
                _position += 1
            Loop
        End Sub

    End Class

End Namespace
