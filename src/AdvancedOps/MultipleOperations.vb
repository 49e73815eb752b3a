' Builds an exercise set of arithmetic expressions from character patterns. Integers, decimals and
' exponents are drawn at random and operator and grouping symbols are copied through. Patterns
' come from a settings XML file, or from built-in defaults when that file is unusable, and only
' active patterns are used. GenerateNewData fills the expression list, CreateExercises wraps each
' expression in an exercise, and LoadExpressionsDisplay and RefreshStructure prepare them for
' display. Expressions and exercises are paired by position, so their order must stay aligned.
' WriteElement and ReadElement save and restore the patterns and exercises, and SetupAfterOpen
' rebuilds the exercises from what was read.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace AdvancedOps

    Public Class MultipleOperations
        Inherits ExerciseSet

#Region "Data"

        ''' <summary>
        ''' One expression per exercise, in exercise order. LoadExpressionsDisplay and
        ''' CreateExercises pair them with Items by position, and Clone replaces this reference with
        ''' a copy.
        ''' </summary>
        Private _expressions As New TCollection(Of MultipleOperationsExpression)
        Public ReadOnly Property Expressions() As TCollection(Of MultipleOperationsExpression)
            Get
                Return _expressions
            End Get
        End Property

#End Region

#Region "Properties"

        ''' <summary>
        ''' Each item pairs an Active flag with a pattern string, and only active items take part in
        ''' generation. The reference itself is replaced by the constructor's fallbacks, the
        ''' patterns editor and Clone, so do not hold on to it.
        ''' </summary>
        Private _patterns As New TCollection(Of PatternItem)
        Public ReadOnly Property Patterns() As TCollection(Of PatternItem)
            Get
                Return _patterns
            End Get
        End Property

        ''' <summary>
        ''' With the default low of 1, generated values fall between 1 and 9. The grid validator
        ''' limits entries to -999 through 999, but the setter itself accepts any integer.
        ''' </summary>
        Private _rangeHigh As Integer = 9

        ''' <summary>
        ''' Determines the high end of the value range.
        ''' </summary>
        ''' <value>High</value>
        ''' <remarks></remarks>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        <Browsable(True)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                ' No ordering against RangeLow is enforced here. GenerateNewData passes the low
                ' end through Math.Utilities.CheckMinValue before drawing numbers.
                _rangeHigh = value
            End Set
        End Property

        Private _rangeLow As Integer = 1

        ''' <summary>
        ''' Determines the low end of the value range.
        ''' </summary>
        ''' <value>Low</value>
        ''' <remarks></remarks>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        <Browsable(True)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string and expanded by Math.Utilities.GetDecimalPlaces into a 100-entry array
        ''' of decimal-place counts. Each "d" token reads one entry from that array.
        ''' </summary>
        Private _decimalPlaces As String = CStr(0)

        ''' <summary>
        ''' Determines the number of decimal places.
        ''' </summary>
        ''' <value>Decimal Places</value>
        ''' <remarks></remarks>
        <Browsable(True)> _
        <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property DecimalPlaces() As String
            Get
                Return _decimalPlaces
            End Get
            Set(ByVal value As String)
                _decimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Only the first character is read, through Substring(0, 1), so "3 decimals" yields 3.
        ''' This works because every listed choice starts with a single digit.
        ''' </summary>
        Private _maxDecimalPlaces As String = "3 decimals"

        ''' <summary>
        ''' Determines the maximum number of decimal places.
        ''' </summary>
        ''' <value>Decimal Places</value>
        ''' <remarks></remarks>
        <PropertyValueDisplayedAs(New String() {"1 decimal", "2 decimals", _
               "3 decimals", "4 decimals", "5 decimals", "6 decimals"})> _
        <Browsable(True)> _
        Public Property MaxDecimalPlaces() As String
            Get
                Return _maxDecimalPlaces
            End Get
            Set(ByVal value As String)
                _maxDecimalPlaces = value
            End Set
        End Property

        ''' <summary>
        ''' Expanded by Math.Utilities.GetExponents into a 100-entry array, from which each "e"
        ''' token takes one value.
        ''' </summary>
        Private _exponents As String = CStr(2)

        ''' <summary>
        ''' Determines the number of exponents.
        ''' </summary>
        ''' <value>Exponent Place</value>
        ''' <remarks></remarks>
        <TypeConverter(GetType(ConverterGeneric))> _
        <Editor(GetType(EditorExponents), GetType(UITypeEditor))> _
        <Browsable(True)> _
        Public Property Exponents() As String
            Get
                Return _exponents
            End Get
            Set(ByVal value As String)
                _exponents = value
            End Set
        End Property

        Private _editPatterns As String = String.Empty

        ''' <summary>
        ''' The setter discards whatever is entered and always stores an empty string. The property
        ''' exists to carry the grid's edit button, which is handled by EditItem(propertyId).
        ''' </summary>
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property EditPatterns() As String
            Get
                Return _editPatterns
            End Get
            Set(ByVal value As String)
                value = String.Empty
                _editPatterns = value
            End Set
        End Property

        ''' <summary>
        ''' Supplies the document's properties to the property grid.
        ''' </summary>
        ''' <param name="propGrid">The property grid.</param>
        ''' <remarks>By definition, GetProperties initializes the property grid and determines which
        ''' properties will be shown and the order in which they will appear.</remarks>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' Rows appear in the order they are appended here, between the base class's initial
            ' and final properties. The tags classify each change: range, decimals and exponents
            ' are tagged for generation, which draws new random values. Rounding is tagged for
            ' update, which in this class reprocesses the existing expressions.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pe As PropertyEnumerator = Nothing
            Dim p As PropertyEnumerator = Nothing

            'Initial properties
            pe = GetInitialProperties(propGrid)

            'Answer line
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            p.Property.Value.Look = New PropertyCheckboxLook
            p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            p.Property.Comment = "Determines whether an answer line is provided for each exercise."

            'Common high end range commands
            Dim lowEnd As String = (-999).ToString("N0", CultureInfo.CurrentCulture)
            Dim rangeTo As String = " to "
            Dim highEnd As String = (999).ToString("N0", CultureInfo.CurrentCulture)
            Dim rangeHelpCmd As String = lowEnd & rangeTo & highEnd

            'High end of the range
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
            p.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeHelpCmd
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Low end of the range
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
            p.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeHelpCmd
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            'Decimal places.
            p = propGrid.AppendProperty(pe, 8001, "Decimals", Me, "DecimalPlaces", "")
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the number of decimal places in the decimal values."

            'Maximum decimal places
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Round Fractional Answers", Me, "MaxDecimalPlaces", "")
            ' The list feel offers the choices from the PropertyValueDisplayedAs attribute on
            ' MaxDecimalPlaces.
            p.Property.Feel = propGrid.GetRegisteredFeel("list")
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            p.Property.Comment = "Sets the number of decimal places to round fractional answers to."

            'Exponents.
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Exponents", Me, "Exponents", "")
            p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            p.Property.Comment = "Sets the number of exponents."

            'Edit patterns button
            p = propGrid.AppendProperty(pe, PropertyIdEnumeration.ButtonEditElement, "Edit Patterns", Me, "EditPatterns", "")
            p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            p.Property.Tag = PropertyTagEnumeration.DocumentRefresh
            p.Property.Comment = "Opens the patterns editor."

            'Final properties
            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Instantiates a new Multiple Operations exercise set.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Used as the XML element name when the set is written.
            ElementName = "AdvancedOps.MultipleOperations"
            Name = "Multiple Operations"
            Instructions.Text = "Find the solution."

            ' Each exercise's solution goes to the answer bank, and EditItem keeps it updated
            ' after an edit.
            HasAnswerBank = True

            ' Patterns are loaded when the set is built, and ReadElement replaces them with a
            ' document's saved patterns.
            LoadPatternsCollection()
        End Sub

        ''' <summary>
        ''' Falls back to GetDefaultPatterns at four points: no valid file path, no document, an
        ''' unexpected root, or no pattern loaded. Each child element of the first Patterns element
        ''' is read positionally: the first attribute is the active flag and the second is the
        ''' pattern text. This is the same order WritePatternsCollection writes them in.
        ''' </summary>
        Private Sub LoadPatternsCollection()
            Dim filepath As String = MultipleOperationsUtilities.VerifyFilePath(ApplicationSettings.MultipleOpsPatternsFilePath)
            If filepath = String.Empty Then
                _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
                Exit Sub
            End If

            Dim patternItem As PatternItem
            Dim iterator As XPathNodeIterator
            Dim iteratorChildren As XPathNodeIterator
            Dim document As New XmlDocument
            document = MultipleOperationsUtilities.GetXmlDocument(filepath)
            If document Is Nothing Then
                _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
                Exit Sub
            End If
            Dim navigator As XPathNavigator = document.CreateNavigator

            'First make sure the file is formatted correctly
            If MultipleOperationsUtilities.FileIsMatch(navigator, "MultipleOperationsPatterns") = False Then
                _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
                Exit Sub
            End If

            ' Only the first Patterns element in the namespace is used.
            iterator = navigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            iterator.MoveNext()
            'Suppose there are no children
            iteratorChildren = iterator.Current.SelectChildren(XPathNodeType.Element)
            If iteratorChildren.Count > 0 Then
                While iteratorChildren.MoveNext()
                    Try
                        patternItem = New PatternItem
                        iteratorChildren.Current.MoveToFirstAttribute()
                        ' CBool accepts "True"/"False", which is what CStr(Active) produces when
                        ' saving. Any other text throws InvalidCastException, and that entry is
                        ' skipped.
                        patternItem.Active = CBool(iteratorChildren.Current.Value)
                        iteratorChildren.Current.MoveToNextAttribute()
                        patternItem.Value = iteratorChildren.Current.Value
                        Me.Patterns.Add(patternItem)
                    Catch ex As InvalidCastException
                        Exit Try
                    End Try

                    ' Returns the navigator from the attributes to the element before the iterator
                    ' advances.
                    iteratorChildren.Current.MoveToParent()
                End While
            End If

            ' Also covers a file whose entries all failed to convert.
            If Me.Patterns.Count = 0 Then _patterns = MultipleOperationsUtilities.GetDefaultPatterns()
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Generates the exercise set.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExerciseSetGenerate()
            ' Draws new values, rebuilds the exercise list from them, then sets display values.
            ' The order matters because CreateExercises wraps whatever GenerateNewData left in
            ' Expressions.
            GenerateNewData()
            CreateExercises()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps the current random values and only reapplies the rounding setting, so a rounding
        ''' change does not produce new exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            ProcessExpressions()
            LoadExpressionsDisplay()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Expressions were already filled by ReadElement, so exercises are built from them without
        ''' generating or reprocessing. Formatting is then applied before the base class's layout.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            LoadExpressionsDisplay()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' Works in two passes. The first assigns each exercise a random active pattern. The second
        ''' tokenizes each pattern into parse components with fresh random numbers and retries when
        ''' the result repeats an earlier expression.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim decimalPlacesArray() As Integer
            Dim NewExponents() As Integer
            Dim component As ParseComponent
            Dim decimalCounter As Integer
            Dim dvalue As String
            Dim isMatch As Boolean = Nothing

            Dim low As Integer = Math.Utilities.CheckMinValue(RangeLow, RangeHigh)
            Dim high As Integer = (RangeHigh)

            ' If no pattern is active, the single pattern "n + n" is used so generation always has
            ' something to draw from.
            Dim patternList As New ArrayList
            Dim valueInteger As Integer
            Dim pattern As PatternItem
            For Each pattern In Patterns
                If pattern.Active = True Then patternList.Add(pattern.Value)
            Next

            If patternList.Count = 0 Then patternList.Add("n + n")

            Dim random As New Random
            _expressions.Clear()
            Dim count As Integer
            Dim randomValue As Integer
            For count = 0 To NumberOfExercises - 1
                Dim expression As New MultipleOperationsExpression
                ' Every new expression gets the current rounding, taken from the first digit of
                ' MaxDecimalPlaces.
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                randomValue = random.Next(patternList.Count)
                expression.Pattern = CStr(patternList.Item(randomValue))
                Expressions.Add(expression)
            Next

            ' Each "e" and "d" token reads the array entry at the index returned by
            ' Math.Utilities.GetDecimalCounter.
            NewExponents = Math.Utilities.GetExponents(Exponents, 100)
            decimalPlacesArray = Math.Utilities.GetDecimalPlaces(DecimalPlaces, 100)

            Dim pvalue As String = String.Empty
            dvalue = String.Empty
            Dim evalue As String = String.Empty
            ' Counts expressions that had to be kept even though they repeat an earlier one.
            Me.DuplicateCount = 0

            For count = 0 To Expressions.Count - 1
                Dim exp As MultipleOperationsExpression = Expressions(count)
                Dim duplicateCount2 As Integer = 0

                ' Each pass rebuilds the expression's components from its pattern one character at
                ' a time. A character with no matching Case, including "=" and space, adds
                ' nothing.
                Do
                    For index As Integer = 0 To exp.Pattern.Length - 1
                        pvalue = exp.Pattern.Substring(index, 1)

                        Select Case pvalue
                            Case "n"
                                ' Random.Next excludes its upper bound, hence high + 1. With low 1
                                ' and high 9 this is Next(1, 10), giving 1 to 9.
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(random.Next(low, high + 1)))
                                exp.ParseComponents.Add(component)

                            Case "d"
                                ' A decimal starts as a random integer and is scaled down by
                                ' GetDecimalValue, using the place count from the decimal-places
                                ' array.
                                valueInteger = random.Next(low, high + 1)
                                decimalCounter = decimalPlacesArray(Math.Utilities.GetDecimalCounter)
                                dvalue = GetDecimalValue(valueInteger, decimalCounter)
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, dvalue)
                                exp.ParseComponents.Add(component)

                            Case "e"
                                evalue = CStr(NewExponents(Math.Utilities.GetDecimalCounter()))
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, evalue)
                                exp.ParseComponents.Add(component)

                            Case "^"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "("
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, pvalue)
                                exp.ParseComponents.Add(component)

                            Case ")"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "["
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "]"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "*"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "/"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "+"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "-"
                                component = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, pvalue)
                                exp.ParseComponents.Add(component)

                            Case "="

                            Case " "

                        End Select
                    Next

                    ' Compares against every earlier expression (indices below count). Two
                    ' expressions match only if they have the same number of components with equal
                    ' values in every position. After the loop, isMatch is True only if some
                    ' earlier expression matched. For the first expression the loop never runs,
                    ' and isMatch keeps its initial False.
                    For index As Integer = 0 To count - 1
                        If exp.ParseComponents.Count = Me.Expressions(index).ParseComponents.Count Then
                            isMatch = True
                            For index2 As Integer = 0 To exp.ParseComponents.Count - 1
                                If exp.ParseComponents(index2).Value <> Me.Expressions(index).ParseComponents(index2).Value Then _
                                   isMatch = False
                            Next
                            If isMatch = False Then Continue For
                            Exit For
                        Else
                            isMatch = False
                        End If
                    Next

                    ' A unique expression is processed and accepted. A duplicate has its
                    ' components cleared and is redrawn.
                    If isMatch = False Then
                        exp.Process()
                        Exit Do
                    Else
                        ' Attempts 0 through 999 retry. The attempt counted as 1000 accepts the
                        ' duplicate, records it, and then the counter reaches 1001, which ends the
                        ' loop.
                        If duplicateCount2 = 1000 Then
                            exp.Process()
                            Me.DuplicateCount += 1
                        Else
                            exp.ParseComponents.Clear()
                        End If
                    End If
                    duplicateCount2 += 1
                Loop Until duplicateCount2 > 1000
            Next

            ' Flags the set to show duplicates once any repeated expression was kept.
            If Me.DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Scales the integer by 0.1 raised to the place count and formats it with that many
        ''' places. For example, value 47 with 2 places gives 47 × 0.01 = 0.47.
        ''' </summary>
        Private Shared Function GetDecimalValue(ByVal value As Integer, ByVal decimalPlace As Integer) As String
            Dim round As Decimal = CDec(0.1 ^ decimalPlace)
            Dim dvalue As Decimal = value * round
            Return Math.Utilities.FormatNumber(dvalue, decimalPlace, False)
        End Function

        ''' <summary>
        ''' Used by ExerciseSetUpdate: each expression is recomputed under the current rounding
        ''' while its numbers stay unchanged.
        ''' </summary>
        Private Sub ProcessExpressions()
            For Each expression As MultipleOperationsExpression In Expressions
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                expression.Process()
            Next
        End Sub

        ''' <summary>
        ''' ExerciseIndex records each exercise's position. EditItem uses it to update the matching
        ''' answer bank entry.
        ''' </summary>
        Private Sub CreateExercises()
            MyBase.Items.Clear()

            Dim index As Integer
            For Each expression As MultipleOperationsExpression In Expressions
                Dim exercise As New MultipleOperationsExercise(expression)
                exercise.ExerciseIndex = index
                MyBase.Items.Add(exercise)
                index += 1
            Next
        End Sub

        ''' <summary>
        ''' Base refresh runs first, then this class reapplies fonts, numbering, answer lines and
        ''' dimensions.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Sets each expression's display value, then reassigns expressions to exercises by
        ''' position. This assumes Items is in the same order as Expressions and holds no more
        ''' entries than Expressions does.
        ''' </summary>
        Private Sub LoadExpressionsDisplay()
            Dim index As Integer

            For Each expression As MultipleOperationsExpression In Expressions
                expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                expression.SetDisplayValue()
            Next

            For Each exercise As MultipleOperationsExercise In MyBase.Items
                exercise.Expression = Expressions(index)
                index += 1
            Next
        End Sub

        ''' <summary>
        ''' Fonts and numbering are applied to every exercise first, then answer lines. Dimensions
        ''' are calculated in a separate last pass, after all formatting and widths are set.
        ''' </summary>
        Private Sub RefreshStructure()
            For Each exercise As MultipleOperationsExercise In MyBase.Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each exercise As MultipleOperationsExercise In MyBase.Items
                exercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Takes two passes so every answer line gets the same width. Label widths of 40, 55 and 30
        ''' give all three exercises a width of 55. With no items the width stays 0.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim exercise As Exercise
            Dim labelWidth As Integer

            Dim setAnswerLine As Boolean = AnswerLine
            Dim maxLabelWidth As Integer

            For Each exercise In MyBase.Items
                labelWidth = exercise.AcquireAnswerLabelWidth()

                If labelWidth > maxLabelWidth Then
                    maxLabelWidth = labelWidth
                End If
            Next

            For Each exercise In MyBase.Items
                exercise.AnswerLineWidth = maxLabelWidth
                exercise.SetAnswerLineVisibility(setAnswerLine)
            Next
        End Sub

        ''' <summary>
        ''' Writes properties, then patterns, then the base class's content, then one entry per
        ''' exercise, all inside the element named by ElementName.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write patterns
            writer = WritePatternsCollection(writer)

            writer = MyBase.WriteElement(writer)

            'Write exercises
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            For Each exercise As MultipleOperationsExercise In MyBase.Items
                writer = exercise.WriteXml(writer)
            Next
            writer.WriteEndElement() 'Exercises

            writer.WriteEndElement() 'Element
            Return writer
        End Function

        ''' <summary>
        ''' Writes only the General properties and the base options. Patterns and exercises are not
        ''' included.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement() 'Options
            Return writer
        End Function

        ''' <summary>
        ''' Properties are read before exercises because ReadExercises needs the restored
        ''' MaxDecimalPlaces when it creates each expression. Read expressions are appended to
        ''' Expressions.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")
            Dim iteratorPatterns As XPathNodeIterator = iterator.Current.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            ReadPatternsCollection(iteratorPatterns)

            Dim iteratorExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ReadExercises(iteratorExercises)

            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' The active attribute is written before value, because both pattern readers take the
        ''' attributes by position.
        ''' </summary>
        Private Function WritePatternsCollection(ByVal writer As XmlTextWriter) As XmlTextWriter
            writer.WriteStartElement("Patterns", "http://www.zallalor.com")
            For Each pattern As PatternItem In Me.Patterns
                writer.WriteStartElement("Pattern")
                writer.WriteAttributeString("active", CStr(pattern.Active))
                writer.WriteAttributeString("value", pattern.Value)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Clears the patterns loaded by the constructor, so a document's saved patterns replace
        ''' those from the settings file.
        ''' </summary>
        Private Sub ReadPatternsCollection(ByVal iteratorPatterns As XPathNodeIterator)
            If iteratorPatterns Is Nothing Then Exit Sub

            Me.Patterns.Clear()
            iteratorPatterns.MoveNext()

            iteratorPatterns = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
            If iteratorPatterns.Count > 0 Then
                While iteratorPatterns.MoveNext()
                    Dim iteratorPattern As XPathNodeIterator = iteratorPatterns.Current.SelectChildren(XPathNodeType.Element)
                    Dim pattern As New PatternItem
                    iteratorPattern.Current.MoveToFirstAttribute()
                    pattern.Active = CBool(iteratorPattern.Current.Value)
                    iteratorPattern.Current.MoveToNextAttribute()
                    pattern.Value = iteratorPattern.Current.Value
                    Me.Patterns.Add(pattern)
                End While
            End If

        End Sub

        ''' <summary>
        ''' Each child element of the first Exercises element is an exercise. Each element beneath
        ''' an exercise becomes one expression, read by its own ReadXml.
        ''' </summary>
        Private Sub ReadExercises(ByVal iteratorExercises As XPathNodeIterator)
            iteratorExercises.MoveNext()
            'Suppose there are no children
            iteratorExercises = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
            If iteratorExercises.Count > 0 Then
                While iteratorExercises.MoveNext()
                    Dim iteratorExercise As XPathNodeIterator = iteratorExercises.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorExercise.MoveNext()
                        Dim expression As New MultipleOperationsExpression
                        ' Rounding is set before ReadXml, so the expression is read with the
                        ' document's setting.
                        expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
                        expression.ReadXml(iteratorExercise)
                        Expressions.Add(expression)
                    End While
                End While
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when an exercise edit is confirmed, after copying the new solution
        ''' into the answer bank at that exercise's index. All other paths return the default False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            If item Is Nothing Then Exit Function
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MultipleOperationsExercise = CType(item, MultipleOperationsExercise)
                If exercise.Edit() Then 'Answer bank
                    MyBase.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Expression.Solution)
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Opens the patterns editor on the current patterns, regardless of propertyId. On OK the
        ''' edited collection replaces the old one and the whole set is regenerated with new random
        ''' values. Cancel returns False. Using disposes the editor on every path.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            Using editor As PatternsEditor = New PatternsEditor(Me.Patterns)
            Dim result As DialogResult = editor.ShowDialog()
            If result = DialogResult.OK Then
                _patterns = editor.Patterns
                Me.ExerciseSetGenerate()
                Return True
            Else
                Exit Function
            End If
            End Using
        End Function

        ''' <summary>
        ''' MemberwiseClone would leave the copy sharing both collections, so each is replaced with
        ''' its own Clone. The result then passes through the Clone overload that takes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedDocData As MultipleOperations = CType(Me.MemberwiseClone, MultipleOperations)
            clonedDocData._expressions = CType(Expressions.Clone(), TCollection(Of MultipleOperationsExpression))
            clonedDocData._patterns = CType(Patterns.Clone(), TCollection(Of PatternItem))
            clonedDocData = CType(Me.Clone(clonedDocData), MultipleOperations)
            Return clonedDocData
        End Function

#End Region

    End Class

End Namespace
