' Holds an arithmetic expression as parse components, turns them into a parser string with implied
' multiplication, evaluates it with Bestcode's MathParser and builds display components ending in
' "=" and the solution. The usual order is AddParseComponents or ReadXml, then Process
' (SetParseValue, CalculateSolution), then SetDisplayValue, then Refresh to measure, and then the
' layout methods, which place the components left to right. The solution component gets the key
' color, is drawn only when drawKey is set, and positions the exercise's answer line. WriteXml and
' ReadXml round-trip the parse components through value and type attributes.
Namespace AdvancedOps
    Public Class MultipleOperationsExpression
        Implements ICloneable

        Private _pattern As String
        Private _parseValue As String
        Private _displayValue As String
        ''' <summary>
        ''' Components as entered; the source for ParseValue, the display and XML.
        ''' </summary>
        Private _parseComponents As New MyCollections.TCollection(Of ParseComponent)
        ''' <summary>
        ''' Rebuilt by SetDisplayValue; the layout, color and drawing methods all work on these.
        ''' </summary>
        Private _displayComponents As New MyCollections.TCollection(Of DisplayComponent)
        Private _solution As String
        ''' <summary>
        ''' Defaults to 0, in which case any fractional solution is rounded to a whole number.
        ''' </summary>
        Private _maxDecimalPlaces As Integer
        Public Property Pattern() As String
            Get
                Return _pattern
            End Get
            Set(ByVal Value As String)
                _pattern = Value
            End Set
        End Property
        Public Property ParseValue() As String
            Get
                Return _parseValue
            End Get
            Set(ByVal Value As String)
                _parseValue = Value
            End Set
        End Property
        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get
            Set(ByVal Value As String)
                _displayValue = Value
            End Set
        End Property
        Public ReadOnly Property ParseComponents() As MyCollections.TCollection(Of ParseComponent)
            Get
                Return _parseComponents
            End Get
        End Property
        Public ReadOnly Property DisplayComponents() As MyCollections.TCollection(Of DisplayComponent)
            Get
                Return _displayComponents
            End Get
        End Property
        Public ReadOnly Property Solution() As String
            Get
                Return _solution
            End Get
        End Property
        Public Property MaxDecimalPlaces() As Integer
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal Value As Integer)
                _maxDecimalPlaces = Value
            End Set
        End Property
        Public Sub Process()
            ' SetParseValue must run first because CalculateSolution evaluates ParseValue.
            SetParseValue()
            CalculateSolution()
        End Sub
        ' Add the new parseComponents to our expression
        Public Sub AddParseComponents(ByVal parseComponents As MyCollections.TCollection(Of ParseComponent))
            ' The given collection replaces the old one rather than being appended to, and that
            ' collection object itself is stored, not a copy.
            _parseComponents = parseComponents
        End Sub

        Public Sub SetParseValue()
            ' Starts from empty, so repeated calls rebuild the string rather than extending it.
            ParseValue = String.Empty
            ' Initialize the flags used to determine if a Left Parenthesis, Left Bracket or 
            ' Left Curly Brace should be prefaced with a multiplication symbol
            Dim rightParenthesisFlag As Boolean
            Dim rightBracketFlag As Boolean
            Dim rightCurlyBraceFlag As Boolean
            Dim numberFlag As Boolean
            Dim exponentFlag As Boolean
            ' Apart from exponentFlag, each flag keeps its value until a later component clears
            ' it, so it records the kind of the last closing token or number. For example, 2 ( 3 )
            ' ( 4 ) becomes "2*(3)*(4)".
            For Each pc As ParseComponent In ParseComponents
                Select Case pc.ParseType
                    ' The flags are cleared here, so a number right after an exponent gets no
                    ' implied "*"; exponentFlag, set after the Select, gives 2^3(4) "2^3*(4)".
                    Case Is = AdvancedOpsComponentTypeEnumeration.Exponent
                        ParseValue = ParseValue & "^"
                        ParseValue = ParseValue & pc.Value
                        numberFlag = False
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                    Case Is = AdvancedOpsComponentTypeEnumeration.RightParenthesis
                        rightParenthesisFlag = True
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                        ParseValue = ParseValue & pc.Value
                    Case Is = AdvancedOpsComponentTypeEnumeration.RightBracket
                        rightBracketFlag = True
                        rightParenthesisFlag = False
                        rightCurlyBraceFlag = False
                        ParseValue = ParseValue & pc.Value
                    Case Is = AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                        rightCurlyBraceFlag = True
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        ParseValue = ParseValue & pc.Value
                    Case Is = AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                        ' A "(" directly after ")", a number or an exponent gets a "*" inserted
                        ' before it.
                        If rightParenthesisFlag = True _
                        Or numberFlag = True Or exponentFlag Then
                            ParseValue = ParseValue & "*"
                            ParseValue = ParseValue & pc.Value
                        Else
                            ParseValue = ParseValue & pc.Value
                        End If
                        numberFlag = False
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                    Case Is = AdvancedOpsComponentTypeEnumeration.LeftBracket
                        If rightBracketFlag = True _
                        Or numberFlag = True Or exponentFlag Then
                            ParseValue = ParseValue & "*"
                            ParseValue = ParseValue & pc.Value
                        Else
                            ParseValue = ParseValue & pc.Value
                        End If
                        numberFlag = False
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                    Case Is = AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                        If rightCurlyBraceFlag = True _
                        Or numberFlag = True Or exponentFlag Then
                            ParseValue = ParseValue & "*"
                            ParseValue = ParseValue & pc.Value
                        Else
                            ParseValue = ParseValue & pc.Value
                        End If
                        numberFlag = False
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                    Case Is = AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
                        ' A number after a number or any closing brace gets a "*" inserted, so
                        ' (3)4 becomes "(3)*4". Negative values are wrapped, so 3 followed by -2
                        ' gives "3*(-2)". CDec reads the value with the current culture.
                        If numberFlag = True _
                        Or rightParenthesisFlag = True _
                        Or rightBracketFlag = True _
                        Or rightCurlyBraceFlag = True Then
                            ParseValue = ParseValue & "*"
                            ' If the parse component is less than zero, place it in parenthesis
                            If CDec(pc.Value) < 0 Then
                                ParseValue = ParseValue & "(" & pc.Value & ")"
                            Else
                                ParseValue = ParseValue & pc.Value
                            End If

                            numberFlag = True
                        Else
                            ' If the parse component is less than zero, place it in parenthesis
                            If CDec(pc.Value) < 0 Then
                                ParseValue = ParseValue & "(" & pc.Value & ")"
                            Else
                                ParseValue = ParseValue & pc.Value
                            End If
                            numberFlag = True
                        End If
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                    Case Else
                        ' Operators and other components clear every flag, so "3+(4)" gets no
                        ' inserted "*".
                        ParseValue = ParseValue & pc.Value
                        numberFlag = False
                        rightParenthesisFlag = False
                        rightBracketFlag = False
                        rightCurlyBraceFlag = False
                End Select
                ' Recomputed for every component, so it only affects the component straight after
                ' an exponent.
                exponentFlag = (pc.ParseType = AdvancedOpsComponentTypeEnumeration.Exponent)
            Next
        End Sub
        Public Sub SetDisplayValue()
            ' Clearing first keeps repeated calls from duplicating components.
            DisplayComponents.Clear()
            Dim t As DisplayComponent
            For Each pc As ParseComponent In ParseComponents
                Select Case pc.ParseType
                    ' No component is added for this, so the exponent value stands alone and is
                    ' sized by Refresh.
                    Case Is = AdvancedOpsComponentTypeEnumeration.ExpSymbol
                        ' Skip the exponent symbol
                    Case Is = AdvancedOpsComponentTypeEnumeration.SymbolAddition
                        t = New DisplayComponent(pc.ParseType, "+")
                        t.Symbol = True
                        DisplayComponents.Add(t)
                    Case Is = AdvancedOpsComponentTypeEnumeration.SymbolSubtraction
                        t = New DisplayComponent(pc.ParseType, "-")
                        t.Symbol = True
                        DisplayComponents.Add(t)
                    Case Is = AdvancedOpsComponentTypeEnumeration.SymbolDivision
                        t = New DisplayComponent(pc.ParseType, Math.Utilities.GetHorizontalDivisionFormat)
                        t.Symbol = True
                        DisplayComponents.Add(t)
                    Case Is = AdvancedOpsComponentTypeEnumeration.SymbolMultiply
                        ' Convert the multiplication symbol to a unicode multiply symbol
                        t = New DisplayComponent(pc.ParseType, ChrW(215))
                        t.Symbol = True
                        DisplayComponents.Add(t)
                    Case Else
                        t = New DisplayComponent(pc.ParseType, pc.Value)
                        DisplayComponents.Add(t)
                End Select

            Next
            ' Add the equals and solution
            t = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.SymbolEquivalent, "=")
            ' "=" and the solution are always appended, so the collection is never empty after
            ' this runs. The solution text is copied now, so a later CalculateSolution does not
            ' update the display.
            t.Symbol = True
            DisplayComponents.Add(t)
            t = New DisplayComponent(AdvancedOpsComponentTypeEnumeration.Solution, Solution)
            DisplayComponents.Add(t)
        End Sub
        Public Sub CalculateSolution()
            ' A new parser is made on each call.
            Dim parser As New Bestcode.MathParser.MathParser
            Dim d As Decimal
            ' Set the decimal separator for the current environment
            Try

                ' This rewrites the stored ParseValue itself, so afterwards it holds periods
                ' rather than commas.
                If parser.CultureInfo.NumberFormat.NumberDecimalSeparator = "," Then
                    ' All decimal seperators must be translated from a comma to a decimal
                    ParseValue = ParseValue.Replace(",", ".")
                End If
                parser.Expression = ParseValue
                ' The parser's string result is converted with CDec; a failed conversion is caught
                ' below.
                d = CDec(parser.ValueAsString)
            Catch ex As Bestcode.MathParser.ParserException
                ' For each of the three caught errors, the solution becomes the text "Invalid
                ' Expression" and rounding is skipped; any other exception propagates.
                _solution = "Invalid Expression"
                Return
            Catch ex2 As System.OverflowException
                _solution = "Invalid Expression"
                Return
            Catch ex3 As InvalidCastException
                _solution = "Invalid Expression"
                Return
            End Try

            If Math.Utilities.GetNumberOfDecimalPlaces(d) > MaxDecimalPlaces Then
                ' System.Math.Round on a Decimal rounds half to even, so 2.345 with
                ' MaxDecimalPlaces 2 gives 2.34.
                d = System.Math.Round(d, MaxDecimalPlaces)
            End If
            If Math.Utilities.GetNumberOfDecimalPlaces(d) > 0 Then
                ' Uses current-culture group and decimal separators and shows one to ten decimals;
                ' in en-US, 1234.5 becomes "1,234.5" and the integer format gives "1,234".
                _solution = d.ToString("###,##0.0#########", System.Globalization.CultureInfo.CurrentCulture)
            Else
                _solution = d.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
            End If
        End Sub
        Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
            ' Refresh the exponent
            Dim exponentTextFont As System.Drawing.Font
            ' Exponents get 60% of the base size: a 20 pt font gives 12 pt.
            Dim fontSize As Single = CSng(font.Size * 0.6)
            exponentTextFont = Utilities.GetSafeWorksheetFont(font.Name, fontSize, font.Style)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                If dc.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                    dc.Refresh(exponentTextFont, color)
                ElseIf dc.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    dc.Refresh(font, keyColor)
                Else
                    dc.Refresh(font, color)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Non-symbols add their width, and symbols add 10 for 5 pixels on each side. For 3 + 4 =
        ''' 7, with numbers 10 wide and symbols 12 wide, the total is 10+22+10+22+10 = 74.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            Dim w As Integer
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                If dc.Symbol = False Then
                    w += dc.Width
                ElseIf dc.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                    w += dc.Width + 2
                Else
                    w += dc.Width + 10
                End If
            Next
            Return w
        End Function
        Public Function CalculateHeight() As Integer
            ' Uses the first component's height, which is safe after SetDisplayValue because that
            ' always adds components.
            Return DisplayComponents(0).Height
        End Function
        Public Sub SetLocationLeft(ByVal left As Integer)
            ' Starting at 100 with the widths from the CalculateWidth example, the components land
            ' at 100, 115, 132, 147 and 164 and end at 174, a span of 74.
            Dim i As Integer = left
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                If dc.Symbol = True Then
                    i += 5
                    dc.Left = i
                    i += 5
                ElseIf dc.DisplayType = AdvancedOpsComponentTypeEnumeration.Exponent Then
                    i += 2
                    dc.Left = i
                Else
                    dc.Left = i
                End If
                i += dc.Width
            Next
        End Sub
        Public Sub SetLocationTop(ByVal top As Integer)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                ' Every component shares one top, including exponents.
                dc.Top = top
            Next
        End Sub
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                ' Relative spacing is kept; only the whole run moves.
                dc.Left += leftAdjustment
            Next
        End Sub
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                dc.Top += topAdjustment
            Next
        End Sub
        Public Sub ApplyFontColorChange(ByVal newColor As System.Drawing.Color)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                ' The solution is left alone so that it keeps the key color set by Refresh or
                ' RefreshKeyColor.
                If dc.DisplayType <> AdvancedOpsComponentTypeEnumeration.Solution Then
                    dc.Color = newColor
                End If
            Next
        End Sub
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            Dim dc As DisplayComponent
            For Each dc In DisplayComponents
                If dc.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    dc.Color = keyColor
                End If
            Next
        End Sub
        Public Function AcquireSolutionLeft() As Integer
            ' The first solution component wins; this returns 0 when there is none yet.
            Dim left As Integer
            For Each dispComponent As DisplayComponent In DisplayComponents
                If dispComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    left = dispComponent.Left
                    Exit For
                End If
            Next
            Return left
        End Function
        Public Function AcquireSolutionBottom() As Integer
            Dim bottom As Integer
            For Each dispComponent As DisplayComponent In DisplayComponents
                If dispComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    bottom = dispComponent.Top + dispComponent.Height
                    Exit For
                End If
            Next
            Return bottom
        End Function
        Public Function AcquireSolutionWidth() As Integer
            Dim width As Integer
            For Each dispComponent As DisplayComponent In DisplayComponents
                If dispComponent.DisplayType = AdvancedOpsComponentTypeEnumeration.Solution Then
                    width = dispComponent.Width
                    Exit For
                End If
            Next
            Return width
        End Function
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone would share both collections, so each is replaced with its own
            ' clone; the strings can stay shared because they are immutable.
            Dim t As MultipleOperationsExpression = CType(MemberwiseClone(), MultipleOperationsExpression)
            t._parseComponents = CType(ParseComponents.Clone(), MyCollections.TCollection(Of ParseComponent))
            t._displayComponents = CType(DisplayComponents.Clone, MyCollections.TCollection(Of DisplayComponent))

            Return t
        End Function
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal stringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)
            For Each t As DisplayComponent In DisplayComponents
                ' With drawKey False, every component except the solution is drawn.
                If t.DisplayType <> AdvancedOpsComponentTypeEnumeration.Solution Then
                    t.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                Else
                    If drawKey Then
                        t.Draw(graphics, offsetLeft, offsetTop, zoom, stringFormat)
                    End If
                End If
            Next
        End Sub
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If Not (writer Is Nothing) Then
                ' Writes an Expression element with one ParseComponent child per component, value
                ' first, then type; ReadXml depends on that attribute order.
                writer.WriteStartElement("Expression")
                Dim i As Integer
                For i = 0 To ParseComponents.Count - 1
                    writer.WriteStartElement("ParseComponent")
                    If ParseComponents.Item(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal Then
                        ' Numbers are written in invariant culture so that the file reads the same
                        ' under any locale.
                        writer.WriteAttributeString("value", CDec(ParseComponents.Item(i).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    ElseIf ParseComponents.Item(i).ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger Then
                        writer.WriteAttributeString("value", CInt(ParseComponents.Item(i).Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        writer.WriteAttributeString("value", ParseComponents.Item(i).Value)
                    End If
                    ' The type is stored as the enum's numeric value.
                    writer.WriteAttributeString("type", CStr(CInt(ParseComponents.Item(i).ParseType)))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Moves to the first node and reads each of its element children as one component, reading
        ''' the first attribute as the value and the next as the type.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not (iterator Is Nothing) Then
                Dim value As String = String.Empty, type As String = String.Empty
                iterator.MoveNext()
                Dim iterator2 As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If iterator2.Count > 0 Then
                    While iterator2.MoveNext
                        Dim iterator3 As System.Xml.XPath.XPathNodeIterator = iterator2.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        iterator3.Current.MoveToFirstAttribute()
                        value = iterator3.Current.Value
                        iterator3.Current.MoveToNextAttribute()
                        type = iterator3.Current.Value
                        Dim component As New ParseComponent
                        ' A type of "1" passes the value through
                        ' Math.Utilities.DecimalStringToInvariantDecimal; every other type keeps
                        ' the text as read.
                        If type = "1" Then
                            component.Value = Math.Utilities.DecimalStringToInvariantDecimal(value)
                        Else
                            component.Value = value
                        End If
                        component.ParseType = CType(CInt(type), AdvancedOpsComponentTypeEnumeration)
                        ' Components are appended to any that already exist.
                        ParseComponents.Add(component)

                    End While
                    ' Process runs only when children were found, and it does not rebuild the
                    ' display, so SetDisplayValue must still be called.
                    Process()
                End If
            End If
        End Sub
    End Class
End Namespace
