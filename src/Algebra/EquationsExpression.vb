' Turns a token list, in which every Variable component stands for the same unknown, into an
' evaluable expression. It evaluates that expression with the Bestcode MathParser to get the
' equation's other side, then looks for other integer values of the unknown that give the same
' result. It also lays the equation out as display groups beside a solution group and an answer
' group. The expected call order is: fill ParseComponents, call SetParseValue, then
' CalculateSolution, then SetDisplayValue. SetDisplayValue must come before Refresh, the measuring
' and placement methods, Clone and Draw, because those dereference the solution and answer groups
' it creates. WriteXml and ReadXml persist the header values and raw components by attribute
' position, so their order must stay in step.
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Components
Imports System.Drawing.Drawing2D

Namespace Algebra
    Public Class EquationsExpression
        Implements ICloneable

#Region " Private variables "
        ''' <summary>
        ''' Holds "=" and the solution text in the order VariableSide picks. It stays Nothing until
        ''' SetDisplayValue runs.
        ''' </summary>
        Private _solutionGroup As ComponentGroup
        ''' <summary>
        ''' Holds the single "letter = answer" component, which Refresh colors with the key color
        ''' and Draw shows only when asked for the key.
        ''' </summary>
        Private _answerGroup As ComponentGroup
        ''' <summary>
        ''' Line running from the answer group's left edge to the column's right edge at the bottom
        ''' of the answer group. Draw passes it to XLine.Draw whether or not the key is drawn;
        ''' SetAnswerLineVisibility sets its Visible flag.
        ''' </summary>
        Private _answerLine As New XLine
        Private _pattern As String
        ''' <summary>
        ''' Evaluable text in which each Variable component contributes its numeric value;
        ''' SetParseValue builds it and CalculateSolution evaluates it.
        ''' </summary>
        Private _parseValue As String
        ''' <summary>
        ''' Same text as _parseValue except that each Variable contributes the letter x, so
        ''' CalculateSolution can substitute trial integers for it.
        ''' </summary>
        Private _parseTrial As String
        ''' <summary>
        ''' Token sequence from which both the evaluable strings and the display groups are derived.
        ''' </summary>
        Private _parseComponents As New TCollection(Of ParseComponent)
        ''' <summary>
        ''' Cleared and refilled by AddDisplayComponents: one group for a plain expression, or
        ''' prefix, fraction and suffix groups when a curly-braced fraction is present.
        ''' </summary>
        Private _displayGroups As New TCollection(Of ComponentGroup)
        ''' <summary>
        ''' Evaluated value of the expression; it is rounded to _maxDecimalPlaces only after the
        ''' trial search has compared against the unrounded value.
        ''' </summary>
        Private _solutionValue As Decimal
        Private _solution As String
        Private _maxDecimalPlaces As Integer
        ''' <summary>
        ''' Every value of the variable found to reproduce the solution, joined with " or ".
        ''' </summary>
        Private _answer As String
        ''' <summary>
        ''' Compared against VariableSideEnumeration to put the solution before or after the
        ''' expression; any other value leaves the solution group empty and DisplayGroups unrebuilt.
        ''' </summary>
        Private _variableSide As Integer
        ''' <summary>
        ''' Shown in place of the variable's numeric value and at the start of the answer text.
        ''' </summary>
        Private _variableLetter As String
        ''' <summary>
        ''' Numeric value of the last Variable component seen by SetParseValue; it is always listed
        ''' first in Answer and skipped during the trial search.
        ''' </summary>
        Private _variableValue As Decimal
        ''' <summary>
        ''' Chooses between the dot and the cross multiplication symbol from resources; defaults to
        ''' the dot.
        ''' </summary>
        Private _dotForMultiplication As Boolean = True
        ''' <summary>
        ''' When set, a negative number directly after an add, subtract, multiply or division symbol
        ''' is displayed inside parentheses.
        ''' </summary>
        Private _preventConsecutiveSymbols As Boolean
#End Region

#Region " Properties "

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
        ''' Returned by reference: callers fill this collection directly, and ReadXml appends to it
        ''' without clearing.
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
        Public Property VariableSide() As Integer
            Get
                Return _variableSide
            End Get
            Set(ByVal value As Integer)
                _variableSide = value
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

#Region " Public Methods "
        ''' <summary>
        ''' Walks ParseComponents once and appends each token to both strings, inserting an explicit
        ''' "*" where two terms sit side by side and wrapping negative numbers in parentheses. Five
        ''' flags remember the kind of the previous token. Example: components 2, Variable 3, +, 1
        ''' give ParseValue "2*3+1" and ParseTrial "2*x+1"; Variable 3 followed by Exponent 2 gives
        ''' "3^2" and "x^2".
        ''' </summary>
        Public Sub SetParseValue()
            ' Both strings start over, so calling this again after editing the components rebuilds
            ' them instead of appending.
            ParseValue = String.Empty
            ParseTrial = String.Empty

            Dim previousIsExponent As Boolean
            Dim previousIsRightParenthesis As Boolean
            Dim previousIsRightBracket As Boolean
            Dim previousIsRightCurlyBrace As Boolean
            Dim previousIsNumOrVariable As Boolean

            For Each component As ParseComponent In ParseComponents
                Select Case component.ParseType
                    ' The exponent value follows the caret directly. After an exponent, only a
                    ' following Variable gets an implicit "*", because the number and grouping
                    ' cases do not test previousIsExponent.
                    Case AlgebraComponentTypeEnumeration.Exponent
                        ParseValue += "^"
                        ParseValue += component.Value
                        ParseTrial += "^"
                        ParseTrial += component.Value
                        previousIsExponent = True
                        previousIsNumOrVariable = False
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                    Case AlgebraComponentTypeEnumeration.RightParenthesis
                        previousIsRightParenthesis = True
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                        ParseValue += component.Value
                        ParseTrial += component.Value
                    Case AlgebraComponentTypeEnumeration.RightBracket
                        previousIsRightBracket = True
                        previousIsRightParenthesis = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                        ParseValue += component.Value
                        ParseTrial += component.Value
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        previousIsRightCurlyBrace = True
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsExponent = False
                        ParseValue += component.Value
                        ParseTrial += component.Value
                    Case AlgebraComponentTypeEnumeration.LeftParenthesis
                        ' Each opening symbol tests its own closing type and
                        ' previousIsNumOrVariable, so ")(" becomes ")*(" and "3(" becomes "3*(";
                        ' the closing cases leave previousIsNumOrVariable unchanged.
                        If previousIsRightParenthesis Or previousIsNumOrVariable Then
                            ParseValue += "*"
                            ParseValue += component.Value
                            ParseTrial += "*"
                            ParseTrial += component.Value
                        Else
                            ParseValue += component.Value
                            ParseTrial += component.Value
                        End If
                        previousIsNumOrVariable = False
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                    Case AlgebraComponentTypeEnumeration.LeftBracket
                        If previousIsRightBracket Or previousIsNumOrVariable Then
                            ParseValue += "*"
                            ParseValue += component.Value
                            ParseTrial += "*"
                            ParseTrial += component.Value
                        Else
                            ParseValue += component.Value
                            ParseTrial += component.Value
                        End If
                        previousIsNumOrVariable = False
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If previousIsRightCurlyBrace Or previousIsNumOrVariable Then
                            ParseValue += "*"
                            ParseValue += component.Value
                            ParseTrial += "*"
                            ParseTrial += component.Value
                        Else
                            ParseValue += component.Value
                            ParseTrial += component.Value
                        End If
                        previousIsNumOrVariable = False
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                    Case AlgebraComponentTypeEnumeration.NumberInteger, AlgebraComponentTypeEnumeration.NumberDecimal
                        If previousIsNumOrVariable Or previousIsRightParenthesis Or previousIsRightBracket Or previousIsRightCurlyBrace Then
                            ParseValue += "*"
                            ParseTrial += "*"
                            ' CDec parses Value in the current culture and throws if it is not
                            ' numeric. A negative number is parenthesized so it stays one operand,
                            ' e.g. 2 followed by -3 gives "2*(-3)".
                            If CDec(component.Value) < 0 Then
                                ParseValue += "(" + component.Value + ")"
                                ParseTrial += "(" + component.Value + ")"
                            Else
                                ParseValue += component.Value
                                ParseTrial += component.Value
                            End If
                            previousIsNumOrVariable = False
                        Else
                            If CDec(component.Value) < 0 Then
                                ParseValue += "(" + component.Value + ")"
                                ParseTrial += "(" + component.Value + ")"
                            Else
                                ParseValue += component.Value
                                ParseTrial += component.Value
                            End If
                            previousIsNumOrVariable = True
                        End If
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                    Case AlgebraComponentTypeEnumeration.Variable
                        ' Unlike numbers, a Variable also gets a "*" after an exponent, so
                        ' Exponent 2 followed by Variable 5 gives "^2*5" in ParseValue and "^2*x"
                        ' in ParseTrial.
                        If previousIsNumOrVariable Or previousIsRightParenthesis Or previousIsRightBracket Or previousIsRightCurlyBrace Or previousIsExponent Then
                            ParseValue += "*"
                            ParseTrial += "*"
                            If CDec(component.Value) < 0 Then
                                ParseValue += "(" + component.Value + ")"
                                ' A negative variable keeps its parentheses as "(x)", so a trial
                                ' value of -4 later produces "((-4))".
                                ParseTrial += "(x)"
                            Else
                                ParseValue += component.Value
                                ParseTrial += "x"
                            End If
                            previousIsNumOrVariable = False
                        Else
                            If CDec(component.Value) < 0 Then
                                ParseValue += "(" + component.Value + ")"
                                ParseTrial += "(x)"
                            Else
                                ParseValue += component.Value
                                ParseTrial += "x"
                            End If
                            previousIsNumOrVariable = True
                        End If
                        ' Each Variable overwrites this, so with several Variable components the
                        ' last one's value is what CalculateSolution lists first and skips.
                        VariableValue = CDec(component.Value)
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                    ' Operators and all other tokens are copied verbatim and clear every flag, so
                    ' no "*" is inserted after them.
                    Case Else
                        ParseValue += component.Value
                        ParseTrial += component.Value
                        previousIsNumOrVariable = False
                        previousIsRightParenthesis = False
                        previousIsRightBracket = False
                        previousIsRightCurlyBrace = False
                        previousIsExponent = False
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns False and sets Solution to "Invalid Expression" when the parser rejects
        ''' ParseValue, overflows, or returns text that does not parse as Decimal. Otherwise it
        ''' substitutes each integer from -199 to 200 for x in ParseTrial and collects those whose
        ''' result equals SolutionValue. It then builds Answer and the rounded, culture-formatted
        ''' Solution. SetParseValue must have run first.
        ''' </summary>
        Public Function CalculateSolution() As Boolean
            Dim mp As New Bestcode.MathParser.MathParser
            Dim value As String
            Dim pv As String = ParseTrial
            Dim result As Decimal
            Dim successValues As ArrayList
            Try
                If mp.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    ParseValue = ParseValue.Replace(",", ".")
                End If
                mp.Expression = ParseValue
                ' The result is read as text and parsed with Decimal.TryParse under the current
                ' culture, so a non-numeric or out-of-range result counts as invalid instead of
                ' throwing.
                Dim s As String = mp.ValueAsString
                Dim dSolutionValue As Decimal
                If Not Decimal.TryParse(s, dSolutionValue) Then
                    Solution = "Invalid Expression"
                    SolutionValue = 0
                    Return False
                End If
                SolutionValue = dSolutionValue
            Catch mpe As Bestcode.MathParser.ParserException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            Catch oe As OverflowException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            Catch ice As InvalidCastException
                Solution = "Invalid Expression"
                SolutionValue = 0
                Return False
            End Try

            value = String.Empty
            successValues = New ArrayList
            ' The variable's own value is always the first answer, whether or not it is an
            ' integer.
            successValues.Add(VariableValue)

            ' Tries the 400 integers from -199 to 200, skipping the variable's own value so it is
            ' not listed twice. Matching is exact Decimal equality with the unrounded
            ' SolutionValue. Example: for x^2 with x = 3 the solution is 9; only i = -3 also gives
            ' 9, so Answer becomes "3 or -3".
            For i As Integer = -199 To 200
                If CDec(i) = _variableValue Then Continue For
                If i < 0 Then
                    ' Negative trial values are parenthesized so they stay one operand, e.g. "x^2"
                    ' becomes "(-3)^2"; every x character in the trial text is replaced.
                    value = pv.Replace("x", "(" + CStr(i) + ")")
                Else
                    value = pv.Replace("x", CStr(i))
                End If
                If mp.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    value = value.Replace(",", ".")
                End If
                mp.Expression = value
                ' A trial value that the parser rejects, or whose result overflows Decimal, is
                ' skipped and the search continues.
                Try
                    result = CDec(mp.ValueAsDouble)
                Catch mpe As Bestcode.MathParser.ParserException
                    Continue For
                Catch oe As OverflowException
                    Continue For
                End Try
                If result = SolutionValue Then
                    successValues.Add(i)
                    ' The search stops once four values are held: the variable's value plus three
                    ' matches. The count check below then appends " or...". Example: Variable 4,
                    ' *, 0 gives 0 for every trial, so Answer is "4 or -199 or -198 or -197
                    ' or...".
                    If successValues.Count > 3 Then
                        Exit For
                    End If
                End If
            Next

            Answer = String.Empty
            ' Joins the values with " or " and adds no separator after the last one; successValues
            ' always holds at least one item, so Answer is not empty here.
            For lcv As Integer = 0 To successValues.Count - 1
                If lcv = successValues.Count - 1 Then
                    Answer += successValues(lcv).ToString
                Else
                    Answer += successValues(lcv).ToString() + " or "
                End If
            Next
            If successValues.Count > 3 Then
                Answer += " or..."
            End If

            ' Rounding comes after the trial search so matches are judged at full precision. For
            ' example, 2.345 with MaxDecimalPlaces 2 becomes 2.35, because midpoints round away
            ' from zero.
            If ZallaLor.MathResourceStudio.Math.Utilities.GetNumberOfDecimalPlaces(SolutionValue) > MaxDecimalPlaces Then
                SolutionValue = System.Math.Round(SolutionValue, MaxDecimalPlaces, MidpointRounding.AwayFromZero)
            End If
            Solution = ZallaLor.MathResourceStudio.Math.Utilities.NumberToCurrentCultureFormat(SolutionValue)
            Return True
        End Function

        ''' <summary>
        ''' Creates fresh solution and answer groups and, for either known side, rebuilds
        ''' DisplayGroups through AddDisplayComponents. LeftSide yields "= solution" and RightSide
        ''' yields "solution =". Run it after CalculateSolution so that Solution and Answer hold
        ''' current values.
        ''' </summary>
        Public Sub SetDisplayValue()
            _solutionGroup = New ComponentGroup
            _answerGroup = New ComponentGroup

            Select Case VariableSide
                Case VariableSideEnumeration.LeftSide 'Expression = solution
                    AddDisplayComponents()
                    Dim dc As New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                    dc.Symbol = True
                    _solutionGroup.NonFractionalComponents.Add(dc)
                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                    _solutionGroup.NonFractionalComponents.Add(dc)
                Case VariableSideEnumeration.RightSide 'Solution = expression
                    Dim dc As New DisplayComponent(AlgebraComponentTypeEnumeration.Solution, Solution)
                    _solutionGroup.NonFractionalComponents.Add(dc)
                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.SymbolEquivalent, "=")
                    dc.Symbol = True
                    _solutionGroup.NonFractionalComponents.Add(dc)
                    AddDisplayComponents()
            End Select
            ' The answer text is prefixed with the variable letter, e.g. "x = 3 or -3".
            Dim d As New DisplayComponent(AlgebraComponentTypeEnumeration.Answer, VariableLetter + " = " + Answer)
            _answerGroup.NonFractionalComponents.Add(d)
        End Sub

        ''' <summary>
        ''' Clears DisplayGroups and first locates every division symbol. The fractional path is
        ''' used only when at least one division is immediately preceded by a closing curly brace,
        ''' and then only those divisions become fractions. Any other expression, including one with
        ''' plain divisions, becomes a single group in which division is shown with the symbol from
        ''' GetHorizontalDivisionFormat.
        ''' </summary>
        Public Sub AddDisplayComponents()
            Dim counter As Integer
            Dim divIndex As Integer
            Dim divIndexes() As Integer = Nothing
            Dim hasFraction As Boolean
            Dim hasCurlySeparatedFraction As Boolean

            DisplayGroups.Clear()
            For i As Integer = 0 To ParseComponents.Count - 1
                If ParseComponents(i).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Then
                    hasFraction = True
                    ' ReDim Preserve grows the index array by one slot per division. The array
                    ' stays Nothing when there are none, which is why it is read only when
                    ' hasFraction is set.
                    ReDim Preserve divIndexes(counter)
                    divIndexes(counter) = i
                    counter += 1
                End If
            Next

            If hasFraction Then
                For x As Integer = 0 To divIndexes.Length - 1
                    divIndex = divIndexes(x)
                    If divIndex > 0 Then
                        If ParseComponents(divIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            hasCurlySeparatedFraction = True
                            Exit For
                        End If
                    End If
                Next
            End If

            If hasCurlySeparatedFraction Then
                ' Each qualifying division calls ProcessFractionalComponents, which adds its own
                ' prefix, fraction and suffix groups to DisplayGroups.
                For x As Integer = 0 To divIndexes.Length - 1
                    divIndex = divIndexes(x)
                    If divIndex > 0 Then
                        If ParseComponents(divIndex - 1).ParseType = AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            ProcessFractionalComponents(divIndex)
                        End If
                    End If
                Next
            Else
                ProcessNonFractionalComponents()
            End If
        End Sub

        Private Sub ProcessNonFractionalComponents()
            Dim cg As New ComponentGroup
            AddComponents(0, ParseComponents.Count - 1, cg.NonFractionalComponents)
            DisplayGroups.Add(cg)
        End Sub

        ''' <summary>
        ''' Finds the curly-braced numerator before divisionIndex and the denominator after it, then
        ''' adds up to three groups: the plain components before the numerator's opening brace, a
        ''' fraction group, and the plain components after the denominator's closing brace. The
        ''' braces and division symbol are never added. Example: 2 + { x } / { 3 } + 1, with indices
        ''' 0 to 10 and the division at 5, gives numerator 3..3, denominator 7..7, prefix 0..1 and
        ''' suffix 9..10.
        ''' </summary>
        Private Sub ProcessFractionalComponents(ByVal divisionIndex As Integer)
            Dim numeratorEnding As Integer
            Dim numeratorBeginning As Integer
            Dim denominatorBeginning As Integer
            Dim denominatorEnding As Integer

            ' Each opening brace not followed by another opening brace moves the numerator start
            ' past it, so with "{{" the inner brace is used. The first closing brace not preceded
            ' by another closing brace ends the numerator just before it and stops the scan.
            For i As Integer = 0 To divisionIndex - 1
                Select Case ParseComponents(i).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If ParseComponents.Count - 1 < i + 1 OrElse ParseComponents(i + 1).ParseType <> AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            numeratorBeginning = i + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If i <= 0 OrElse ParseComponents(i - 1).ParseType <> AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            numeratorEnding = i - 1
                            Exit For
                        End If
                End Select
            Next

            ' Same scan for the denominator, starting just after the division symbol.
            For i As Integer = divisionIndex + 1 To ParseComponents.Count - 1
                Select Case ParseComponents(i).ParseType
                    Case AlgebraComponentTypeEnumeration.LeftCurlyBrace
                        If ParseComponents.Count - 1 < i + 1 OrElse ParseComponents(i + 1).ParseType <> AlgebraComponentTypeEnumeration.LeftCurlyBrace Then
                            denominatorBeginning = i + 1
                        End If
                    Case AlgebraComponentTypeEnumeration.RightCurlyBrace
                        If i <= 0 OrElse ParseComponents(i - 1).ParseType <> AlgebraComponentTypeEnumeration.RightCurlyBrace Then
                            denominatorEnding = i - 1
                            Exit For
                        End If
                End Select
            Next

            Dim cg As ComponentGroup
            Dim startIndex As Integer
            Dim endIndex As Integer
            ' Subtracting 2 skips the opening brace; a start of 0 or 1 means nothing precedes that
            ' brace.
            If numeratorBeginning >= 2 Then
                startIndex = 0
                endIndex = numeratorBeginning - 2
                cg = New ComponentGroup
                AddComponents(startIndex, endIndex, cg.NonFractionalComponents)
                DisplayGroups.Add(cg)
            End If
            ' A numeratorBeginning of 0 means no opening brace was found, so no fraction group is
            ' made.
            If numeratorBeginning > 0 Then
                cg = New ComponentGroup
                AddComponents(numeratorBeginning, numeratorEnding, cg.NumeratorComponents)
                AddComponents(denominatorBeginning, denominatorEnding, cg.DenominatorComponents)
                DisplayGroups.Add(cg)
            End If
            ' Adding 2 skips the closing brace; a suffix exists only when at least one component
            ' follows that brace.
            If denominatorEnding < ParseComponents.Count - 2 Then
                startIndex = denominatorEnding + 2
                endIndex = ParseComponents.Count - 1
                cg = New ComponentGroup
                AddComponents(startIndex, endIndex, cg.NonFractionalComponents)
                DisplayGroups.Add(cg)
            End If
        End Sub

        ''' <summary>
        ''' Converts ParseComponents from startIndex to endIndex inclusive into display components
        ''' and appends them to the given collection; a range whose end is below its start adds
        ''' nothing.
        ''' </summary>
        Private Sub AddComponents(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal components As TCollection(Of DisplayComponent))
            Dim dc As DisplayComponent
            For i As Integer = startIndex To endIndex
                Dim pc As ParseComponent = ParseComponents(i)
                ' A coefficient written exactly "1" directly before a Variable is hidden, so the
                ' variable shows alone; values such as "1.0" or "-1" are still shown.
                If (pc.ParseType = AlgebraComponentTypeEnumeration.NumberInteger Or pc.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal) AndAlso pc.Value = "1" AndAlso i < ParseComponents.Count - 1 AndAlso ParseComponents(i + 1).ParseType = AlgebraComponentTypeEnumeration.Variable Then
                    'This is a 1 coefficient
                    Continue For
                End If
                ' A local declared inside a VB loop without an initializer keeps its value across
                ' iterations, which is why the flag is cleared explicitly after the closing
                ' parenthesis is added.
                Dim parenthesized As Boolean
                ' Example with the option on: 2, +, -3 displays as 2 + (-3). The test looks only
                ' at the first character of Value.
                If PreventConsecutiveSymbols AndAlso i > 0 AndAlso (pc.ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Or pc.ParseType = AlgebraComponentTypeEnumeration.NumberInteger) AndAlso pc.Value.Substring(0, 1) = "-" AndAlso (ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolAddition Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolDivision Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolMultiply Or ParseComponents(i - 1).ParseType = AlgebraComponentTypeEnumeration.SymbolSubtraction) Then
                    'This is a number that should be negative following a symbol operator.
                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, "(")
                    components.Add(dc)
                    parenthesized = True
                End If
                dc = GetDisplayComponent(pc)
                components.Add(dc)
                If parenthesized Then
                    dc = New DisplayComponent(AlgebraComponentTypeEnumeration.RightParenthesis, ")")
                    components.Add(dc)
                    parenthesized = False
                End If
            Next
        End Sub

        ''' <summary>
        ''' Maps a parse component to its on-screen form. The variable shows VariableLetter rather
        ''' than its numeric value, and operators take their text from resources or
        ''' GetHorizontalDivisionFormat and are flagged as symbols. Everything else shows its Value
        ''' unchanged.
        ''' </summary>
        Private Function GetDisplayComponent(ByVal component As ParseComponent) As DisplayComponent
            Dim dc As DisplayComponent

            Select Case component.ParseType
                Case AlgebraComponentTypeEnumeration.Variable
                    dc = New DisplayComponent(component.ParseType, VariableLetter)
                Case AlgebraComponentTypeEnumeration.SymbolAddition
                    dc = New DisplayComponent(component.ParseType, My.Resources.SymbolAddition)
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolSubtraction
                    dc = New DisplayComponent(component.ParseType, My.Resources.SymbolSubtraction)
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolDivision
                    dc = New DisplayComponent(component.ParseType, Math.Utilities.GetHorizontalDivisionFormat)
                    dc.Symbol = True
                Case AlgebraComponentTypeEnumeration.SymbolMultiply
                    If DotForMultiplication Then
                        dc = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplicationDot)
                    Else
                        dc = New DisplayComponent(component.ParseType, My.Resources.SymbolMultiplication)
                    End If
                    dc.Symbol = True
                Case Else
                    dc = New DisplayComponent(component.ParseType, component.Value)
            End Select

            Return dc
        End Function

        ''' <summary>
        ''' Applies the font and color to every group, using keyColor only for the answer group.
        ''' </summary>
        Public Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            For Each c As ComponentGroup In DisplayGroups
                c.Refresh(font, color)
            Next
            _solutionGroup.Refresh(font, color)
            _answerGroup.Refresh(font, keyColor)
        End Sub

        ''' <summary>
        ''' Plain sum of all group widths; the 2-unit gaps after display groups and the 10-unit gap
        ''' before the answer that SetLocationLeft adds are not included.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            Dim pw As Integer
            For Each pg As ComponentGroup In DisplayGroups
                pw += pg.CalculateWidth
            Next
            pw += _solutionGroup.CalculateWidth
            pw += _answerGroup.CalculateWidth
            Return pw
        End Function

        ''' <summary>
        ''' Returns the height of the tallest display group.
        ''' </summary>
        Public Function CalculateHeight() As Integer
            Dim itemHeight As Integer
            Dim maxHeight As Integer
            For Each pg As ComponentGroup In DisplayGroups
                itemHeight = pg.CalculateHeight
                If itemHeight > maxHeight Then
                    maxHeight = itemHeight
                End If
            Next
            itemHeight = _solutionGroup.CalculateHeight
            itemHeight = _answerGroup.CalculateHeight
            Return maxHeight
        End Function

        ''' <summary>
        ''' Places groups left to right, starting after the numbering column and spacing, with 2
        ''' units after each display group and 10 units before the answer. The answer line runs from
        ''' the answer's left edge to left + columnWidth. Example: left 0, numbering 20, spacing 5,
        ''' LeftSide, display groups 30 and 40 wide, solution 15 wide: groups at 25 and 57, solution
        ''' at 99, answer at 124.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Integer, ByVal numberingWidth As Integer, ByVal spacing As Integer, ByVal columnWidth As Integer)
            Dim currentLeft As Integer = left + numberingWidth + spacing
            Select Case VariableSide
                Case VariableSideEnumeration.LeftSide
                    For Each pg As ComponentGroup In DisplayGroups
                        pg.SetLocationLeft(currentLeft)
                        currentLeft += pg.Width
                        currentLeft += 2
                    Next
                    _solutionGroup.SetLocationLeft(currentLeft)
                    currentLeft += _solutionGroup.Width
                ' RightSide puts the solution first, with no gap between it and the first display
                ' group.
                Case VariableSideEnumeration.RightSide
                    _solutionGroup.SetLocationLeft(currentLeft)
                    currentLeft += _solutionGroup.Width
                    For Each pg As ComponentGroup In DisplayGroups
                        pg.SetLocationLeft(currentLeft)
                        currentLeft += pg.Width
                        currentLeft += 2
                    Next
            End Select
            currentLeft += 10
            _answerGroup.SetLocationLeft(currentLeft)
            _answerLine.X1 = currentLeft
            _answerLine.X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' All groups share one top; the answer line is placed using the answer group's current
        ''' Height, so it sits under the answer.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            For Each pg As ComponentGroup In DisplayGroups
                pg.SetLocationTop(top)
            Next
            _solutionGroup.SetLocationTop(top)
            _answerGroup.SetLocationTop(top)
            _answerLine.Y1 = top + _answerGroup.Height
            _answerLine.Y2 = top + _answerGroup.Height
        End Sub

        ''' <summary>
        ''' Shifts every placed element, the line included, by the same amount so relative positions
        ''' are kept.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            For Each pg As ComponentGroup In DisplayGroups
                pg.AdjustLocationLeft(leftAdjustment)
            Next
            _solutionGroup.AdjustLocationLeft(leftAdjustment)
            _answerGroup.AdjustLocationLeft(leftAdjustment)
            _answerLine.X1 += leftAdjustment
            _answerLine.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving both line ends together so the line
        ''' stays horizontal.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            For Each pg As ComponentGroup In DisplayGroups
                pg.AdjustLocationTop(topAdjustment)
            Next
            _solutionGroup.AdjustLocationTop(topAdjustment)
            _answerGroup.AdjustLocationTop(topAdjustment)
            _answerLine.Y1 += topAdjustment
            _answerLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' Width of the answer group alone, not counting the answer line.
        ''' </summary>
        Public Function AcquireAnswerWidth() As Integer
            Return _answerGroup.Width
        End Function

        ''' <summary>
        ''' Sets one color on everything, including the answer group and line, replacing the key
        ''' color until RefreshKeyColor applies it again.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each pg As ComponentGroup In DisplayGroups
                pg.ApplyFontColorChange(color)
            Next
            _solutionGroup.ApplyFontColorChange(color)
            _answerGroup.ApplyFontColorChange(color)
            _answerLine.Color = color
        End Sub

        ''' <summary>
        ''' Recolors only the answer components; the answer line keeps its color.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each dc As DisplayComponent In _answerGroup.NonFractionalComponents
                dc.Color = keyColor
            Next
        End Sub

        Public Sub SetAnswerLineVisibility(ByVal visible As Boolean)
            _answerLine.Visible = visible
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the value and string fields. The collections, groups and line are
        ''' then replaced with their own Clone results, so the copy gets separate objects instead of
        ''' sharing these references. The group Clone calls require SetDisplayValue to have run.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ee As EquationsExpression = CType(MemberwiseClone(), EquationsExpression)
            ee._parseComponents = CType(ParseComponents.Clone, TCollection(Of ParseComponent))
            ee._displayGroups = CType(DisplayGroups.Clone, TCollection(Of ComponentGroup))
            ee._solutionGroup = CType(_solutionGroup.Clone, ComponentGroup)
            ee._answerGroup = CType(_answerGroup.Clone, ComponentGroup)
            ee._answerLine = CType(_answerLine.Clone, XLine)
            Return ee
        End Function

        ''' <summary>
        ''' Draws the display groups, the solution group and the answer line on every call; the
        ''' answer group is drawn only when drawKey is True.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As StringFormat, ByVal drawKey As Boolean)
            For Each pg As ComponentGroup In DisplayGroups
                pg.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            Next
            _solutionGroup.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            _answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            If drawKey Then
                _answerGroup.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
            End If
        End Sub

        ''' <summary>
        ''' Writes one Expression element with five attributes and one ParseComponent child per
        ''' component. Returns the writer, or Nothing when given Nothing. ReadXml reads these
        ''' attributes by position, so their order here must not change.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then
                Return writer
            End If
            writer.WriteStartElement("Expression")
            writer.WriteAttributeString("parseValue", ParseValue)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteAttributeString("variableLetter", VariableLetter)
            writer.WriteAttributeString("variableSide", CStr(VariableSide))
            writer.WriteAttributeString("answer", Answer)

            For x As Integer = 0 To ParseComponents.Count - 1
                writer.WriteStartElement("ParseComponent")
                ' Numeric values are parsed with CDec or CInt in the current culture and written
                ' in the invariant culture, so saved files do not depend on the saving machine's
                ' decimal separator.
                If ParseComponents(x).ParseType = AlgebraComponentTypeEnumeration.NumberDecimal Then
                    writer.WriteAttributeString("value", CDec(ParseComponents(x).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                ElseIf ParseComponents(x).ParseType = AlgebraComponentTypeEnumeration.NumberInteger Then
                    writer.WriteAttributeString("value", CInt(ParseComponents(x).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                Else
                    writer.WriteAttributeString("value", ParseComponents(x).Value)
                End If
                ' The type is stored as the enumeration's integer value, which ReadXml casts back.
                writer.WriteAttributeString("type", CStr(CInt(ParseComponents(x).ParseType)))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Restores the header attributes by position (parseValue, solution, variableLetter,
        ''' variableSide, answer). It then reads each component's value and type attributes, also by
        ''' position, and appends new components to ParseComponents without clearing it. ParseTrial
        ''' and VariableValue are not restored, so SetParseValue must run again before
        ''' CalculateSolution.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Return
            End If
            iterator.Current.MoveToFirstAttribute()
            ParseValue = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            VariableLetter = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            VariableSide = Math.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value

            iterator.Current.MoveToParent()

            Dim value As String = String.Empty
            Dim type As String = String.Empty
            iterator.MoveNext()
            Dim iteratorParseComponents As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If iteratorParseComponents.Count > 0 Then
                Dim iteratorParseComponent As System.Xml.XPath.XPathNodeIterator
                Dim parseComponent As ParseComponent
                Do While iteratorParseComponents.MoveNext
                    iteratorParseComponent = iteratorParseComponents.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    iteratorParseComponent.Current.MoveToFirstAttribute()
                    value = iteratorParseComponent.Current.Value
                    iteratorParseComponent.Current.MoveToNextAttribute()
                    type = iteratorParseComponent.Current.Value
                    parseComponent = New ParseComponent
                    ' For type code "1" the text passes through DecimalStringToInvariantDecimal
                    ' and then CStr, which formats in the current culture, matching how
                    ' SetParseValue reads values with CDec.
                    If type = "1" Then
                        parseComponent.Value = CStr(Math.Utilities.DecimalStringToInvariantDecimal(value))
                    Else
                        parseComponent.Value = value
                    End If
                    parseComponent.ParseType = CType(CInt(type), AlgebraComponentTypeEnumeration)
                    ParseComponents.Add(parseComponent)
                Loop
            End If
        End Sub
#End Region

    End Class
End Namespace
