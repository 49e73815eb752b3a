' Builds a set of single-variable equation exercises from text patterns, shows its settings in a
' property grid, and saves and loads itself as XML. Patterns come from a patterns file when the
' object is constructed, with built-in defaults as the fallback, and saved XML can later replace
' them. GenerateNewData picks a random active pattern for each exercise and fills its placeholder
' characters with random values, retrying until the solution fits the limits and the expression
' differs from earlier ones. CreateExercises wraps each expression in an EquationsIExercise,
' UpdateExerciseValues copies the display-only choices onto each expression, and
' LoadExpressionsDisplay rebuilds the text and reattaches expressions to items by position.
' Expressions and Items are kept in the same order, so index i in one matches index i in the
' other.
Namespace Algebra
''' <summary>
''' Generate, update and open each run their steps in a fixed order and then hand over to the base
''' ExerciseSet. Every grid row binds to a property of this object by name.
''' </summary>
Public Class EquationsI
    Inherits DocData.ExerciseSet

#Region "Collections"

    ''' <summary>
    ''' Holds one expression per exercise, in the same order as Items. GenerateNewData clears and
    ''' refills it, while ReadExercises only appends to it.
    ''' </summary>
    Public ReadOnly Property Expressions() As MyCollections.TCollection(Of EquationsExpression)
        Get
            Return Me._expressions
        End Get
    End Property
    Private _expressions As New MyCollections.TCollection(Of EquationsExpression)

    ''' <summary>
    ''' Holds each pattern string with its active flag. Only active patterns are candidates during
    ''' generation.
    ''' </summary>
    Public ReadOnly Property Patterns() As MyCollections.TCollection(Of PatternItem)
        Get
            Return Me._patterns
        End Get
    End Property
    ''' <summary>
    ''' Several places assign a new collection to this field rather than changing the existing one:
    ''' the default fallback, the patterns editor and Clone. A reference obtained from Patterns
    ''' before such an assignment still points to the old collection.
    ''' </summary>
    Private _patterns As New MyCollections.TCollection(Of PatternItem)

#End Region

#Region "Dialog Properties"

    ''' <summary>
    ''' This is the upper inclusive bound for random values. Generation draws with Next(rangeMin,
    ''' rangeMax + 1), and the grid validator keeps the entry within -99 to 99.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property RangeHigh() As Integer
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal Value As Integer)
            Me._rangeHigh = Value
        End Set
    End Property
    ''' <summary>
    ''' With RangeLow at 1, this default makes every drawn value an integer from 1 to 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9

    ''' <summary>
    ''' The setter does no checking of its own. GenerateNewData passes this value together with
    ''' RangeHigh through Math.Utilities.CheckMinValue before using it.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {-99, 99})> _
    Public Property RangeLow() As Integer
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal Value As Integer)
            Me._rangeLow = Value
        End Set
    End Property
    Private _rangeLow As Integer = 1

    ''' <summary>
    ''' Holds a text setting edited through a custom editor. Math.Utilities.GetDecimalPlaces turns
    ''' it into a table of 100 decimal-place counts, which the 'd' placeholders read.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property DecimalPlaces() As String
        Get
            Return Me._decimalPlaces
        End Get
        Set(ByVal Value As String)
            Me._decimalPlaces = Value
        End Set
    End Property
    ''' <summary>
    ''' The field is a String, so VB converts the Integer literal 0 to "0".
    ''' </summary>
    Private _decimalPlaces As String = 0

    ''' <summary>
    ''' Limits the decimals shown in each solution. It is copied onto every expression when the
    ''' expression is created, read from XML or redisplayed, and the grid validator keeps it between
    ''' 0 and 5.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {0, 5})> _
    Public Property MaxDecimalPlaces() As Integer
        Get
            Return Me._maxDecimalPlaces
        End Get
        Set(ByVal Value As Integer)
            Me._maxDecimalPlaces = Value
        End Set
    End Property
    Private _maxDecimalPlaces As Integer = 2

    ''' <summary>
    ''' Holds a text setting parsed by Math.Utilities.GetExponents into a table of 100 exponent
    ''' values, which the 'e' placeholders read.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorExponents), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property Exponents() As String
        Get
            Return Me._exponents
        End Get
        Set(ByVal Value As String)
            Me._exponents = Value
        End Set
    End Property
    ''' <summary>
    ''' As with DecimalPlaces, VB converts the Integer literal 2 to the string "2".
    ''' </summary>
    Private _exponents As String = 2

    ''' <summary>
    ''' The setter replaces any incoming value with an empty string, so this property never holds
    ''' data. It only gives the grid a button row.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property EditPatterns() As String
        Get
            Return Me._editPatterns
        End Get
        Set(ByVal Value As String)
            Value = String.Empty
            Me._editPatterns = Value
        End Set
    End Property
    Private _editPatterns As String = String.Empty

    ''' <summary>
    ''' When the value is Mixed, UpdateExerciseValues picks a side separately for each expression
    ''' instead of using one side for all.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Left Side", "Right Side", "Mixed")> _
    Public Property VariableSide() As VariableSideEnumeration
        Get
            Return Me._variableSide
        End Get
        Set(ByVal Value As VariableSideEnumeration)
            Me._variableSide = Value
        End Set
    End Property
    Private _variableSide As VariableSideEnumeration = VariableSideEnumeration.LeftSide

    ''' <summary>
    ''' When this is set, an attempt whose SolutionValue is below zero is rejected and retried.
    ''' After 21 rejected attempts the last one is kept anyway, which is why the grid text says
    ''' "where possible".
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property LimitNegativeSolutions() As Boolean
        Get
            Return Me._limitNegativeSolutions
        End Get
        Set(ByVal value As Boolean)
            Me._limitNegativeSolutions = value
        End Set
    End Property
    Private _limitNegativeSolutions As Boolean

    ''' <summary>
    ''' When this is set, an attempt with a nonzero fractional part is rejected, with the same
    ''' 21-attempt cap as LimitNegativeSolutions.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property LimitFractionalSolutions() As Boolean
        Get
            Return Me._limitFractionalSolutions
        End Get
        Set(ByVal value As Boolean)
            Me._limitFractionalSolutions = value
        End Set
    End Property
    Private _limitFractionalSolutions As Boolean

    ''' <summary>
    ''' Holds variable letters separated by "|", for example "x|y|z". Each expression gets one
    ''' letter chosen at random from the list.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property VariableLetters() As String
        Get
            Return Me._variableLetters
        End Get
        Set(ByVal value As String)
            Me._variableLetters = value
        End Set
    End Property
    Private _variableLetters As String = "y"

    ''' <summary>
    ''' Only UpdateExerciseValues copies this onto the expressions. A change therefore needs an
    ''' update, not a regeneration.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property DotForMultiplication() As Boolean
        Get
            Return Me._dotForMultiplication
        End Get
        Set(ByVal value As Boolean)
            Me._dotForMultiplication = value
        End Set
    End Property
    Private _dotForMultiplication As Boolean

    ''' <summary>
    ''' Like DotForMultiplication, this is copied onto each expression during an update and does not
    ''' affect the generated numbers.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property PreventConsecutiveSymbols() As Boolean
        Get
            Return Me._preventConsecutiveSymbols
        End Get
        Set(ByVal value As Boolean)
            Me._preventConsecutiveSymbols = value
        End Set
    End Property
    Private _preventConsecutiveSymbols As Boolean

#End Region

#Region "PropertyGrid Properties"

    ''' <summary>
    ''' Builds the grid rows in this order: the base class's initial rows, the answer-line checkbox,
    ''' this set's own rows, then the base class's final rows. Rows tagged ExerciseSetGenerate are
    ''' the settings GenerateNewData reads. Rows tagged ExerciseSetUpdate are the ones
    ''' UpdateExerciseValues reads.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        ' A missing grid is reported at once, before any base-class rows are appended.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Get the initial generic properties foe the ExerciseSet
        '
        Dim iterator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim iteratorParent As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        iterator = GetInitialProperties(propGrid)

        ' Binds to the inherited AnswerLine property, which SetAnswerLines reads to show or hide
        ' each exercise's line.
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        iteratorParent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        iteratorParent.Property.Comment = "Determines whether an answer line is provided for each exercise."

        ' Get specific properties for the document's elements
        '
        Dim strRangeLow As String = (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) + " to " + (99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        ' Both range rows reuse the same "-99 to 99" text. It is formatted with the current
        ' culture and matches the bounds of the validator attributes.
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        iteratorParent.Property.Comment = "Sets the high end of the value range. Valid values: " + strRangeLow
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        iteratorParent.Property.Comment = "Sets the low end of the value range. Valid values: " + strRangeLow
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        ' This row uses the literal id 8001 instead of an enumeration member. Its editing comes
        ' from the Editor attribute on DecimalPlaces.
        iteratorParent = propGrid.AppendProperty(iterator, 8001, "Decimals", Me, "DecimalPlaces", "")
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent.Property.Comment = "Sets the number of decimal places in the decimal values."
        ' The up-down feel steps the value, and the 0 to 5 validator on MaxDecimalPlaces limits
        ' it.
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.UpDownButton1, "Decimals in Solution", Me, "MaxDecimalPlaces", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        iteratorParent.Property.Comment = "Limits the number of decimal places appearing in the solution."
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.General, "Exponents", Me, "Exponents", "")
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent.Property.Comment = "Sets the number of exponents."

        ' The edit-button feel turns this row into a clickable button. Its Tag is DocumentRefresh
        ' rather than a generate tag.
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.ButtonEditElement, "Edit Patterns", Me, "EditPatterns", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        iteratorParent.Property.Comment = "Opens the patterns editor."

        ' The grid shows the enumeration values with the names given in the
        ' PropertyValueDisplayedAs attribute on VariableSide.
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.General, "Variable Side", Me, "VariableSide", "")
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        iteratorParent.Property.Comment = "Sets the side of the equation that the variable will be placed."
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.CheckBox, "Limit Negative Solutions", Me, "LimitNegativeSolutions", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        iteratorParent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent.Property.Comment = "Limits negative solutions where possible."
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.CheckBox, "Limit Fractional Solutions", Me, "LimitFractionalSolutions", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        iteratorParent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        iteratorParent.Property.Comment = "Limits fractional solutions where possible."

        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.General, "Variable Letters", Me, "VariableLetters", "")
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        iteratorParent.Property.Comment = "Sets the letters to represent the variables."
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.CheckBox, "Use Dot for Multiplication", Me, "DotForMultiplication", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        iteratorParent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        iteratorParent.Property.Comment = "Determines whether a dot is used rather than the common multiplication symbol to indicate multiplication."
        iteratorParent = propGrid.AppendProperty(iterator, Enums.PropertyIdEnumeration.CheckBox, "Prevent Consecutive Symbols", Me, "PreventConsecutiveSymbols", "")
        iteratorParent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        iteratorParent.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        iteratorParent.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        iteratorParent.Property.Comment = "If checked, negative values are automatically enclosed in parentheses to prevent consecutive symbols. Example: y+-5 becomes y+(-5)"

        ' Get the final generic properties for the ExerciseSet
        '
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Sets the element name that WriteElement uses as the XML tag, plus the display name and
    ''' instructions. It enables the answer bank and loads the patterns, so a new set has patterns
    ''' before its first generation.
    ''' </summary>
    Public Sub New()

        Me.ElementName = "Algebra.EquationsI"
        Me.Name = "Equations - Single Variable (One Side)"
        Me.Instructions.Text = "Solve for the variable."

        Me.HasAnswerBank = True

        ' Load patterns collection
        Me.LoadPatternsCollection()

    End Sub

    ''' <summary>
    ''' Falls back to GetDefaultPatterns in four cases: no usable file path, a document that fails
    ''' to load, a root that is not EquationsIPatterns, or no pattern elements found. Each pattern
    ''' element is read by position, with the first attribute as the active flag and the second as
    ''' the value. This matches the order WritePatternsCollection uses.
    ''' </summary>
    Private Sub LoadPatternsCollection()

        ' Get the patterns file
        Dim fileName As String = EquationsIUtilities.VerifyFilePath(ApplicationSettings.EquationsIPatternsFilePath)
        ' An empty path from VerifyFilePath counts as no usable file.
        If fileName = String.Empty Then
            _patterns = EquationsIUtilities.GetDefaultPatterns()
            Exit Sub
        End If

        ' The new document is replaced at once by the result of GetXmlDocument, and Nothing from
        ' that call means the load failed.
        Dim doc As New System.Xml.XmlDocument()

        doc = EquationsIUtilities.GetXmlDocument(fileName)

        If doc Is Nothing Then
            _patterns = EquationsIUtilities.GetDefaultPatterns()
            Exit Sub
        End If

        ' The navigator starts at the document root. FileIsMatch checks it, and then it is
        ' searched for the Patterns element.
        Dim nav As System.Xml.XPath.XPathNavigator = doc.CreateNavigator()

        ' Test if file is type EquationsIPatterns
        '
        If EquationsIUtilities.FileIsMatch(nav, "EquationsIPatterns") = False Then
            _patterns = EquationsIUtilities.GetDefaultPatterns()
            Exit Sub
        End If

        ' Read in the patterns
        '
        Dim iterator As System.Xml.XPath.XPathNodeIterator
        Dim pattern As PatternItem

        ' Searches in the document namespace, with matchSelf True, for the first Patterns element
        ' anywhere below the root. MoveNext positions the iterator on it.
        iterator = nav.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        iterator.MoveNext()

        ' Replaces the iterator with one over the Patterns element's child elements, each expected
        ' to be one pattern.
        iterator = iterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If iterator.Count > 0 Then
            Do While iterator.MoveNext()
                pattern = New PatternItem
                ' This moves the iterator's shared Current navigator onto the element's first
                ' attribute. That is why MoveToParent is called below.
                iterator.Current.MoveToFirstAttribute()
                ' CBool parses the "True" or "False" text that WritePatternsCollection writes. Any
                ' other text makes the conversion throw.
                pattern.Active = CBool(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                pattern.Value = iterator.Current.Value
                Me.Patterns.Add(pattern)
                ' Returns the navigator from the attribute to the pattern element, so the next
                ' MoveNext continues among the sibling elements.
                iterator.Current.MoveToParent()
            Loop
        End If

        ' A Patterns element with no children leaves the collection empty, so the defaults replace
        ' it here.
        If Me.Patterns.Count = 0 Then
            _patterns = EquationsIUtilities.GetDefaultPatterns()
        End If

    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' The order matters. CreateExercises needs the new expressions to build one item for each. The
    ''' display text is rebuilt only after the letter, side and symbol settings are on each
    ''' expression, and the base class runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        ' Populate the Expressions collection
        '
        Me.GenerateNewData()
        Me.CreateExercises()
        Me.UpdateExerciseValues()

        ' Set the exercise text from parse component data
        '
        Me.LoadExpressionsDisplay()

        ' Allow new exercises to be draw
        '
        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Keeps every generated number and only reapplies the display settings. The letters, and the
    ''' sides when the setting is Mixed, are drawn at random again on every update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        Me.UpdateExerciseValues()

        ' Set the exercise text from parse component data
        '
        Me.LoadExpressionsDisplay()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Used after loading, when Expressions has been filled from XML but Items has not.
    ''' UpdateExerciseValues is not called here, so the expressions keep the letter and side values
    ''' they have after loading instead of new random ones.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        Me.CreateExercises()
        Me.LoadExpressionsDisplay()
        Me.RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    ''' <summary>
    ''' Placeholders in each pattern are handled one character at a time. 'v' is the variable value,
    ''' reused for every 'v' in the same attempt. 'n' is an integer, 'd' a decimal and 'e' an
    ''' exponent. Brackets and operators become symbol components, and '=', spaces and any other
    ''' character produce nothing. Each expression gets up to 21 attempts to find a solution that
    ''' calculates and meets the limits, nested inside up to 21 tries to differ from the earlier
    ''' expressions.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim decimalValues() As Integer
        Dim decimalValue As Integer
        Dim exponentValues() As Integer
        Dim exponentValue As Integer
        Dim parseDecimal As String
        Dim parseExponent As String

        Dim parseExpression As EquationsExpression
        Dim checkForFraction As Boolean

        Dim rndGenerator As Random

        Dim parseValue As Integer
        Dim variableValue As Integer
        Dim integerValue As Integer
        Dim decimalNumber As Integer
        Dim newComponent As ParseComponent
        Dim parseChar As String

        Dim rangeCheck As Boolean
        Dim isDuplicate As Boolean

        Dim count1 As Integer
        Dim count2 As Integer
        Dim recursiveCount As Integer
        Dim attemptCount As Integer
        Dim retryCount As Integer
        Dim duplicateIndex As Integer
        Dim componentIndex As Integer

        ' Local copies are used so that the CheckMinValue adjustment never writes back to
        ' RangeLow.
        Dim rangeMin As Integer = Me.RangeLow
        Dim rangeMax As Integer = Me.RangeHigh

        ' Set the range values and check for error
        '
        rangeMin = Math.Utilities.CheckMinValue(rangeMin, rangeMax)

        ' Check patterns collections to set alternatives
        '
        Dim arrayPatterns As New ArrayList
        Dim pattern As PatternItem
        For Each pattern In Me.Patterns
            If pattern.Active Then
                arrayPatterns.Add(pattern.Value)
            End If
        Next

        ' If no pattern is active, "n + v" is used, so generation always has at least one pattern.
        If arrayPatterns.Count = 0 Then
            arrayPatterns.Add("n + v")
        End If

        ' Create the random number generator
        '
        rndGenerator = New Random

        ' Clear the Expressions from their parse components
        '
        Expressions.Clear()

        ' Create the Expressions and add to the collection
        ' This can occur before the exponents, decimal places, and parse char checks
        ' and can use the same pattern item many times
        '
        For count1 = 0 To NumberOfExercises - 1
            parseExpression = New EquationsExpression
            parseExpression.MaxDecimalPlaces = Me.MaxDecimalPlaces
            ' Next(Count) returns an index from 0 to Count - 1 with equal chance, so the same
            ' pattern can be chosen for many exercises.
            parseValue = rndGenerator.Next(arrayPatterns.Count)
            parseExpression.Pattern = arrayPatterns(parseValue)
            Me.Expressions.Add(parseExpression)
        Next

        ' Acquire the exponents and decimal values to be used
        ' throughout the patterns
        '
        exponentValues = Math.Utilities.GetExponents(Me.Exponents, 100)
        ' Both tables have 100 entries. The placeholders below index them with
        ' Math.Utilities.GetDecimalCounter().
        decimalValues = Math.Utilities.GetDecimalPlaces(Me.DecimalPlaces, 100)

        ' Reset the values used for the parse components
        '
        parseDecimal = String.Empty
        parseChar = String.Empty
        parseExponent = String.Empty
        ' Resetting here means DuplicateCount reflects only this generation run.
        Me.DuplicateCount = 0

        ' For each expression, determine if the pattern needs to be parsed for
        ' fractional values and parse it accordingly
        '
        For count1 = 0 To Me.Expressions.Count - 1
            parseExpression = Me.Expressions(count1)
            ' A "/" anywhere in the pattern turns on zero avoidance. Variable, integer and decimal
            ' values are then redrawn up to 11 times while they are zero. If all 11 draws are
            ' zero, as they must be for a range of 0 to 0, the zero is kept.
            If parseExpression.Pattern.IndexOf("/", StringComparison.Ordinal) > -1 Then
                checkForFraction = True
            Else
                checkForFraction = False
            End If
            ' For each expression up to the recursive limit,
            ' acquire the parse components for each group of elements
            '
            For recursiveCount = 0 To 20
                ' Attempt to create a valid solution
                ' Up to 21 times
                '
                For attemptCount = 0 To 20

                    ' Clear the expression of its old parse components
                    '
                    parseExpression.ParseComponents.Clear()
                    ' The first 'v' in an attempt draws the value and sets rangeCheck, and later
                    ' 'v's reuse it. If every zero-avoiding draw is zero, rangeCheck stays False
                    ' and the next 'v' draws again.
                    rangeCheck = False

                    ' For each value in the pattern, add a component to the expression
                    '
                    For count2 = 0 To parseExpression.Pattern.Length - 1
                        ' Only single characters are read, so digits written in a pattern match no
                        ' Case and add no component.
                        parseChar = parseExpression.Pattern.Substring(count2, 1)
                        Select Case parseChar
                            Case "v"
                                If Not rangeCheck Then
                                    If checkForFraction Then
                                        ' Set the range to a non-zero value up to 11 times
                                        For retryCount = 0 To 10
                                            ' The upper bound of Next is exclusive, hence the +1.
                                            ' A range of 1 to 9 becomes Next(1, 10), which returns
                                            ' 1 through 9.
                                            variableValue = rndGenerator.Next(rangeMin, rangeMax + 1)
                                            If variableValue <> 0 Then
                                                rangeCheck = True
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        variableValue = rndGenerator.Next(rangeMin, rangeMax + 1)
                                        rangeCheck = True
                                    End If
                                End If
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Variable, variableValue)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "n"
                                If checkForFraction Then
                                    For retryCount = 0 To 10
                                        integerValue = rndGenerator.Next(rangeMin, rangeMax + 1)
                                        If integerValue <> 0 Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    integerValue = rndGenerator.Next(rangeMin, rangeMax + 1)
                                End If
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberInteger, integerValue)
                                parseExpression.ParseComponents.Add(newComponent)
                                ' Check for decimal
                            Case "d"
                                If checkForFraction Then
                                    For retryCount = 0 To 10
                                        decimalNumber = rndGenerator.Next(rangeMin, rangeMax + 1)
                                        If decimalNumber <> 0 Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    decimalNumber = rndGenerator.Next(rangeMin, rangeMax + 1)
                                End If
                                ' The decimal-place count is taken from the table built from
                                ' DecimalPlaces. GetDecimalValue then turns the drawn integer into
                                ' text with that many decimals.
                                decimalValue = decimalValues(Math.Utilities.GetDecimalCounter())
                                parseDecimal = GetDecimalValue(decimalNumber, decimalValue)
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.NumberDecimal, parseDecimal)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "e"
                                ' The exponent is drawn from its own table but with the same
                                ' counter used for decimals. The integer is converted to String
                                ' implicitly.
                                exponentValue = exponentValues(Math.Utilities.GetDecimalCounter())
                                parseExponent = exponentValue
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.Exponent, parseExponent)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "("
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftParenthesis, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case ")"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightParenthesis, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "*"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolMultiply, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "/"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolDivision, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "+"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolAddition, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "-"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.SymbolSubtraction, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "["
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftBracket, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "]"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightBracket, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "{"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.LeftCurlyBrace, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            Case "}"
                                newComponent = New ParseComponent(AlgebraComponentTypeEnumeration.RightCurlyBrace, parseChar)
                                parseExpression.ParseComponents.Add(newComponent)
                            ' The equals sign and spaces are layout in the pattern and create no
                            ' component.
                            Case "="
                                ' Skip
                            Case " "
                                ' Skip
                        End Select
                    Next

                    ' Set the parse value
                    '
                    parseExpression.SetParseValue()

                    ' Calculate solution. If it fails,
                    ' repeat the attempt
                    '
                    If parseExpression.CalculateSolution = False Then
                        ' Continue For moves on to the next attempt of the innermost loop, which
                        ' clears the components and redraws all values.
                        Continue For
                    End If

                    ' Only negative solutions are rejected. A solution of 0 passes this check.
                    If Me.LimitNegativeSolutions Then
                        If parseExpression.SolutionValue < 0 Then
                            Continue For
                        End If
                    End If

                    ' Check for fractional solutions if limitFractionalSolutions is true
                    '
                    If Me.LimitFractionalSolutions Then
                        ' For example, 2.5 truncates to 2 and leaves 0.5, so the attempt is
                        ' rejected. -2.5 truncates to -2 and leaves -0.5, which is also rejected.
                        Dim trunc As Decimal = Decimal.Truncate(parseExpression.SolutionValue)
                        If parseExpression.SolutionValue - trunc <> 0 Then
                            Continue For
                        End If
                    End If

                    ' The attempt is accepted. If all 21 attempts were rejected, the loop ends
                    ' anyway and the components of the last attempt remain.
                    Exit For

                Next

                ' Check for duplicate expressions
                '
                For duplicateIndex = 0 To count1 - 1
                    ' If the expression has the same number
                    ' of parse components as the current...
                    '
                    If parseExpression.ParseComponents.Count = Me.Expressions(duplicateIndex).ParseComponents.Count Then
                        isDuplicate = True
                        ' And the same values for components,
                        ' the expression is a duplicate
                        '
                        For componentIndex = 0 To parseExpression.ParseComponents.Count - 1
                            ' One differing value is enough to rule out this earlier expression,
                            ' so the loop moves on to the next.
                            If parseExpression.ParseComponents(componentIndex).Value <> Me.Expressions(duplicateIndex).ParseComponents(componentIndex).Value Then
                                isDuplicate = False
                                Exit For
                            End If
                        Next
                        ' If no duplicate was found, check the remaining expressions
                        ' If one was found, exit the duplicate check loop
                        '
                        If isDuplicate = False Then
                            Continue For
                        Else
                            Exit For
                        End If
                        ' Otherwise, this expression is not a duplicate
                        '
                    Else
                        isDuplicate = False
                    End If
                Next

                ' If no duplicates were found, exit the recursive loop
                '
                If isDuplicate = False Then
                    ' The expression differs from every earlier one, so no further tries are
                    ' needed.
                    Exit For
                End If

                ' If the range is already a single value, no more checking
                ' is done. Add the duplicate count
                '
                If rangeMin = rangeMax And recursiveCount = 10 Then
                    ' When the range holds a single value, redrawing cannot change the numbers.
                    ' The search therefore stops after 11 tries and records the duplicate.
                    Me.DuplicateCount += 1
                    Exit For
                End If

                ' Once the limit is reached on recursive assignments,
                ' exit the loop. Increment the duplicate count
                '
                If recursiveCount = 20 Then
                    ' On the 21st try the duplicate is kept as it is and counted. On earlier tries
                    ' the components are cleared before the next try.
                    Me.DuplicateCount += 1
                Else
                    ' If duplicate, but not max, clear the parse components
                    ' and create a new expression
                    '
                    parseExpression.ParseComponents.Clear()
                End If

            Next

        Next

        ' ShowDuplicates is only ever set to True here. This method never clears it.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Shifts the decimal point left by decimalPlace digits and formats the result with that many
    ''' decimals. For example, value 37 with 2 places gives 37 × 0.01 = 0.37. Math.Pow works in
    ''' Double, and the result is converted implicitly to Decimal.
    ''' </summary>
    Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String

        Dim moveOne As Decimal = System.Math.Pow(0.1, decimalPlace)
        Dim moveValue As Decimal = value * moveOne


        Return Math.Utilities.FormatNumber(moveValue, decimalPlace, False)

    End Function

    ''' <summary>
    ''' Discards the current items and builds exactly one exercise per expression, in collection
    ''' order. The exercise and expression positions then correspond.
    ''' </summary>
    Private Sub CreateExercises()

        Me.Items.Clear()

        Dim newExercise As EquationsIExercise
        Dim newExpression As EquationsExpression
        For Each newExpression In Expressions
            newExercise = New EquationsIExercise(newExpression)
            Me.Items.Add(newExercise)
        Next

    End Sub

    ''' <summary>
    ''' The base refresh runs first, and then the exercise formatting and layout are redone.
    ''' </summary>
    Public Overrides Sub Refresh()

        MyBase.Refresh()
        Me.RefreshStructure()

    End Sub

    ''' <summary>
    ''' Splits VariableLetters on "|" and picks one entry per expression with Next(count). For
    ''' "x|y|z", count is 3 and each expression gets x, y or z.
    ''' </summary>
    Private Sub UpdateExerciseValues()

        Dim rndGenerator As New Random

        ' Parse VariableLetters into a string array
        '
        Dim separator As Char = "|"c
        Dim arrayVariables() As String = Me.VariableLetters.Split(separator)
        Dim count As Integer = arrayVariables.Length
        Dim counter As Integer

        Dim newExpression As EquationsExpression
        For Each newExpression In Expressions
            ' Set VariableLetter to random value
            '
            counter = rndGenerator.Next(count)
            newExpression.VariableLetter = arrayVariables(counter)

            newExpression.DotForMultiplication = Me.DotForMultiplication
            newExpression.PreventConsecutiveSymbols = Me.PreventConsecutiveSymbols

            ' Set the variable Side
            Select Case Me.VariableSide
                Case VariableSideEnumeration.LeftSide
                    newExpression.VariableSide = VariableSideEnumeration.LeftSide
                Case VariableSideEnumeration.RightSide
                    newExpression.VariableSide = VariableSideEnumeration.RightSide
                Case VariableSideEnumeration.Mixed
                    ' The integer 0 or 1 from Next(2) is assigned to the enumeration-typed
                    ' property. The side chosen is whichever members have those underlying values.
                    newExpression.VariableSide = rndGenerator.Next(2)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Sets MaxDecimalPlaces again before SetDisplayValue, so a changed limit shows without
    ''' regenerating. Items are then given expressions by position, which requires Expressions to
    ''' hold at least as many entries as Items.
    ''' </summary>
    Private Sub LoadExpressionsDisplay()

        Dim count1 As Integer
        Dim parseExpression As EquationsExpression
        For Each parseExpression In Expressions
            parseExpression.MaxDecimalPlaces = Me.MaxDecimalPlaces
            parseExpression.SetDisplayValue()
        Next

        Dim newExercise As EquationsIExercise
        For Each newExercise In Me.Items
            newExercise.Expression = Expressions(count1)
            count1 += 1
        Next

    End Sub

    ''' <summary>
    ''' Applies fonts and colors and then the answer lines. CalculateDimensions runs last, so it
    ''' sees the final width and visibility of each answer line.
    ''' </summary>
    Private Sub RefreshStructure()

        Dim newExercise As EquationsIExercise

        For Each newExercise In Me.Items
            newExercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            newExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        Me.SetAnswerLines()

        For Each newExercise In Me.Items
            newExercise.CalculateDimensions()
        Next

    End Sub

    ''' <summary>
    ''' Works in two passes. The first finds the widest answer label, starting from 0, and the
    ''' second gives every exercise that width so the lines line up. Labels 40, 65 and 52 wide give
    ''' all three lines a width of 65.
    ''' </summary>
    Private Sub SetAnswerLines()

        Dim exercise As Items.Exercise
        Dim width As Integer
        Dim widest As Integer

        Dim showAnswerLine As Boolean = Me.AnswerLine

        For Each exercise In Items
            width = exercise.AcquireAnswerLabelWidth()
            If width > widest Then
                widest = width
            End If
        Next

        For Each exercise In Items
            exercise.AnswerLineWidth = widest
            exercise.SetAnswerLineVisibility(showAnswerLine)
        Next

    End Sub

#End Region

#Region "Xml"

    ''' <summary>
    ''' Writes the root element named by ElementName, then the General properties, the patterns, the
    ''' base-class elements, and finally an Exercises element with each item's XML. ReadElement
    ''' finds Patterns and Exercises by name, not by position.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Write the start element
        '
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Write the property elements
        '
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the Patterns collection
        '
        writer = Me.WritePatternsCollection(writer)

        ' Write the generic ExerciseSet elements
        '
        writer = MyBase.WriteElement(writer)

        ' Write the Exercises
        '
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim newExercise As EquationsIExercise
        For Each newExercise In Me.Items
            writer = newExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings and the base options. Patterns and exercises are left out.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' Write the Options start element
        '
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Write the property elements
        '
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the generic ExerciseSet elements
        '
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads the General properties before the exercises, so MaxDecimalPlaces already has its saved
    ''' value when ReadExercises copies it onto each expression. Items are not rebuilt here, because
    ''' SetupAfterOpen does that.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Exit Sub
        End If

        ' Read in the property elements
        '
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Read in the Patterns
        '
        Dim iteratorPatterns As System.Xml.XPath.XPathNodeIterator
        ' SelectDescendants with matchSelf True also considers the current node itself.
        iteratorPatterns = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
        Me.ReadPatternsCollection(iteratorPatterns)

        ' Read in the Exercises
        '
        Dim iteratorExercises As System.Xml.XPath.XPathNodeIterator
        iteratorExercises = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        Me.ReadExercises(iteratorExercises)

        ' Read in the generic exercise set elements
        '
        MyBase.ReadElement(iterator)

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions. It reads only the General properties and the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Exit Sub
        End If

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Read in the generic exercise set elements
        '
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Pattern elements are written without a namespace argument, with the attributes "active" and
    ''' then "value". The Boolean becomes "True" or "False" implicitly, which CBool reads back.
    ''' </summary>
    Private Function WritePatternsCollection(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        writer.WriteStartElement("Patterns", "http://www.zallalor.com")
        Dim pattern As PatternItem
        For Each pattern In Me.Patterns
            writer.WriteStartElement("Pattern")
            writer.WriteAttributeString("active", pattern.Active)
            writer.WriteAttributeString("value", pattern.Value)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' The existing patterns, including those the constructor loaded from the file, are cleared
    ''' first, so the saved list replaces them completely.
    ''' </summary>
    Private Sub ReadPatternsCollection(ByVal iteratorPatterns As System.Xml.XPath.XPathNodeIterator)

        If iteratorPatterns Is Nothing Then
            Exit Sub
        End If

        Me.Patterns.Clear()

        iteratorPatterns.MoveNext()

        iteratorPatterns = iteratorPatterns.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If iteratorPatterns.Count > 0 Then
            Do While iteratorPatterns.MoveNext()
                Dim iteratorPattern As System.Xml.XPath.XPathNodeIterator = iteratorPatterns.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Dim pattern As New PatternItem
                iteratorPattern.Current.MoveToFirstAttribute()
                pattern.Active = CBool(iteratorPattern.Current.Value)
                iteratorPattern.Current.MoveToNextAttribute()
                pattern.Value = iteratorPattern.Current.Value
                Me.Patterns.Add(pattern)
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Walks from the Exercises element to each exercise child, and then to each element inside it.
    ''' Each of those becomes a new expression filled by ReadXml and appended to Expressions.
    ''' </summary>
    Private Sub ReadExercises(ByVal iteratorExercises As System.Xml.XPath.XPathNodeIterator)

        iteratorExercises.MoveNext()

        iteratorExercises = iteratorExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        If iteratorExercises.Count > 0 Then
            Do While iteratorExercises.MoveNext()
                Dim iteratorExercise As System.Xml.XPath.XPathNodeIterator = iteratorExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                Dim parseExpression As EquationsExpression
                Do While iteratorExercise.MoveNext()
                    parseExpression = New EquationsExpression
                    ' MaxDecimalPlaces is set before ReadXml, so the expression is read with the
                    ' limit that ReadElement has already loaded.
                    parseExpression.MaxDecimalPlaces = Me.MaxDecimalPlaces
                    parseExpression.ReadXml(iteratorExercise)
                    Me.Expressions.Add(parseExpression)
                Loop
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Only exercise items are edited. After a successful edit, the answer bank entry at the
    ''' exercise's index gets the new solution. In every other case the function ends without a
    ''' Return, so it yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If Not item Is Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim exercise As EquationsIExercise = CType(item, EquationsIExercise)
            If exercise.Edit() Then
                Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' The propertyId argument is not used. The editor opens on the current patterns. On OK its
    ''' collection replaces the field and the whole set is regenerated. Using disposes the dialog in
    ''' every case, and any other result returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean

        Using patternsEditor As New EquationsIPatternsEditor(Me.Patterns)
            Dim dr As DialogResult = patternsEditor.ShowDialog

            If dr = Windows.Forms.DialogResult.OK Then
                Me._patterns = patternsEditor.Patterns
                Me.ExerciseSetGenerate()
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing both collections with this object. Each
    ''' collection is therefore replaced by its own Clone result before the base class finishes
    ''' copying the inherited members.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' Create the new Exercise list
        Dim newEquationsI As EquationsI = Me.MemberwiseClone

        ' Clone the parse components collections
        ' Clone the patterns collection
        newEquationsI._expressions = Me.Expressions.Clone()
        newEquationsI._patterns = Me.Patterns.Clone()

        newEquationsI = MyBase.Clone(newEquationsI)

        Return newEquationsI

    End Function

#End Region

End Class
End Namespace
