' Models one algebra line in which the variable has a defined value. An ordered list of
' ParseComponent tokens becomes an expression string, the math parser evaluates it, and the result
' is laid out as display groups followed by an equals label and a solution group. SetParseValue
' must run first: it builds ParseValue and ParseTrial and records VariableValue. CalculateSolution
' then fills SolutionValue, Solution and Answer, and SetDisplayValue builds DisplayGroups and the
' solution group. Refresh, the layout methods, Draw and Clone all use _solutionGroup, which stays
' Nothing until SetDisplayValue has run. WriteXml and ReadXml persist the strings and the token
' list in a fixed attribute order.
Option Explicit On
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports System.Globalization

Namespace Algebra
    ''' <summary>
    ''' Clone replaces every reference field with a copy from that object's own Clone, so a cloned
    ''' expression can be laid out and recoloured apart from the source.
    ''' </summary>
    Public Class EquationsDefinedVariableExpression
        Implements ICloneable
        ''' <summary>
        ''' Holds the Solution text as one non-fractional display component, drawn in the key
        ''' colour; it is rebuilt on every SetDisplayValue call.
        ''' </summary>
        Private _solutionGroup As ComponentGroup
        ''' <summary>
        ''' Line under the solution area. SetLocationLeft and SetLocationTop set its end points, and
        ''' the Adjust methods shift both ends together.
        ''' </summary>
        Private _answerLine As New XLine
        ''' <summary>
        ''' Its text is set from the resources each time AddComponents runs, and its font and size
        ''' are set in Refresh.
        ''' </summary>
        Private _equalsLabel As New XLabel
        Private _pattern As String
        ''' <summary>
        ''' Expression text with the variable's numeric value written in, ready for the parser.
        ''' </summary>
        Private _parseValue As String
        ''' <summary>
        ''' Same expression as ParseValue, but each Variable token is written as a literal "x" so
        ''' CalculateSolution can substitute trial integers.
        ''' </summary>
        Private _parseTrial As String
        ''' <summary>
        ''' Ordered tokens that every parse, display and XML method reads; ReadXml appends to this
        ''' list.
        ''' </summary>
        Private _parseComponents As New TCollection(Of ParseComponent)
        Private _displayGroups As New TCollection(Of ComponentGroup)
        Private _solutionValue As Decimal
        Private _solution As String
        Private _maxDecimalPlaces As Integer
        ''' <summary>
        ''' The defined value and any other integers found to give the same result, joined with " or
        ''' ".
        ''' </summary>
        Private _answer As String
        Private _variableLetter As String
        ''' <summary>
        ''' Set by SetParseValue from each Variable token, so with several variables the last one
        ''' wins.
        ''' </summary>
        Private _variableValue As Decimal
        ''' <summary>
        ''' Chooses the dot symbol rather than the other multiplication symbol when an operator is
        ''' displayed.
        ''' </summary>
        Private _dotForMultiplication As Boolean = True
        ''' <summary>
        ''' When set, AddComponents wraps a negative number that directly follows an operator in
        ''' parentheses.
        ''' </summary>
        Private _preventConsecutiveSymbols As Boolean

#Region "Public Properties"
        Public Property Pattern() As String
            Get
                Return _pattern
            End Get
            Set(ByVal value As String)
                _pattern = value
            End Set
        End Property
        Public Property ParseValue() As String
            Get
                Return _parseValue
            End Get
            Set(ByVal value As String)
                _parseValue = value
            End Set
        End Property
        Public Property ParseTrial() As String
            Get
                Return _parseTrial
            End Get
            Set(ByVal value As String)
                _parseTrial = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only reference: callers fill the collection in place. Only Clone swaps the
        ''' underlying field.
        ''' </summary>
        Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
            Get
                Return _parseComponents
            End Get
        End Property
        Public ReadOnly Property DisplayGroups() As TCollection(Of ComponentGroup)
            Get
                Return _displayGroups
            End Get
        End Property
        Public Property SolutionValue() As Decimal
            Get
                Return _solutionValue
            End Get
            Set(ByVal value As Decimal)
                _solutionValue = value
            End Set
        End Property
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property
        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal value As Integer)
                _maxDecimalPlaces = value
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
        Public Property VariableLetter() As String
            Get
                Return _variableLetter
            End Get
            Set(ByVal value As String)
                _variableLetter = value
            End Set
        End Property
        Public Property VariableValue() As Decimal
            Get
                Return _variableValue
            End Get
            Set(ByVal value As Decimal)
                _variableValue = value
            End Set
        End Property
        Public Property DotForMultiplication() As Boolean
            Get
                Return _dotForMultiplication
            End Get
            Set(ByVal value As Boolean)
                _dotForMultiplication = value
            End Set
        End Property
        Public Property PreventConsecutiveSymbols() As Boolean
            Get
                Return _preventConsecutiveSymbols
            End Get
            Set(ByVal value As Boolean)
                _preventConsecutiveSymbols = value
            End Set
        End Property
#End Region

#Region "Parse"
        ''' <summary>
        ''' Walks the tokens in order, appending each to both strings and inserting an implicit "*"
        ''' wherever two factors meet. Flags remember what kind of token came before. For example,
        ''' tokens "2" then Variable "3" give ParseValue "2*3" and ParseTrial "2*x". A factor that
        ''' receives a "*" clears the numeric flag, so the flag alternates. Tokens "2","3","4"
        ''' therefore give "2*34".
        ''' </summary>
        Public Sub SetParseValue()
            ' Both strings are reset so repeated calls rebuild them instead of appending to the
            ' old text.
            ParseValue = String.Empty
            ParseTrial = String.Empty
            Dim _bracketedSymbol As Boolean
            Dim _rightParenthesis As Boolean
            Dim _rightBracket As Boolean
            Dim _rightCurlyBrace As Boolean
            Dim _variableOrNumericBeforeVariable As Boolean
            For Each _parseComponent As ParseComponent In ParseComponents
                Select Case _parseComponent.ParseType
                    ' The exponent's value follows the caret directly. Setting _bracketedSymbol
                    ' makes a Variable right after it get a "*", as in "^2*x"; a number after it
                    ' gets none.
                    Case AlgebraComponentTypeEnumeration.Exponent
                        ParseValue &= "^"
                        ParseValue &= _parseComponent.Value
                        ParseTrial &= "^"
                        ParseTrial &= _parseComponent.Value
                        _bracketedSymbol = True
                        _variableOrNumericBeforeVariable = False
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                    ' Each closing token sets only its own flag. A matching opener right after it
                    ' gets a "*", as in ")(" becoming ")*(", but "](" stays as it is. A number or
                    ' variable after any closer always gets a "*".
                    Case AlgebraComponentTypeEnumeration.RightParenthesis
                        _rightParenthesis = True
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                        ParseValue &= _parseComponent.Value
                        ParseTrial &= _parseComponent.Value
                    Case AlgebraComponentTypeEnumeration.RightBracket
                        _rightBracket = True
                        _rightParenthesis = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                        ParseValue &= _parseComponent.Value
                        ParseTrial &= _parseComponent.Value
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        _rightCurlyBrace = True
                        _rightParenthesis = False
                        _rightBracket = False
                        _bracketedSymbol = False
                        ParseValue &= _parseComponent.Value
                        ParseTrial &= _parseComponent.Value
                    ' A parenthesis after ")" or after a number or variable is treated as
                    ' multiplication, so "2(" becomes "2*(".
                    Case AlgebraComponentTypeEnumeration.LeftParenthesis
                        If _rightParenthesis Or _variableOrNumericBeforeVariable Then
                            ParseValue &= "*"
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= "*"
                            ParseTrial &= _parseComponent.Value
                        Else
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= _parseComponent.Value
                        End If
                        _variableOrNumericBeforeVariable = False
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                    Case AlgebraComponentTypeEnumeration.LeftBracket
                        If _rightBracket Or _variableOrNumericBeforeVariable Then
                            ParseValue &= "*"
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= "*"
                            ParseTrial &= _parseComponent.Value
                        Else
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= _parseComponent.Value
                        End If
                        _variableOrNumericBeforeVariable = False
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If _rightCurlyBrace Or _variableOrNumericBeforeVariable Then
                            ParseValue &= "*"
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= "*"
                            ParseTrial &= _parseComponent.Value
                        Else
                            ParseValue &= _parseComponent.Value
                            ParseTrial &= _parseComponent.Value
                        End If
                        _variableOrNumericBeforeVariable = False
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                    ' VB's CType converts the text to Decimal using the current culture.
                    ' Non-numeric text throws InvalidCastException, which is not caught here.
                    Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                        If _variableOrNumericBeforeVariable Or _rightParenthesis Or _rightBracket Or _rightCurlyBrace Then
                            ParseValue &= "*"
                            ParseTrial &= "*"
                            ' Negative numbers are wrapped so the minus sign can't sit right after
                            ' "*" or "^". For example, "2" then "-3" gives "2*(-3)".
                            If CType(_parseComponent.Value, Decimal) < 0 Then
                                ParseValue &= "(" & _parseComponent.Value & ")"
                                ParseTrial &= "(" & _parseComponent.Value & ")"
                            Else
                                ParseValue &= _parseComponent.Value
                                ParseTrial &= _parseComponent.Value
                            End If
                            _variableOrNumericBeforeVariable = False
                        Else
                            If CType(_parseComponent.Value, Decimal) < 0 Then
                                ParseValue &= "(" & _parseComponent.Value & ")"
                                ParseTrial &= "(" & _parseComponent.Value & ")"
                            Else
                                ParseValue &= _parseComponent.Value
                                ParseTrial &= _parseComponent.Value
                            End If
                            _variableOrNumericBeforeVariable = True
                        End If
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                    ' ParseValue gets the variable's numeric value while ParseTrial gets "x", or
                    ' "(x)" when the value is negative. The letter is always lowercase x, whatever
                    ' VariableLetter holds, because CalculateSolution replaces exactly that
                    ' character.
                    Case AlgebraComponentTypeEnumeration.Variable
                        If _variableOrNumericBeforeVariable Or _rightParenthesis Or _rightBracket Or _rightCurlyBrace Or _bracketedSymbol Then
                            ParseValue &= "*"
                            ParseTrial &= "*"
                            If CType(_parseComponent.Value, Decimal) < 0 Then
                                ParseValue &= "(" & _parseComponent.Value & ")"
                                ParseTrial &= "(x)"
                            Else
                                ParseValue &= _parseComponent.Value
                                ParseTrial &= "x"
                            End If
                            _variableOrNumericBeforeVariable = False
                        Else
                            If CType(_parseComponent.Value, Decimal) < 0 Then
                                ParseValue &= "(" & _parseComponent.Value & ")"
                                ParseTrial &= "(x)"
                            Else
                                ParseValue &= _parseComponent.Value
                                ParseTrial &= "x"
                            End If
                            _variableOrNumericBeforeVariable = True
                        End If
                        ' Runs for every Variable token, so VariableValue ends as the last
                        ' variable's value.
                        VariableValue = CType(_parseComponent.Value, Decimal)
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                    ' Operators and any other tokens are copied verbatim, and all flags are
                    ' cleared, so nothing directly after an operator gets an implicit "*".
                    Case Else
                        ParseValue &= _parseComponent.Value
                        ParseTrial &= _parseComponent.Value
                        _variableOrNumericBeforeVariable = False
                        _rightParenthesis = False
                        _rightBracket = False
                        _rightCurlyBrace = False
                        _bracketedSymbol = False
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Evaluates ParseValue to get SolutionValue. It then tries each integer from -199 to 200
        ''' in ParseTrial and collects those that give exactly the same result. For example, a
        ''' defined value of 2 with ParseTrial "x^2" gives SolutionValue 4, and the scan finds -2,
        ''' so Answer is "2 or -2". It returns False and sets Solution to "Invalid Expression" when
        ''' the first evaluation fails. Trial values that fail are skipped silently.
        ''' </summary>
        Public Function CalculateSolution() As Boolean
            Dim _parser As New Bestcode.MathParser.MathParser
            Dim _text As String
            ' Captured before ParseValue is rewritten below. ParseTrial itself is never changed;
            ' commas are handled per trial string.
            Dim _equation As String = ParseTrial
            Dim _resultD, _solutionValueTrial As Decimal
            Dim _solutionXValueList As ArrayList
            Dim _resultValue As String
            Try
                ' This rewrites the ParseValue property itself, so the dot-separated text persists
                ' after the call.
                If _parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    ParseValue = ParseValue.Replace(",", ".")
                End If
                _parser.Expression = ParseValue
                _resultValue = _parser.ValueAsString
                ' The parser's string result is checked with Decimal.TryParse in the current
                ' culture. A non-numeric result counts as invalid, just like a thrown parser
                ' error.
                If Not Decimal.TryParse(_resultValue, _solutionValueTrial) Then
                    Solution = "Invalid Expression"
                    SolutionValue = 0D
                    Return False
                End If
                SolutionValue = _solutionValueTrial
            Catch ex As Bestcode.MathParser.ParserException
                Solution = "Invalid Expression"
                SolutionValue = 0D
                Return False
            Catch ex As OverflowException
                Solution = "Invalid Expression"
                SolutionValue = 0D
                Return False
            Catch ex As InvalidCastException
                Solution = "Invalid Expression"
                SolutionValue = 0D
                Return False
            End Try
            _text = String.Empty
            _solutionXValueList = New ArrayList
            ' The defined value always comes first in Answer.
            _solutionXValueList.Add(VariableValue)
            For X As Integer = -199 To 200
                ' Skips the defined value so it is not listed twice. This compares against the
                ' field directly rather than the property.
                If CType(X, Decimal) = _variableValue Then Continue For
                ' Negative trial values are parenthesized so "2*x" becomes "2*(-3)" and not
                ' "2*-3". Replace substitutes every lowercase x in the string.
                If X < 0 Then
                    _text = _equation.Replace("x", "(" & X & ")")
                Else
                    _text = _equation.Replace("x", X)
                End If
                If _parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    _text = _text.Replace(",", ".")
                End If
                _parser.Expression = _text
                Try
                    ' A Double outside Decimal's range, including infinity or NaN, throws
                    ' OverflowException on conversion, so that X is skipped.
                    _resultD = CType(_parser.ValueAsDouble, Decimal)
                Catch ex As Bestcode.MathParser.ParserException
                    Continue For
                Catch ex As OverflowException
                    Continue For
                End Try
                ' The comparison is exact and uses the unrounded SolutionValue, because rounding
                ' happens only after the scan.
                If _resultD = SolutionValue Then
                    _solutionXValueList.Add(X)
                    ' The list holds the defined value plus at most three matches. Reaching four
                    ' entries stops the scan.
                    If _solutionXValueList.Count > 3 Then
                        Exit For
                    End If
                End If
            Next
            Answer = String.Empty
            ' Joins the entries with " or ", with no separator after the last. For example, [2,
            ' -2] gives "2 or -2".
            For X As Integer = 0 To _solutionXValueList.Count - 1
                If X = _solutionXValueList.Count - 1 Then
                    Answer &= _solutionXValueList.Item(X).ToString()
                Else
                    Answer &= _solutionXValueList.Item(X).ToString() & " or "
                End If
            Next
            ' A trailing " or..." is added whenever four values are listed, which marks that the
            ' scan may have stopped early.
            If _solutionXValueList.Count > 3 Then
                Answer &= " or..."
            End If
            ' Rounding applies only when the value has more places than allowed. Math.Round on
            ' Decimal rounds midpoints to even, so 0.125 at 2 places becomes 0.12.
            If GetNumberOfDecimalPlaces(SolutionValue) > MaxDecimalPlaces Then
                SolutionValue = System.Math.Round(SolutionValue, MaxDecimalPlaces)
            End If
            Solution = NumberToCurrentCultureFormat(SolutionValue)
            Return True
        End Function
#End Region
#Region "Display"
        ''' <summary>
        ''' Rebuilds every display group from ParseComponents and wraps the current Solution text,
        ''' so CalculateSolution should already have set Solution.
        ''' </summary>
        Public Sub SetDisplayValue()
            _solutionGroup = New ComponentGroup
            AddDisplayComponents()
            Dim _component As New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
            _solutionGroup.NonFractionalComponents.Add(_component)
        End Sub
        ''' <summary>
        ''' Chooses between two layouts. The fraction layout is used only when some division token
        ''' directly follows a right curly brace, as in "{ 1 } / { x }". Otherwise the whole token
        ''' list becomes a single non-fractional group.
        ''' </summary>
        Public Sub AddDisplayComponents()
            Dim _index As Integer
            Dim _divisionCount As Integer
            Dim _indexes() As Integer = Nothing
            Dim _isFraction As Boolean
            Dim _displayParenthesis As Boolean
            ' Cleared so a repeated call replaces the groups instead of adding more.
            DisplayGroups.Clear()
            For X As Integer = 0 To ParseComponents.Count - 1
                Select Case ParseComponents(X).ParseType
                    Case AlgebraComponentTypeEnumeration.SymbolDivision
                        _isFraction = True
                        ' The array grows by one slot for each division token found. It stays
                        ' Nothing when there is none, which is why the later loops run only when a
                        ' flag is set.
                        ReDim Preserve _indexes(_divisionCount)
                        _indexes(_divisionCount) = X
                        _divisionCount += 1
                End Select
            Next
            If _isFraction Then
                For X As Integer = 0 To _indexes.Length - 1
                    _index = _indexes(X)
                    ' A division at index 0 has no token before it to test.
                    If _index > 0 Then
                        If ParseComponents(_index - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            _displayParenthesis = True
                            Exit For
                        End If
                    End If
                Next
            End If
            ' Each division preceded by a right curly brace is processed in turn, and each appends
            ' its own groups to DisplayGroups.
            If _displayParenthesis Then
                For X As Integer = 0 To _indexes.Length - 1
                    _index = _indexes(X)
                    If _index > 0 Then
                        If ParseComponents(_index - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            ProcessFractionalComponents(_index)
                        End If
                    End If
                Next
            Else
                ProcessNonFractionalComponents()
            End If
        End Sub
        Private Sub ProcessNonFractionalComponents()
            Dim _group As ComponentGroup
            _group = New ComponentGroup
            AddComponents(0, ParseComponents.Count - 1, _group.NonFractionalComponents)
            DisplayGroups.Add(_group)
        End Sub
        ''' <summary>
        ''' Locates the numerator between braces before the division and the denominator between
        ''' braces after it. It then adds up to three groups: tokens before the numerator's brace,
        ''' the fraction, and tokens after the denominator's brace. Trace for [2, +, {, 1, }, /, {,
        ''' x, }] with division at 5: numerator 3..3, denominator 7..7, prefix 0..1, and no suffix
        ''' because 7 is not below Count-2 (7). Indexes not found stay at the Integer default of 0.
        ''' </summary>
        Private Sub ProcessFractionalComponents(ByVal divisionIndex As Integer)
            Dim _group As ComponentGroup
            Dim _endPreStartIndex As Integer
            Dim _postStartIndex As Integer
            Dim _postEndIndex As Integer
            Dim _preStartIndex As Integer
            For X As Integer = 0 To divisionIndex - 1
                Select Case ParseComponents(X).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        ' A brace followed by another "{" is skipped, so in "{{" only the inner
                        ' brace sets the start. A later qualifying brace before the first closing
                        ' overwrites an earlier one.
                        If ParseComponents.Count - 1 < X + 1 OrElse ParseComponents(X + 1).ParseType <> AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            _preStartIndex = X + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        ' The first "}" of a run is taken, and the scan stops there, so the
                        ' numerator ends just before it.
                        If X <= 0 OrElse ParseComponents(X - 1).ParseType <> AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            _endPreStartIndex = X - 1
                            Exit For
                        End If
                End Select
            Next
            For X As Integer = divisionIndex + 1 To ParseComponents.Count - 1
                Select Case ParseComponents(X).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        ' Same rule as for the numerator, applied to the tokens after the
                        ' division.
                        If ParseComponents.Count - 1 < X + 1 OrElse ParseComponents(X + 1).ParseType <> AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            _postStartIndex = X + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If X <= 0 OrElse ParseComponents(X - 1).ParseType <> AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            _postEndIndex = X - 1
                            Exit For
                        End If
                End Select
            Next
            'Left side, non-fractional components
            If _preStartIndex >= 2 Then
                ' Subtracting 2 steps back over the opening brace at _preStartIndex-1, so the
                ' prefix ends just before it. At least one prefix token needs _preStartIndex of 2
                ' or more.
                Dim _preEndIndex As Integer = _preStartIndex - 2
                Dim _preComponentGroup As New ComponentGroup
                AddComponents(0, _preEndIndex, _preComponentGroup.NonFractionalComponents)
                DisplayGroups.Add(_preComponentGroup)
            End If
            'Fractional components
            If _preStartIndex > 0 Then
                ' The fraction is built only when a numerator start was found, since an opening
                ' brace at index 0 or none at all leaves 0.
                _group = New ComponentGroup
                AddComponents(_preStartIndex, _endPreStartIndex, _group.NumeratorComponents)
                AddComponents(_postStartIndex, _postEndIndex, _group.DenominatorComponents)
                DisplayGroups.Add(_group)
            End If
            'Right side, non-fractional components
            If _postEndIndex < (ParseComponents.Count - 2) Then
                ' Adding 2 steps over the closing brace after the denominator.
                Dim _postStartX As Integer = _postEndIndex + 2
                Dim _postEndX As Integer = ParseComponents.Count - 1
                _group = New ComponentGroup
                AddComponents(_postStartX, _postEndX, _group.NonFractionalComponents)
                DisplayGroups.Add(_group)
            End If
        End Sub
        ''' <summary>
        ''' Copies tokens from startIndex to endIndex inclusive into the given collection as display
        ''' components. An empty range adds nothing.
        ''' </summary>
        Private Sub AddComponents(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal components As TCollection(Of DisplayComponent))
            Dim _bracketed As Boolean
            For X As Integer = startIndex To endIndex
                Dim _parseComponent As ParseComponent = ParseComponents(X)
                Dim _displayComponent As DisplayComponent
                ' Skips a number whose text is exactly "1" when a Variable follows it, so "1x"
                ' shows as the letter alone. "1.0" is not matched because the test compares text.
                If Not (_parseComponent.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or _parseComponent.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal) OrElse _parseComponent.Value <> "1" OrElse X >= ParseComponents.Count - 1 OrElse ParseComponents(X + 1).ParseType <> AlgebraComponentTypeEnumeration.Variable Then
                    ' The look-back uses the whole token list, so at the start of a range it can
                    ' see a token outside that range. For example, "3", "+", "-2" shows as 3 +
                    ' (-2).
                    If PreventConsecutiveSymbols AndAlso X > 0 AndAlso (_parseComponent.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or _parseComponent.ParseType = AlgebraComponentTypeEnumeration.NumberInteger) AndAlso _parseComponent.Value.Substring(0, 1) = "-" AndAlso (ParseComponents(X - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or ParseComponents(X - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or ParseComponents(X - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or ParseComponents(X - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction) Then
                        _displayComponent = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                        components.Add(_displayComponent)
                        _bracketed = True
                    End If
                    _displayComponent = GetDisplayComponent(_parseComponent)
                    components.Add(_displayComponent)
                    If _bracketed Then
                        _displayComponent = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                        components.Add(_displayComponent)
                        _bracketed = False
                    End If
                End If
            Next
            _equalsLabel.Text = My.Resources.SymbolEquivalent
        End Sub
        ''' <summary>
        ''' Maps a token to its on-screen text. Variables show VariableLetter rather than their
        ''' numeric value, and operators use resource symbols marked as Symbol. All other tokens
        ''' show their raw Value.
        ''' </summary>
        Private Function GetDisplayComponent(ByVal component As ParseComponent) As DisplayComponent
            Dim _displayComponent As DisplayComponent
            Select Case component.ParseType
                Case AlgebraComponentTypeEnumeration.Variable
                    _displayComponent = New DisplayComponent(component.ParseType, VariableLetter)
                Case AlgebraComponentTypeEnumeration.SymbolAddition
                    _displayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                    _displayComponent.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                    _displayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                    _displayComponent.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolDivision
                    _displayComponent = New DisplayComponent(component.ParseType, GetHorizontalDivisionFormat)
                    _displayComponent.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolMultiply
                    If DotForMultiplication Then
                        _displayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                    Else
                        _displayComponent = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                    End If
                    _displayComponent.Symbol = True
                Case Else
                    _displayComponent = New DisplayComponent(component.ParseType, component.Value)
            End Select
            Return _displayComponent
        End Function
        ''' <summary>
        ''' The solution group gets keyColor and everything else gets color. The equals label is
        ''' re-measured so its Width is current before CalculateWidth or SetLocationLeft reads it.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            For Each _componentGroup As ComponentGroup In DisplayGroups
                _componentGroup.Refresh(font, color)
            Next
            _solutionGroup.Refresh(font, keyColor)
            _equalsLabel.Font = font
            _equalsLabel.Color = color
            _equalsLabel.CalculateDimensions()
        End Sub
        ''' <summary>
        ''' Sums the display groups, the equals label and the solution group. The 2-unit gaps that
        ''' SetLocationLeft inserts are not included in this sum.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            Dim _width As Integer
            For Each _group As ComponentGroup In DisplayGroups
                _width += _group.CalculateWidth()
            Next
            _width += _equalsLabel.Width
            _width += _solutionGroup.CalculateWidth()
            Return _width
        End Function
        ''' <summary>
        ''' The height returned is the tallest of the DisplayGroups.
        ''' </summary>
        Public Function CalculateHeight() As Integer
            Dim _groupHeight As Integer
            Dim _maximumHeight As Integer
            For Each _group As ComponentGroup In DisplayGroups
                _groupHeight = _group.CalculateHeight()
                If _groupHeight > _maximumHeight Then
                    _maximumHeight = _groupHeight
                End If
            Next
            _groupHeight = _solutionGroup.CalculateHeight()
            Return _maximumHeight
        End Function
        ''' <summary>
        ''' Places items left to right. Numbering width and spacing come first, then each group
        ''' followed by 2, then 2 more before the equals label and 2 after it. For example, left 10,
        ''' numberingWidth 20, spacing 5 and one group of width 40 put the group at 35 and the
        ''' equals label at 79. The answer line runs from the solution's left edge to left +
        ''' columnWidth.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
            Dim _left As Integer = left + numberingWidth + spacing
            For Each _group As ComponentGroup In DisplayGroups
                _group.SetLocationLeft(_left)
                _left += _group.Width
                _left += 2
            Next
            _left += 2
            _equalsLabel.Left = _left
            _left += _equalsLabel.Width
            _left += 2
            _solutionGroup.SetLocationLeft(_left)
            _answerLine.X1 = _left
            _answerLine.X2 = left + columnWidth
            _left += _solutionGroup.Width
        End Sub
        ''' <summary>
        ''' Every group shares the same top. The equals label copies the solution group's top after
        ''' that group is placed, and the answer line sits at the solution group's bottom.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            For Each _group As ComponentGroup In DisplayGroups
                _group.SetLocationTop(top)
            Next
            _solutionGroup.SetLocationTop(top)
            _equalsLabel.Top = _solutionGroup.Top
            _answerLine.Y1 = top + _solutionGroup.Height
            _answerLine.Y2 = top + _solutionGroup.Height
        End Sub
        ''' <summary>
        ''' Shifts every part and both line ends by the same amount, so the relative layout is kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            For Each _group As ComponentGroup In DisplayGroups
                _group.AdjustLocationLeft(leftAdjustment)
            Next
            _equalsLabel.Left += leftAdjustment
            _solutionGroup.AdjustLocationLeft(leftAdjustment)
            _answerLine.X1 += leftAdjustment
            _answerLine.X2 += leftAdjustment
        End Sub
        ''' <summary>
        ''' Same vertical shift for every part, so the answer line stays under the solution.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            For Each _group As ComponentGroup In DisplayGroups
                _group.AdjustLocationTop(topAdjustment)
            Next
            _equalsLabel.Top += topAdjustment
            _solutionGroup.AdjustLocationTop(topAdjustment)
            _answerLine.Y1 += topAdjustment
            _answerLine.Y2 += topAdjustment
        End Sub
        Public Function AcquireAnswerWidth() As Integer
            Return _solutionGroup.Width
        End Function
        ''' <summary>
        ''' Unlike RefreshKeyColor, this also recolours the solution group and the answer line.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each _class As ComponentGroup In DisplayGroups
                _class.ApplyFontColorChange(color)
            Next
            _equalsLabel.Color = color
            _solutionGroup.ApplyFontColorChange(color)
            _answerLine.Color = color
        End Sub
        ''' <summary>
        ''' Only the solution components change colour; the equals label, groups and answer line
        ''' keep their colours.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each _component As DisplayComponent In _solutionGroup.NonFractionalComponents
                _component.Color = keyColor
            Next
        End Sub
        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _answerLine.Visible = visible
        End Sub
#End Region

        ''' <summary>
        ''' MemberwiseClone copies the value fields and string references. Each reference field is
        ''' then replaced by its own Clone result so the copy does not share those objects.
        ''' _solutionGroup must already exist from SetDisplayValue.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim _expression As EquationsDefinedVariableExpression = CType(MemberwiseClone(), EquationsDefinedVariableExpression)
            _expression._parseComponents = CType(ParseComponents.Clone, TCollection(Of ParseComponent))
            _expression._displayGroups = CType(DisplayGroups.Clone, TCollection(Of ComponentGroup))
            _expression._solutionGroup = CType(_solutionGroup.Clone, ComponentGroup)
            _expression._answerLine = CType(_answerLine.Clone, XLine)
            _expression._equalsLabel = CType(_equalsLabel.Clone, XLabel)
            Return _expression
        End Function

        ''' <summary>
        ''' The equals label and answer line are always drawn, but the solution text only when
        ''' drawKey is set, so the line can appear with no answer on it.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each _group As ComponentGroup In DisplayGroups
                _group.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
            _equalsLabel.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            If drawKey Then
                _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        End Sub

        ''' <summary>
        ''' Writes an Expression element with four attributes in a fixed order, then one
        ''' ParseComponent child per token. A Nothing writer is returned unchanged.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("Expression")
                writer.WriteAttributeString("parseValue", ParseValue)
                writer.WriteAttributeString("solution", Solution)
                writer.WriteAttributeString("variableLetter", VariableLetter)
                writer.WriteAttributeString("answer", Answer)
                For X As Integer = 0 To ParseComponents.Count - 1
                    writer.WriteStartElement("ParseComponent")
                    If ParseComponents.Item(X).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                        ' The value is read with the current culture, then written with the
                        ' invariant culture so the file does not depend on the machine's locale.
                        writer.WriteAttributeString("value", CType(ParseComponents.Item(X).Value, Decimal).ToString(CultureInfo.InvariantCulture))
                    ElseIf ParseComponents.Item(X).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                        writer.WriteAttributeString("value", CType(ParseComponents.Item(X).Value, Integer).ToString(CultureInfo.InvariantCulture))
                    Else
                        writer.WriteAttributeString("value", ParseComponents.Item(X).Value)
                    End If
                    ' VB converts an enum to String as its numeric value, and ReadXml compares the
                    ' type against that numeric text.
                    writer.WriteAttributeString("type", CType(ParseComponents.Item(X).ParseType, String))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Reads attributes by position, not by name, so they must appear in the order WriteXml
        ''' writes them. Parsed tokens are appended to ParseComponents without clearing it first.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()
                ParseValue = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Solution = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                VariableLetter = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Answer = iterator.Current.Value
                ' Returns the navigator from the last attribute to its element before the iterator
                ' moves on.
                iterator.Current.MoveToParent()

                Dim _componentIterator As System.Xml.XPath.XPathNodeIterator
                Dim _componentValue As String = String.Empty
                Dim _componentType As String = String.Empty
                Dim _componentValueIterator As System.Xml.XPath.XPathNodeIterator
                Dim _parseComponent As ParseComponent
                ' Advances the caller's iterator, so its position differs after this call.
                iterator.MoveNext()
                _componentValueIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                If _componentValueIterator.Count > 0 Then
                    While _componentValueIterator.MoveNext
                        _componentIterator = _componentValueIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        ' Component attributes are also read by position: value first, then type.
                        _componentIterator.Current.MoveToFirstAttribute()
                        _componentValue = _componentIterator.Current.Value
                        _componentIterator.Current.MoveToNextAttribute()
                        _componentType = _componentIterator.Current.Value
                        _parseComponent = New ParseComponent
                        ' Values stored with type text "1" are normalized through
                        ' DecimalStringToInvariantDecimal, and CStr then formats the result in the
                        ' current culture.
                        If _componentType = "1" Then
                            _parseComponent.Value = CStr(DecimalStringToInvariantDecimal(_componentValue))
                        Else
                            _parseComponent.Value = _componentValue
                        End If
                        ' The numeric type text converts straight to the enum; non-numeric text
                        ' throws InvalidCastException.
                        _parseComponent.ParseType = CType(_componentType, AlgebraComponentTypeEnumeration)
                        ParseComponents.Add(_parseComponent)
                    End While
                End If
            End If
        End Sub
    End Class
End Namespace
