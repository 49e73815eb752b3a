' Builds a set of algebra exercises in which every expression is evaluated at one randomly chosen
' variable value. GenerateNewData turns active pattern strings such as "n + v" into parse
' components, retrying to meet the solution limits and to avoid duplicates. CreateExercises then
' wraps each expression in an exercise item, and UpdateExerciseValues and LoadExpressionsDisplay
' push display settings and rebind items by position, so Expressions and Items must keep the same
' order and length. At construction, patterns come from an application-level file or from built-in
' defaults; patterns saved in a document replace them when it is read. WriteElement and
' ReadElement round-trip the settings, patterns and expressions as XML.
Imports System.Globalization
Imports System.Math
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
Public Class EquationsDefinedVariable
    Inherits ExerciseSet

#Region "Form Members"

    ''' <summary>
    ''' Filled by GenerateNewData, or by ReadExercises when a document is opened; CreateExercises
    ''' builds one item per entry in collection order.
    ''' </summary>
    Private _expressions As New TCollection(Of EquationsDefinedVariableExpression)

    Public ReadOnly Property Expressions() As TCollection(Of EquationsDefinedVariableExpression)
        Get
            Return Me._expressions
        End Get
    End Property

    ''' <summary>
    ''' Candidate patterns, each with an active flag; GenerateNewData draws only from the active
    ''' ones. The constructor loads them, reading a document replaces them, and the patterns editor
    ''' can replace them.
    ''' </summary>
    Private _patterns As New TCollection(Of PatternItem)

    Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
        Get
            Return Me._patterns
        End Get
    End Property

    ''' <summary>
    ''' Inclusive upper bound for the variable and number values, because GenerateNewData calls
    ''' Random.Next(minimum, maximum + 1). With the defaults 1 and 9 every value lies in 1 through
    ''' 9, so zero never appears.
    ''' </summary>
    Private _rangeHigh As Integer = 9

    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound of the same range; GenerateNewData passes it through
    ''' Math.Utilities.CheckMinValue together with RangeHigh before using it.
    ''' </summary>
    Private _rangeLow As Integer = 1

    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string, so the Integer literal converts to "0". Math.Utilities.GetDecimalPlaces
    ''' parses it into the list that each 'd' token draws its number of places from.
    ''' </summary>
    Private _decimalPlaces As String = 0

    <System.ComponentModel.Editor(GetType(EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.TypeConverter(GetType(ConverterGeneric))> _
       Public Property DecimalPlaces() As String
        Get
            Return Me._decimalPlaces
        End Get
        Set(ByVal value As String)
            Me._decimalPlaces = value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto every expression when it is generated, when it is read from a file and before
    ''' each display refresh; the grid validator keeps it within 0 to 5.
    ''' </summary>
    Private _maxDecimalPlaces As Integer = 2

    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 5)> _
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return Me._maxDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            Me._maxDecimalPlaces = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string, so the literal 2 converts to "2"; Math.Utilities.GetExponents turns it
    ''' into the list that 'e' tokens draw from.
    ''' </summary>
    Private _exponents As String = 2

    <System.ComponentModel.Editor(GetType(EditorExponents), GetType(System.Drawing.Design.UITypeEditor)), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.TypeConverter(GetType(ConverterGeneric))> _
    Public Property Exponents() As String
        Get
            Return Me._exponents
        End Get
        Set(ByVal value As String)
            Me._exponents = value
        End Set
    End Property

    Private _editPatterns As String = String.Empty

    <System.ComponentModel.TypeConverter(GetType(ConverterGeneric))> _
    Public Property EditPatterns() As String
        Get
            Return Me._editPatterns
        End Get
        Set(ByVal value As String)
            ' Any assigned value is replaced by an empty string, so the property always reads back
            ' empty; the patterns themselves are changed through EditItem(propertyId).
            value = String.Empty
            Me._editPatterns = value
        End Set
    End Property

    ''' <summary>
    ''' Checked only inside GenerateNewData's inner retry loop. A negative solution makes that
    ''' attempt start over, but after 21 failed attempts the last one is kept, so negative solutions
    ''' can still appear.
    ''' </summary>
    Private _limitNegativeSolutions As Boolean

    <System.ComponentModel.Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property LimitNegativeSolutions() As Boolean
        Get
            Return Me._limitNegativeSolutions
        End Get
        Set(ByVal value As Boolean)
            Me._limitNegativeSolutions = value
        End Set
    End Property

    ''' <summary>
    ''' Works like LimitNegativeSolutions: a solution with a nonzero fractional part is retried up
    ''' to 21 times and kept if every attempt fails.
    ''' </summary>
    Private _limitFractionalSolutions As Boolean

    <System.ComponentModel.Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property LimitFractionalSolutions() As Boolean
        Get
            Return Me._limitFractionalSolutions
        End Get
        Set(ByVal value As Boolean)
            Me._limitFractionalSolutions = value
        End Set
    End Property

    ''' <summary>
    ''' Copied to each expression by UpdateExerciseValues and also embedded in the instructions
    ''' text, which only GenerateNewData rebuilds; that is why its grid row is tagged for
    ''' regeneration rather than update.
    ''' </summary>
    Private _variableLetter As String = "y"

    <System.ComponentModel.Browsable(True), _
    PropertyValueDisplayedAs("a", "b", "k", "n", "x", "y", "z")> _
        Public Property VariableLetter() As String
        Get
            Return Me._variableLetter
        End Get
        Set(ByVal value As String)
            Me._variableLetter = value
        End Set
    End Property

    ''' <summary>
    ''' Only UpdateExerciseValues reads this, so its grid row is tagged ExerciseSetUpdate and a
    ''' change leaves the generated values intact.
    ''' </summary>
    Private _dotForMultiplication As Boolean

    <PropertyValueDisplayedAs("", "")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property DotForMultiplication() As Boolean
        Get
            Return Me._dotForMultiplication
        End Get
        Set(ByVal value As Boolean)
            Me._dotForMultiplication = value
        End Set
    End Property

    ''' <summary>
    ''' Same handling as DotForMultiplication: UpdateExerciseValues copies it onto each expression
    ''' without regenerating.
    ''' </summary>
    Private _preventConsecutiveSymbols As Boolean

    <System.ComponentModel.Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return Me._preventConsecutiveSymbols
        End Get
        Set(ByVal value As Boolean)
            Me._preventConsecutiveSymbols = value
        End Set
    End Property

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Gets the property grid.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        ' A missing grid is rejected up front because every row below is appended to it.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing
        Dim additional As PropertyEnumerator = Nothing
        ' Rows are appended after the ones GetInitialProperties creates, and GetFinalProperties
        ' runs last.
        propEnum = GetInitialProperties(propGrid)

        ' Each row is bound to the property of Me with the given name, so these strings must match
        ' property names exactly; "AnswerLine" is not declared in this class.
        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        additional.Property.Value.Look = New PropertyCheckboxLook()
        ' The tag on each row matches the work the change needs: ExerciseSetGenerate for values
        ' GenerateNewData reads, ExerciseSetUpdate for the settings UpdateExerciseValues copies,
        ' and DocumentRefresh for layout-only rows such as answer lines and the patterns button.
        additional.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        additional.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Builds the hint from the same -99 and 99 bounds that the validators on RangeHigh and
        ' RangeLow use; with an en-US culture it reads "-99 to 99".
        Dim min As String = (-99).ToString("N0", CultureInfo.CurrentCulture)
        Dim separator As String = " to "
        Dim range As String
        Dim max As Integer = 99
        range = min & separator & max.ToString("N0", CultureInfo.CurrentCulture)

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        additional.Property.Comment = "Sets the high end of the value range. Valid values: " & range
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        additional.Property.Comment = "Sets the low end of the value range. Valid values: " & range
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        additional = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "DecimalPlaces", "")
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        additional.Property.Comment = "Sets the number of decimal places in the decimal values."

        ' The up-down feel steps through the 0 to 5 range enforced by the validator on
        ' MaxDecimalPlaces.
        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.UpDownButton1, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        additional.Property.Comment = "Limits the number of decimal places appearing in the solution."
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Exponents", Me, "Exponents", "")
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        additional.Property.Comment = "Sets the number of exponents."

        ' An edit-button row; the patterns editor it stands for is opened by EditItem(propertyId),
        ' not through the bound property's value.
        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditElement, "Edit Patterns", Me, "EditPatterns", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        additional.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        additional.Property.Comment = "Opens the patterns editor."

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        additional.Property.Value.Look = New PropertyCheckboxLook()
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        additional.Property.Comment = "Limits negative solutions where possible."

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        additional.Property.Value.Look = New PropertyCheckboxLook()
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        additional.Property.Comment = "Limits fractional solutions where possible."

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.General, "Variable Letter", Me, "VariableLetter", "")
        ' The list feel offers the letters named in the PropertyValueDisplayedAs attribute on
        ' VariableLetter.
        additional.Property.Feel = propGrid.GetRegisteredFeel("list")
        additional.Property.Comment = "Sets the letter to represent the variable."
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        additional.Property.Value.Look = New PropertyCheckboxLook()
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        additional.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."

        additional = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.CheckBox, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
        additional.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        additional.Property.Value.Look = New PropertyCheckboxLook()
        additional.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        additional.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"


        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ' WriteElement uses this as the XML element name, so changing it changes the saved format.
        Me.ElementName = "Algebra.EquationsDefinedVariable"
        Me.Name = "Equations - Defined Variable"

        ' GenerateNewData overwrites this with an instruction naming the chosen variable value.
        Me.Instructions.Text = "Solve for the variable."

        ' The answer bank is kept in step with edits through ChangeAnswerBank in EditItem(item).
        Me.HasAnswerBank = True

        'patterns collection and pattern data source is singular to document file
        LoadPatternsCollection()
    End Sub

    ''' <summary>
    ''' Loads the patterns collection.
    ''' </summary>
    Private Sub LoadPatternsCollection()
        'gets resource folder path for PatternsDefinedVariable file
        Dim filePath As String = EquationsIUtilities.VerifyFilePath(ApplicationSettings.DefinedVariablePatternsFilePath)

        ' Each failure point (no file path, an unreadable document, the wrong file kind) falls
        ' back to EquationsIUtilities.GetDefaultPatterns and returns without reading anything.
        If filePath = String.Empty Then
            Me._patterns = EquationsIUtilities.GetDefaultPatterns()
            Return
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc = EquationsIUtilities.GetXmlDocument(filePath)

        If xmlDoc Is Nothing Then
            Me._patterns = EquationsIUtilities.GetDefaultPatterns()
            Return
        End If

        Dim navigator As XPathNavigator = xmlDoc.CreateNavigator

        ' The file must identify itself as EquationsIPatterns, as checked by
        ' EquationsIUtilities.FileIsMatch, before any patterns are taken from it.
        If Not (EquationsIUtilities.FileIsMatch(navigator, "EquationsIPatterns")) Then
            Me._patterns = EquationsIUtilities.GetDefaultPatterns()
            Return
        End If

        ' Only the first Patterns element in the namespace is used; its element children are the
        ' individual pattern entries.
        Dim iteratorPatterns As XPathNodeIterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)

        'move to Patterns element
        iteratorPatterns.MoveNext()

        iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)

        Dim pattern As PatternItem

        If iteratorPatterns.Count > 0 Then

            'selecting all of the pattern elements
            While iteratorPatterns.MoveNext()

                pattern = New PatternItem
                ' Attributes are read by position: the first becomes the active flag through CBool
                ' and the second becomes the pattern text. The file must therefore list active
                ' before value, as WritePatternsCollection writes them; CBool throws if the first
                ' attribute is not a Boolean string.
                iteratorPatterns.Current.MoveToFirstAttribute()
                pattern.Active = CBool(iteratorPatterns.Current.Value)
                iteratorPatterns.Current.MoveToNextAttribute()
                pattern.Value = iteratorPatterns.Current.Value

                ' Entries are appended to the collection created with the field.
                Me.Patterns.Add(pattern)

                'moves back to Element for MoveNext call
                iteratorPatterns.Current.MoveToParent()
            End While
        End If

        ' if no patterns read, add default patterns
        If Me.Patterns.Count = 0 Then
            ' Covers a file whose Patterns element exists but has no entries.
            Me._patterns = EquationsIUtilities.GetDefaultPatterns()
        End If
    End Sub

    ''' <summary>
    ''' Regenerate the exercise set.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: GenerateNewData creates the expressions before CreateExercises wraps
        ' them, and UpdateExerciseValues copies the display settings before LoadExpressionsDisplay
        ' formats each expression.
        GenerateNewData()
        CreateExercises()
        UpdateExerciseValues()
        LoadExpressionsDisplay()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Change some property.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Keeps the existing expressions and items and only reapplies display settings, so values
        ' and solutions do not change.
        UpdateExerciseValues()
        LoadExpressionsDisplay()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Setups new document after deserialization.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Builds items from the expressions ReadElement filled, then sets their displays, fonts
        ' and answer lines; no new values are generated.
        CreateExercises()
        LoadExpressionsDisplay()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Creates new exercises set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim i As Integer
        Dim minimum As Integer = Me.RangeLow
        Dim maximum As Integer = Me.RangeHigh
        Dim duplicateSolution As Boolean

        ' Both bounds are inclusive; every Random.Next call below adds 1 to maximum because its
        ' upper argument is exclusive.
        minimum = Math.Utilities.CheckMinValue(minimum, maximum)

        Dim patternList As New ArrayList
        For Each pat As PatternItem In Me.Patterns()
            If (pat.Active = True) Then
                patternList.Add(pat.Value)
            End If
        Next

        ' retain a pattern if none are selected
        If (patternList.Count = 0) Then
            ' In this fallback, 'n' becomes a random integer and 'v' the variable value; the
            ' tokenizer below ignores spaces.
            patternList.Add("n + v")
        End If

        ' One Random instance serves the whole run. The parameterless constructor seeds from the
        ' clock, so instances created in quick succession could repeat sequences.
        Dim myRandom As New Random
        ' Items still holds the previous exercises until CreateExercises runs.
        Me.Expressions.Clear()

        Dim variableIndex As Integer = 0

        For i = 0 To Me.NumberOfExercises - 1
            Dim expression As New EquationsDefinedVariableExpression
            expression.MaxDecimalPlaces = Me.MaxDecimalPlaces
            ' Next(Count) returns 0 to Count - 1, so each exercise picks one active pattern with
            ' equal chance, and the same pattern may be picked for several exercises.
            variableIndex = myRandom.Next(patternList.Count)

            'generate the pattern of the expression
            expression.Pattern = CStr(patternList(variableIndex))

            Me.Expressions.Add(expression)
        Next i

        ' Both lists are built once and indexed by the value Math.Utilities.GetDecimalCounter
        ' returns for each 'd' or 'e' token.
        Dim exponentList As Integer() = Math.Utilities.GetExponents(Me.Exponents, 100)
        Dim decimalPlaceList As Integer() = Math.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

        Dim val As String = String.Empty
        Dim decimalValue As Integer
        Dim decimalNumber As Integer
        Dim numberValue As Integer
        Dim variableValue As Integer
        Dim decimalString As String = String.Empty
        Dim exponentValue As String = String.Empty
        ' Counts exercises kept even though they duplicate an earlier one.
        DuplicateCount = 0

        'Pick a good variable value
        For i = 0 To 10
            ' Up to 11 draws are made to avoid a variable value of zero. If the range holds only
            ' 0, or every draw hits 0, the value stays 0; with a range of -2 to 2 each draw has a
            ' 1 in 5 chance of 0. This one value is shared by all expressions and written into the
            ' instructions.
            variableValue = myRandom.Next(minimum, maximum + 1)
            If variableValue <> 0 Then Exit For
        Next

        'Set the instructions
        Me.Instructions.Text = "Evaluate each expression when " & Me.VariableLetter & " = " & CStr(variableValue) & "."

        'creates the exercises with the number of indicators in the pattern set.
        For i = 0 To Me.Expressions.Count - 1
            Dim expression As EquationsDefinedVariableExpression = Me.Expressions(i)
            Dim isFraction As Boolean
            ' A '/' anywhere in the pattern marks it as a fraction, which makes its 'n' and 'd'
            ' tokens redraw zeros.
            If expression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then isFraction = True Else isFraction = False

            'repeats the expression while it duplicates an earlier one
            For x As Integer = 0 To 20

                ' Don't want infinite loop if trying to avoid duplicates in a small pool of possibilities.
                For x2 As Integer = 0 To 20

                    ' Two nested loops of 21 attempts each run here. The inner loop retries until
                    ' a solution exists and meets the limits; the outer loop retries while the
                    ' result matches an earlier expression, allowing at most 441 attempts per
                    ' exercise. Each attempt rebuilds the components from scratch.
                    expression.ParseComponents.Clear()

                    For j As Integer = 0 To expression.Pattern.Length - 1
                        ' The pattern is read one character at a time, so each token is a single
                        ' letter or symbol. Characters not listed below produce no component, and
                        ' neither do '=' or spaces.
                        val = expression.Pattern.Substring(j, 1)

                        Select Case val
                            Case "v"
                                ' Every 'v' carries the same variableValue.
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.Variable, CStr(variableValue))
                                expression.ParseComponents.Add(component)
                            Case "n"
                                'This loop exists so that fractional numerators can be zero if desired
                                If isFraction Then
                                    'allow up to approximately 10% of the variables to be zero
                                    For y As Integer = 0 To 10
                                        ' For fraction patterns a zero is redrawn up to 11 times,
                                        ' but it can still survive if every draw is zero.
                                        numberValue = myRandom.Next(minimum, maximum + 1)
                                        If numberValue <> 0 Then Exit For
                                    Next
                                Else
                                    ' Outside fractions a zero number is kept as drawn.
                                    numberValue = myRandom.Next(minimum, maximum + 1)
                                End If
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, CStr(numberValue))
                                expression.ParseComponents.Add(component)
                            Case "d"
                                If isFraction Then
                                    For y As Integer = 0 To 10
                                        decimalNumber = myRandom.Next(minimum, maximum + 1)
                                        If decimalNumber <> 0 Then Exit For
                                    Next
                                Else
                                    decimalNumber = myRandom.Next(minimum, maximum + 1)
                                End If
                                decimalValue = decimalPlaceList(Math.Utilities.GetDecimalCounter())
                                ' With decimalNumber 37 and 2 places, GetDecimalValue returns the
                                ' text for 0.37.
                                decimalString = GetDecimalValue(decimalNumber, decimalValue)
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, decimalString)
                                expression.ParseComponents.Add(component)
                            Case "e"
                                ' Exponents use the same counter function as decimals and take
                                ' their entry from exponentList.
                                exponentValue = CStr(exponentList(Math.Utilities.GetDecimalCounter()))
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, exponentValue)
                                expression.ParseComponents.Add(component)
                            Case "("
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, val)
                                expression.ParseComponents.Add(component)
                            Case ")"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, val)
                                expression.ParseComponents.Add(component)
                            Case "*"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, val)
                                expression.ParseComponents.Add(component)
                            Case "/"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, val)
                                expression.ParseComponents.Add(component)
                            Case "+"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, val)
                                expression.ParseComponents.Add(component)
                            Case "-"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, val)
                                expression.ParseComponents.Add(component)
                            Case "["
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, val)
                                expression.ParseComponents.Add(component)
                            Case "]"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, val)
                                expression.ParseComponents.Add(component)
                            Case "{"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, val)
                                expression.ParseComponents.Add(component)
                            Case "}"
                                Dim component As New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, val)
                                expression.ParseComponents.Add(component)
                            Case "="
                                'do nothing
                            Case " "
                                'do nothing
                        End Select
                    Next

                    ' The finished component list is handed to the expression before
                    ' CalculateSolution evaluates it.
                    expression.SetParseValue()

                    'try again if no solution can be calculated
                    If expression.CalculateSolution() = False Then
                        ' Continue For starts the next inner attempt. After the 21st attempt the
                        ' loop simply ends, so the last components are kept even if they failed a
                        ' check.
                        Continue For
                    End If

                    If Me.LimitNegativeSolutions Then
                        If expression.SolutionValue < 0 Then Continue For
                    End If
                    If Me.LimitFractionalSolutions Then
                        Dim integralPart, fractionalPart As Decimal
                        ' Truncate cuts toward zero. A solution of -2.5 gives an integral part of
                        ' -2 and a fractional part of -0.5, so it is rejected; 4.0 passes.
                        integralPart = Truncate(expression.SolutionValue)
                        fractionalPart = expression.SolutionValue - integralPart
                        If fractionalPart <> 0 Then Continue For
                    End If

                    'all conditions met, therefore exit for loop
                    Exit For
                Next

                'must compare expression to other expressions to not duplicate
                For j As Integer = 0 To (i - 1)
                    ' Two expressions count as equal only when they have the same number of
                    ' components and every component value matches in order. Only the Value text
                    ' is compared.
                    If (expression.ParseComponents.Count = Me.Expressions(j).ParseComponents.Count) Then
                        ' A mismatch with one earlier expression moves on to the next; a full
                        ' match stops the search with duplicateSolution True.
                        duplicateSolution = True
                        For k As Integer = 0 To (expression.ParseComponents.Count - 1)
                            If expression.ParseComponents(k).Value <> Me.Expressions(j).ParseComponents(k).Value Then
                                duplicateSolution = False
                            End If
                        Next
                        If duplicateSolution = False Then
                            Continue For
                        Else
                            'if both are true
                            Exit For
                        End If
                    Else
                        duplicateSolution = False
                        Continue For
                    End If
                Next

                'does not repeat itself
                If duplicateSolution = False Then
                    ' A unique expression is accepted and ends the outer loop for this exercise.
                    Exit For
                End If

                'solutions where the variables always have the same value (ie: a + 1 = diff)
                ' if diff found in range, dup solutions
                If (minimum = maximum And x = 10) Then
                    ' When the range holds a single value, every number token is that value, so
                    ' after 11 outer attempts the duplicate is accepted and counted instead of
                    ' trying all 21.
                    DuplicateCount += 1
                    Exit For
                End If

                'on the last try, keep the duplicate
                If (x = 20) Then
                    ' found a solution, but variable limits prevent creating a unique solution
                    DuplicateCount += 1
                Else
                    'clear the parse components collection before trying again
                    expression.ParseComponents.Clear()
                End If
            Next
        Next
        'this flag is to determine whether or not to show the field that counts duplicate exercises
        If (DuplicateCount > 0) Then
            ' Set only when duplicates were kept; this method does not reset it when a run has
            ' none.
            ShowDuplicates = True
        End If
    End Sub


    ''' <summary>
    ''' Scales an integer down by 10 to the power decimalPlace and formats it with that many places.
    ''' Value 37 with 2 places gives 37 × 0.01 = 0.37, and -5 with 1 place gives -0.5. Zero places
    ''' give a factor of 1, leaving the integer unchanged. CDec rounds the Double power to 15
    ''' significant digits, so the factor comes out exact for small place counts.
    ''' </summary>
    Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String

        'Get a small decimal value which will be used as a multiplicative factor with the 'whole' random number
        'to achieve a decimal of a certain decimal place
        Dim multiplicativeFactor As Decimal = CDec(Pow(0.1, decimalPlace))

        'Creates the decimal by taking the small multiplicative factor and multiplying by the random number
        Dim number As Decimal = CDec(value) * multiplicativeFactor

        'gets the number formatted to the given decimal places

        Return Math.Utilities.FormatNumber(number, decimalPlace, False)
    End Function

    ''' <summary>
    ''' Creates exercises.
    ''' </summary>
    Private Sub CreateExercises()
        ' Items is cleared and rebuilt with one exercise per expression in collection order, which
        ' is the positional pairing LoadExpressionsDisplay relies on.
        Me.Items.Clear()

        For Each exp As EquationsDefinedVariableExpression In Me.Expressions()
            Dim exercise As New EquationsDefinedVariableExercise(exp)
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Sub Refresh()

        ' The base refresh runs first, then fonts, answer lines and dimensions are reapplied to
        ' every item.
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Updates the exercise values.
    ''' </summary>
    Private Sub UpdateExerciseValues()
        ' Copies only the three display settings. The values and solutions already stored in the
        ' expressions are left alone, which is why ExerciseSetUpdate can call this without
        ' regenerating.
        For Each expression As EquationsDefinedVariableExpression In Me.Expressions()
            expression.VariableLetter = Me.VariableLetter
            expression.DotForMultiplication = Me.DotForMultiplication
            expression.PreventConsecutiveSymbols = Me.PreventConsecutiveSymbols
        Next
    End Sub

    ''' <summary>
    ''' Loads Equation display for EquationsDefinedVariable expressions
    ''' </summary>
    Private Sub LoadExpressionsDisplay()
        Dim i As Integer

        For Each expression As EquationsDefinedVariableExpression In Me.Expressions()
            ' MaxDecimalPlaces is reapplied so a changed limit takes effect without regeneration.
            expression.MaxDecimalPlaces = Me.MaxDecimalPlaces
            expression.SetDisplayValue()
        Next

        For Each exercise As EquationsDefinedVariableExercise In Me.Items()
            ' i starts at 0 by default and advances with each item, pairing the k-th item with the
            ' k-th expression; Items must not hold more entries than Expressions.
            exercise.Expression = Me.Expressions(i)
            i = i + 1
        Next
    End Sub

    Private Sub RefreshStructure()
        For Each exercise As EquationsDefinedVariableExercise In Me.Items()
            ' Formatting and numbering are applied to each item before answer lines are set.
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' set answer lines
        SetAnswerLines()

        ' Dimensions are calculated in a separate pass after SetAnswerLines, which first needs
        ' every item's label width.
        For Each exercise As EquationsDefinedVariableExercise In Me.Items()
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Gives all answer lines one shared width, the widest answer label: label widths of 40, 55 and
    ''' 48 give every line a width of 55, so the lines align. With no items, both loops do nothing.
    ''' </summary>
    Private Sub SetAnswerLines()
        ' AnswerLine is the property behind the "Answer Lines" grid row.
        Dim show As Boolean = Me.AnswerLine

        Dim tmpI As Integer
        Dim maxW As Integer = 0
        For Each tex As Exercise In Me.Items()
            tmpI = tex.AcquireAnswerLabelWidth
            If tmpI > maxW Then maxW = tmpI
        Next

        For Each tex As Exercise In Me.Items()
            tex.AnswerLineWidth = maxW
            tex.SetAnswerLineVisibility(show)
        Next
    End Sub

#End Region

#Region "File IO"

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' The element name and namespace are what the document loader must match; ElementName is
        ' set in the constructor.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Properties in the "General" category are written first, and ReadElement reads the same
        ' category back.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Patterns are saved with the document, so reopening it restores this set's patterns
        ' rather than the application-level file's.
        writer = WritePatternsCollection(writer)

        writer = MyBase.WriteElement(writer)

        ' ReadExercises walks this container's children and turns each child element of an
        ' exercise into an expression.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each tex As EquationsDefinedVariableExercise In Me.Items()
            writer = tex.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Only the settings are written here, without patterns or exercises; ReadOptions reads
        ' them back using the same category.
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            ' A null iterator is ignored without error.
            Exit Sub
        End If

        ' Properties are read first; then patterns replace the ones loaded by the constructor, and
        ' expressions are appended. No items are built here; SetupAfterOpen builds them from
        ' Expressions.
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' SelectDescendants searches everything below the current node, so the first Patterns
        ' element found is used.
        Dim iteratorPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        ReadPatternsCollection(iteratorPatterns)

        Dim iteratorExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ReadExercises(iteratorExercises)

        MyBase.ReadElement(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)
    End Sub

    Private Function WritePatternsCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' Writes active before value; both readers take the attributes by position, so this order
        ' must be kept. CStr of a Boolean writes "True" or "False", which CBool reads back.
        writer.WriteStartElement("Patterns", "http://www.zallalor.com")
        For Each pat As PatternItem In Me.Patterns
            writer.WriteStartElement("Pattern")
            writer.WriteAttributeString("active", CStr(pat.Active))
            writer.WriteAttributeString("value", pat.Value)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    '''  Reads Patterns collection from XDE file
    ''' </summary>
    Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
        If iteratorPatterns Is Nothing Then
            Exit Sub
        End If

        ' Clearing first means the constructor's patterns are replaced, not appended to. If the
        ' document has no entries, Patterns stays empty and GenerateNewData falls back to "n + v".
        Me.Patterns.Clear()

        'move to Patterns element
        iteratorPatterns.MoveNext()

        iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)

        If iteratorPatterns.Count > 0 Then
            Dim pattern As PatternItem

            'selecting all of the pattern elements 
            While iteratorPatterns.MoveNext()

                ' The active flag and pattern text are taken by attribute position, first and then
                ' second.
                Dim iteratorSinglePatterns As XPathNodeIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)

                pattern = New PatternItem
                iteratorSinglePatterns.Current.MoveToFirstAttribute()
                pattern.Active = CBool(iteratorSinglePatterns.Current.Value)
                iteratorSinglePatterns.Current.MoveToNextAttribute()
                pattern.Value = iteratorSinglePatterns.Current.Value

                Me.Patterns.Add(pattern)
            End While
        End If
    End Sub

    ''' <summary>
    '''  Reads Exercises from XDE file.
    ''' </summary>
    Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
        'move to Exercises element
        iteratorExercises.MoveNext()

        ' Each child element of an exercise element becomes its own expression, with
        ' MaxDecimalPlaces set before ReadXml; the results are appended to whatever Expressions
        ' already holds.
        iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)

        If iteratorExercises.Count > 0 Then
            While iteratorExercises.MoveNext()
                Dim iteratorSingleExercise As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                While iteratorSingleExercise.MoveNext()
                    Dim exercise As New EquationsDefinedVariableExpression
                    exercise.MaxDecimalPlaces = Me.MaxDecimalPlaces
                    exercise.ReadXml(iteratorSingleExercise)
                    Me.Expressions.Add(exercise)
                End While
            End While
        End If
    End Sub

#End Region

#Region "File Actions"

    ''' <summary>
    ''' Inline edit of a Exercise
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Null and non-exercise items return False. DirectCast below then assumes any exercise
        ' item passed in is this set's exercise type.
        If item Is Nothing Then Return False
        If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim myExercise = DirectCast(item, EquationsDefinedVariableExercise)

        ' When the inline edit reports a change, the answer bank entry at the exercise's index
        ' takes the new solution. Otherwise the function ends without a Return and yields False.
        If myExercise.Edit Then
            AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.Expression.Solution)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Edits the patterns collection for this exercise set.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        ' propertyId is not examined, so any call opens the patterns editor on the current
        ' Patterns. On OK the editor's collection replaces Patterns outright and the whole set is
        ' regenerated; on any other result the function yields False. The Using block disposes the
        ' dialog either way.
        Using patternsEditor As New EquationsDefinedVariablePatternsEditor(Me.Patterns)
        Dim result As Windows.Forms.DialogResult

        result = patternsEditor.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            Me._patterns = patternsEditor.Patterns
            Me.ExerciseSetGenerate()
            Return True
        End If
        End Using

    End Function

#End Region

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies fields shallowly, so the two collections are cloned next and the
        ' copy does not share the original's collection objects before the final Clone(Object)
        ' call.
        Dim newEquationsDefinedVariable As EquationsDefinedVariable = DirectCast(Me.MemberwiseClone, EquationsDefinedVariable)
        'clone the collections
        newEquationsDefinedVariable._expressions = DirectCast(Me.Expressions.Clone, TCollection(Of EquationsDefinedVariableExpression))
        newEquationsDefinedVariable._patterns = DirectCast(Me.Patterns.Clone, TCollection(Of PatternItem))


        newEquationsDefinedVariable = DirectCast(Clone(newEquationsDefinedVariable), EquationsDefinedVariable)

        Return newEquationsDefinedVariable
    End Function
End Class
End Namespace
