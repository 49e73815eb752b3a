' Lets the user type an arithmetic expression made of numbers, + - * / ^, parentheses, brackets
' and braces, then checks it and shows its value. Keystrokes are filtered as they are typed;
' LoadParseComponents strips spaces and splits the text into typed components, and IsValidEdit
' rebuilds a string from them with implied multiplications written out, evaluates it with
' MathParser and writes the formatted result to TextBox2. Closing with OK runs the same check,
' keeps the form open on failure, and otherwise publishes a fresh component list through
' ParseComponents for the caller.
Imports Bestcode.MathParser 'for Parsing
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections 'for TCollection

Namespace AdvancedOps
Public Class MultipleOperationsEditor

  Private _parseComponents As New TCollection(Of ParseComponent)
  Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
    Get
      Return _parseComponents
    End Get
  End Property

#Region " Form Startup "

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub MyEditor_Activated(ByVal sender As Object, _
   ByVal e As System.EventArgs) Handles MyBase.Activated

    ' Runs on every activation, putting the caret at the start of the text with nothing selected.
    TextBox1.Focus()
    TextBox1.SelectionStart = 0
    TextBox1.SelectionLength = 0
  End Sub

#End Region

#Region " Textbox Handling (Input) "

  Private Sub TextBox1_KeyPress( _
          ByVal sender As Object, _
          ByVal e As System.Windows.Forms.KeyPressEventArgs) _
          Handles TextBox1.KeyPress

    Dim truth As Boolean = True
    ' Select Case on True runs the first Case whose expression evaluates to True, so each Case
    ' acts as one allowed-character test.
    Select Case truth
      'Numbers
      Case Char.IsNumber(e.KeyChar)
        e.Handled = False
      Case Char.IsControl(e.KeyChar)
        e.Handled = False
      Case Math.Utilities.IsDecimalSeparator(e.KeyChar)
        e.Handled = False

        'Operations Symbols
      Case e.KeyChar = "-"
        e.Handled = False
      Case e.KeyChar = "+"
        e.Handled = False
      Case e.KeyChar = "*"
        e.Handled = False
      Case e.KeyChar = "/"
        e.Handled = False

        'Parenthesis
      Case e.KeyChar = "("
        e.Handled = False
      Case e.KeyChar = ")"
        e.Handled = False

        'Brackets
      Case e.KeyChar = "["
        e.Handled = False
      Case e.KeyChar = "]"
        e.Handled = False

        'Braces
      Case e.KeyChar = "{"
        e.Handled = False
      Case e.KeyChar = "}"
        e.Handled = False

        'Symbols
      Case e.KeyChar = "^"
        e.Handled = False

        'Reject anything other than numbers, control symbols, and delimeters
        'Accept spaces (for clarity) to be removed later during massaging.
      Case e.KeyChar = " "
        e.Handled = False
      Case Else
        ' Setting Handled to True drops the keystroke; only typed characters pass through here, so
        ' pasted text is not filtered and is instead thinned out by LoadParseComponents.
        e.Handled = True
    End Select
  End Sub

#End Region

#Region " Form Functions "

  Private Function IsValidEdit(ByVal expression As String) As Boolean
    ' A Nothing expression fails silently, while a blank one shows a warning first.
    If expression Is Nothing Then
      Return False
    End If
    If expression.Trim = String.Empty Then
      Utilities.ShowWarningMessage("Not a valid expression.")
      Return False
    End If

    'Test for validity / Compile component collection
    Dim tempCollection As New TCollection(Of ParseComponent)
    ' The component list is used only to build the string to evaluate; the stored list is produced
    ' separately when the form closes.
    tempCollection = LoadParseComponents(expression)

    '2. Create compiled String for parsing
    Dim previousCharWasExponentOrNumber As Boolean
    ' Each flag records what kind of component came last and decides whether a * is written before
    ' the next one.
    Dim previousCharWasCloseParenthesis As Boolean
    Dim previousCharWasCloseBracket As Boolean
    Dim previousCharWasCloseBrace As Boolean
    Dim previousCharWasExponent As Boolean

    Dim compiledString As String = String.Empty
    For Each parseComp As ParseComponent In tempCollection
      Select Case parseComp.ParseType
        ' An exponent clears every flag; previousCharWasExponent, set after the Select, lets 2^3(4)
        ' compile to 2^3*(4).
        Case AdvancedOpsComponentTypeEnumeration.Exponent
          compiledString &= "^"
          compiledString &= parseComp.Value
          previousCharWasExponentOrNumber = False
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False

        Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
          previousCharWasCloseParenthesis = True
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False
          compiledString &= parseComp.Value
        Case AdvancedOpsComponentTypeEnumeration.RightBracket
          previousCharWasCloseBracket = True
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBrace = False
          compiledString &= parseComp.Value
        Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
          previousCharWasCloseBrace = True
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          compiledString &= parseComp.Value

        ' An opening delimiter only gets an implied * after a number, a power or its own kind of
        ' closing delimiter: 2(3) becomes 2*(3) and (1)(2) becomes (1)*(2), but ](2) gets none.
        Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
          ' Or evaluates all three flags, which is harmless here because they are plain locals.
          If previousCharWasCloseParenthesis Or previousCharWasExponentOrNumber Or previousCharWasExponent Then
            compiledString &= "*"
            compiledString &= parseComp.Value
          Else
            compiledString &= parseComp.Value
          End If
          previousCharWasExponentOrNumber = False
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False
        Case AdvancedOpsComponentTypeEnumeration.LeftBracket
          If previousCharWasCloseBracket Or previousCharWasExponentOrNumber Or previousCharWasExponent Then
            compiledString &= "*"
            compiledString &= parseComp.Value
          Else
            compiledString &= parseComp.Value
          End If
          previousCharWasExponentOrNumber = False
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False
        Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
          If previousCharWasCloseBrace Or previousCharWasExponentOrNumber Or previousCharWasExponent Then
            compiledString &= "*"
            compiledString &= parseComp.Value
          Else
            compiledString &= parseComp.Value
          End If
          previousCharWasExponentOrNumber = False
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False

        ' A number that received a leading * still sets the flag, so (1+2)3(4) compiles to
        ' (1+2)*3*(4).
        Case AdvancedOpsComponentTypeEnumeration.NumberInteger, _
            AdvancedOpsComponentTypeEnumeration.NumberDecimal
          ' A number directly after any kind of closing delimiter gets a *, so ]3 compiles to ]*3
          ' and }5 to }*5.
          If previousCharWasExponentOrNumber Or previousCharWasCloseParenthesis Or _
                previousCharWasCloseBracket Or previousCharWasCloseBrace Then
            compiledString &= "*"
            compiledString &= parseComp.Value
            previousCharWasExponentOrNumber = True
          Else
            compiledString &= parseComp.Value
            previousCharWasExponentOrNumber = True
          End If
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False

        ' Operator symbols land here and clear every flag, so 2-(3) gets no implied * and stays
        ' 2-(3).
        Case Else
          compiledString &= parseComp.Value
          previousCharWasExponentOrNumber = False
          previousCharWasCloseParenthesis = False
          previousCharWasCloseBracket = False
          previousCharWasCloseBrace = False

      End Select
      ' Updated after every component, so it is True only for the one component that directly
      ' follows an exponent.
      previousCharWasExponent = (parseComp.ParseType = AdvancedOpsComponentTypeEnumeration.Exponent)
    Next

    Dim parser As New MathParser
    parser.Expression = compiledString
    Dim tempDecimal As Decimal
    Try
      ' ValueAsDouble is stored in a Decimal, so a result outside Decimal's range, including
      ' infinity or NaN, makes the conversion throw OverflowException; any other exception type is
      ' not caught and leaves this method.
      tempDecimal = parser.ValueAsDouble
    Catch pe As ParserException
      Utilities.ShowWarningMessage("Not a valid expression: " & pe.Message)
      Return False
    Catch oe As OverflowException
      Utilities.ShowWarningMessage("Not a valid expression: " & oe.Message)
      Return False
    End Try

    ' A result with a fractional part gets the decimal format, for example 1234.5 shows as 1,234.5
    ' with the current culture's separators; a whole result such as 1234567 shows as 1,234,567.
    Dim i As Integer = Math.Utilities.GetNumberOfDecimalPlaces(tempDecimal)
    If i > 0 Then 'decimal
      Me.TextBox2.Text = tempDecimal.ToString("###,##0.0#########", _
                                            System.Globalization.CultureInfo.CurrentCulture)
    Else 'integer
      Me.TextBox2.Text = tempDecimal.ToString("###,##0", _
                                            System.Globalization.CultureInfo.CurrentCulture)
    End If

    ' True means MathParser accepted the compiled string, and TextBox2 now holds its value.
    Return True
  End Function

  ''' <summary>
  ''' Shared, so it can split an expression without a form instance; the list it returns holds the
  ''' components in input order, with no implied * added.
  ''' </summary>
  Public Shared Function LoadParseComponents(ByVal expression As String) As TCollection(Of ParseComponent)
    'Load expression
    Dim compiledString As String = String.Empty
    Dim nextChar As String = String.Empty 'char to analyze

    Dim collection As New TCollection(Of ParseComponent)
    Dim believedComponent As ParseComponent
    'Build collection from char.
    Dim strNumbers As String = String.Empty 'simpler to use a string builder
    Dim isNumber As Boolean = False
    Dim isExponent As Boolean = False

    'Remove spaces for clarity then
    'store remaining string (with spaces removed) into compiledString.
    For i As Integer = 0 To expression.Length - 1
      nextChar = expression.Substring(i, 1)
      If nextChar <> " " Then
        compiledString &= nextChar
      End If
    Next

    'Loop through string char by char.
    For i As Integer = 0 To compiledString.Length - 1
      nextChar = compiledString.Substring(i, 1)
      
      'Special Case: exponent
      If isExponent = True Then
        ' The exponent is exactly the single character after ^, whatever it is: 2^10 yields
        ' Exponent 1 followed by the number 0, which IsValidEdit writes back as 2^10 because an
        ' exponent clears the number flag. A trailing ^ leaves isExponent set and adds nothing.
        believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, nextChar)
        collection.Add(believedComponent)
        isExponent = False 'reset
      Else
        Select Case True
          'If number: strbuild
          Case IsNumeric(nextChar) Or Math.Utilities.IsDecimalSeparator(CChar(nextChar))
            isNumber = True
            strNumbers &= nextChar
            ' A number ending the string has no later character to flush it, so it is added here.
            If i = compiledString.Length - 1 Then
              ' Numbers are always tagged NumberInteger, even when they contain a decimal
              ' separator; IsValidEdit treats both number kinds alike.
              believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, strNumbers)
              collection.Add(believedComponent)
            End If
            'Not a number, flush strbuilder and append to collection
          Case Else
            If isNumber = True Then
              believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, strNumbers) 'and previous num to comp
              collection.Add(believedComponent)
              strNumbers = String.Empty 'flush
              isNumber = False
            End If

            ' Characters matched by no Case, such as letters or =, are dropped without a
            ' component, so the surrounding text is evaluated as if they were absent.
            Select Case nextChar
              Case "^"
                isExponent = True
              Case "("
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, nextChar)
                collection.Add(believedComponent)

              Case ")"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, nextChar)
                collection.Add(believedComponent)

              Case "*"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, nextChar)
                collection.Add(believedComponent)
              Case "/"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, nextChar)
                collection.Add(believedComponent)
              Case "+"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, nextChar)
                collection.Add(believedComponent)
              Case "-"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, nextChar)
                collection.Add(believedComponent)

              Case "["
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, nextChar)
                collection.Add(believedComponent)
              Case "]"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, nextChar)
                collection.Add(believedComponent)

              Case "{"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, nextChar)
                collection.Add(believedComponent)
              Case "}"
                believedComponent = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, nextChar)
                collection.Add(believedComponent)

              Case "="
                'Ignore because an equal sign is not needed.

              Case " "
                'Ignore because spaces aren't needed.
            End Select
        End Select
      End If
    Next

    Return collection
  End Function


  Private Sub MyEditor_FormClosing(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
       Handles MyBase.FormClosing

    ' Validation happens only for an OK close; Cancel or any other result closes without touching
    ' ParseComponents.
    If Me.DialogResult = Windows.Forms.DialogResult.OK Then
      If Not IsValidEdit(TextBox1.Text.Trim) Then 'verify validity
        ' Cancelling keeps the form open after IsValidEdit has already shown its warning.
        e.Cancel = True
      Else
        _parseComponents.Clear()
        ' The text is split again here, so the stored list is the raw component sequence, not the
        ' compiled string with its inserted multiplications.
        _parseComponents = LoadParseComponents(TextBox1.Text.Trim)
      End If
    End If

  End Sub

#End Region

  Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheck.Click
    ' Shows either the computed value in TextBox2 or a warning, and leaves the stored components
    ' unchanged.
    IsValidEdit(Me.TextBox1.Text.Trim)
  End Sub

  
End Class

End Namespace
