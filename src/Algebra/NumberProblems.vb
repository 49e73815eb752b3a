' Builds worksheets of algebra word problems about unknown numbers. NumberProblem holds one
' problem template's index and whether it is enabled. Its text comes from a fixed table keyed by
' that index and is never saved. NumberProblems keeps the templates in Problems and the drawn
' values in ValueSets, and ExerciseSetGenerate runs GenerateNewData, CreateExercises and
' CreateStructure in that order, with RefreshStructure then applying fonts, answer lines and
' widths. ValueSets and Items stay in matching order, so each exercise's ExerciseIndex points at
' its own value set and answer bank entry, and settings, value sets and problem choices round-trip
' through XML in a fixed element layout.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.MyCollections
Imports VisualHint.SmartPropertyGrid
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties

Namespace Algebra
''' <summary>
''' One selectable problem template: Index keys the text table in NumberProblems.GetProblemValue,
''' Value holds that text, and Active decides whether generation may draw it.
''' </summary>
Public Class NumberProblem
    Implements System.ICloneable

#Region "Declarations"
    ' First Part
#Region ""
    ''' <summary>
    ''' Template key; the default templates use 1000 through 1045.
    ''' </summary>
    Private _index As Integer
    ''' <summary>
    ''' Problem text; it is filled from GetProblemValue and is not read from or written to XML.
    ''' </summary>
    Private _value As String
    ''' <summary>
    ''' Only active templates enter the random pool in GenerateNewData.
    ''' </summary>
    Private _active As Boolean
#End Region
#End Region

#Region "Properties"
    ' First Part
#Region ""
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property
#End Region
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' MemberwiseClone gives an independent copy here because the fields are an Integer, a Boolean
    ''' and an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim that As NumberProblem
        that = CType(Me.MemberwiseClone(), NumberProblem)
        Return that
    End Function
#Region "XML"
    ''' <summary>
    ''' Only index and active are written, in that order; Value is left out because readers rebuild
    ''' it from the index. A Nothing writer is passed back without writing anything.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("problem")
            ' Invariant culture keeps the number readable on any locale, matching the invariant
            ' parse in ReadXml.
            writer.WriteAttributeString("index", Index.ToString(CultureInfo.InvariantCulture))
            ' CStr of a Boolean gives True or False, which CBool turns back into the flag in
            ' ReadXml.
            writer.WriteAttributeString("active", CStr(Active))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name: the first is taken as the index and the next as
    ''' the active flag, so it depends on the order WriteXml uses. Value is not set here; callers
    ''' fill it from GetProblemValue.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Index = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Active = CBool(iterator.Current.Value)
        End If
    End Sub
#End Region
#End Region

End Class

''' <summary>
''' Exercise set whose exercises are drawn at random from the enabled templates, each filled with
''' two values from the base range.
''' </summary>
Public Class NumberProblems
    Inherits DocData.ExerciseSet

#Region "Declarations"
    ' First Part
#Region ""
    ''' <summary>
    ''' One entry per exercise, in the same order as Items; rebuilt by GenerateNewData, read from
    ''' files by ReadElement and reordered together with Items by Shuffle.
    ''' </summary>
    Private _valueSets As New TCollection(Of NumberProblemsValueSet)
    ''' <summary>
    ''' Template list shown in the problem selector; filled with 46 defaults on first generation if
    ''' it is still empty.
    ''' </summary>
    Private _problems As New TCollection(Of NumberProblem)
    Private _selectProblems As String = String.Empty
#End Region
#End Region

#Region "Properties"
    ' Fourth Part
#Region ""
    ''' <summary>
    ''' Read-only, so callers change the contents, not the collection instance.
    ''' </summary>
    Public ReadOnly Property ValueSets() As TCollection(Of NumberProblemsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' The whole collection is swapped through the backing field when the selector is accepted in
    ''' EditItem.
    ''' </summary>
    Public ReadOnly Property Problems() As TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property
#End Region
    ' Fifth Part
#Region ""
    <System.ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectProblems() As String
        Get
            Return _selectProblems
        End Get
        Set(ByVal Value As String)
            Value = String.Empty
            _selectProblems = Value
        End Set
    End Property
#End Region
    ' Sixth Part
#Region ""
    ''' <summary>
    ''' Inclusive bounds of the base values. Only GenerateNewData reads them, so a change shows
    ''' after regeneration; the defaults give values from 2 to 10.
    ''' </summary>
    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 2

    ''' <summary>
    ''' The validator limits match the range text that GetProperties builds for the grid comments.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
#End Region
    ' Seventh Part
#Region ""
    ''' <summary>
    ''' Width handed to each exercise's CalculateDimensions in RefreshStructure, so it sets where
    ''' the text wraps; the grid limits it to 200 to 1400.
    ''' </summary>
    Private _expandedWidth As Integer = 500

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 200, 1400)> _
    Public Property ExpandedWidth() As Integer
        Get
            Return _expandedWidth
        End Get
        Set(ByVal Value As Integer)
            _expandedWidth = Value
        End Set
    End Property
#End Region
#End Region

#Region "Public Methods"
#Region "Properties"
    ''' <summary>
    ''' Adds this set's rows to the property grid in display order, after the shared rows from
    ''' GetInitialProperties and before those from GetFinalProperties. Each row is bound to a
    ''' property of this object by name, so renaming a property needs the matching string changed.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        ' First Part
#Region ""
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator
        pe = Me.GetInitialProperties(propGrid)
        p = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.AnswerLine, _
            "Answer Lines", Me, "AnswerLine", String.Empty)
        ' The checkbox feel and look show the Boolean AnswerLine as a tick box.
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook
        p.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Determines whether an answer line is provided for each exercise."

        p = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.SelectProblems, "Problems", _
            Me, "SelectProblems", String.Empty)
        ' The edit button feel gives the row a button instead of free text; the bound string is
        ' only a placeholder.
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        p.Property.Comment = "Opens the problems selector."
#End Region
        ' Fifth Part
#Region ""
        ' Builds the limits text from the validator's -999 and 999 in the user's culture; in en-US
        ' it reads -999 to 999.
        Dim low As String = (-999).ToString("N0", CultureInfo.CurrentCulture)
        Dim text As String = " to "
        Dim possible As String
        Dim high As Integer = 999
        possible = low & text & high.ToString("N0", CultureInfo.CurrentCulture)

        p = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.RangeHigh, "Base Value High", _
            Me, "RangeHigh", String.Empty)
        ' Tagged for generation because the range is only used when new values are drawn.
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the high end of the base value range from which " _
            & "all values in the problems are generated. The base value may or may not appear " _
            & "in the problem or the solution. Valid values: " & possible

        ' Uses the same limits text as the high end, since both properties share the -999 to 999
        ' validator.
        p = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.RangeHigh, "Base Value Low", _
            Me, "RangeLow", String.Empty)
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the low end of the base value range from which " _
            & "all values in the problems are generated. The base value may or may not appear " _
            & "in the problem or the solution. Valid values: " & possible
#End Region
        ' Seventh Part
#Region ""
        ' Tagged as an update, not a generation, because ExpandedWidth only affects layout through
        ' CalculateDimensions.
        p = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.TextWrapping, "Text Wrapping", _
            Me, "ExpandedWidth", String.Empty)
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        p.Property.Comment = "Controls the wrapping of the text in the " _
            & "column. If using two-column sections, set at a number lower than 500. For a " _
            & "one column section, with the page set to Landscape, use a setting higher than " _
            & "500. Valid range is 200 to 1400."
#End Region
        Me.GetFinalProperties(propGrid)
    End Sub

#End Region
    ' First Part
#Region ""
    ''' <summary>
    ''' Sets the element name that WriteElement writes, the display name and the default
    ''' instructions. It also turns on the answer bank that EditItem keeps in step.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ElementName = "Algebra.NumberProblems"
        Me.Name = "Number Problems"
        Me.Instructions.Text = "Solve."
        Me.HasAnswerBank = True
    End Sub
#End Region
    ' Second Part
#Region ""
    ''' <summary>
    ''' Adds templates 1000 through 1045 (46 in all, p from 0 to 45). Only the first six, 1000 to
    ''' 1005, start active. GenerateNewData calls it when Problems is empty.
    ''' </summary>
    Private Sub LoadDefaultNumberProblems()
        Dim number As NumberProblem
        Dim baseIndex As Integer = 1000
        Dim p As Integer
        For p = 0 To 45
            number = New NumberProblem
            number.Index = baseIndex
            number.Value = NumberProblems.GetProblemValue(baseIndex)
            If p < 6 Then number.Active = True
            Me.Problems.Add(number)
            baseIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Maps a template index to its problem text followed by its equation. Any index outside 1000
    ''' to 1045 falls back to the text of 1000, so a file with an unexpected index still yields a
    ''' problem.
    ''' </summary>
    Private Shared Function GetProblemValue(ByVal index As Integer) As String
        Select Case index
            'Algebra 1: Unit 1
            Case 1000 : Return "A number increased by x is y.  n+x=y"
            Case 1001 : Return "A number decreased by x is y. n-x=y"
            Case 1002 : Return "x more than a number is y.  x+n=y"
            Case 1003 : Return "x less than a number is y.  x-n=y"
            Case 1004 : Return "A fraction of a number is y.  f*n=y"
                'Algebra 2, Ch. 1
            Case 1005 : Return "The sum of a number and x is y.  n+x=y"
            Case 1006 : Return "The product of x and a number is y.  x*n=y"
            Case 1007 : Return "The quotient of a number and x is y.  n/x=y"
            Case 1008 : Return "x times a number is y.  x*n=y"
            Case 1009 : Return "The sum of x consecutive numbers is y.  n+(n+1)+(n+2)=y"
            Case 1010 : Return "The sum of x consecutive odd numbers is y.  n+(n+2)+(n+4)=y"
            Case 1011 : Return "The sum of x consecutive even numbers is y.  n+(n+2)+(n+4)=y"
            Case 1012 : Return "A fraction of a number decreased by x is y.  f*n-x=y"
            Case 1013 : Return "A fraction of a number increased by x is y.  f*n+x=y"
            Case 1014 : Return "x times a number increased by y is z.  x*n+y=z"
            Case 1015 : Return "x times a number decreased by y is z.  x*n-y=z"
            Case 1016 : Return "x more than y times a number is z.  y*n+x=z"
            Case 1017 : Return "x less than y times a number is z.  y*n-x=z"
            Case 1018 : Return "The quotient of a number and x increased by y is z.  n/x+y=z"
            Case 1019 : Return "One number is x times another. Their sum is y. n+(x*n)=y"
            Case 1020 : Return "The sum of two numbers is y. One number is x less than the " _
                & "other.  n+(n-x)=y"
            Case 1021 : Return "The product of two numbers is y. One number is x less than " _
                & "the other.  n*(n-x)=y"
            Case 1022 : Return "One of two numbers is x more than the other. The sum of the " _
                & "numbers is y.  n+(n+x)=y"
            Case 1023 : Return "x times the sum of a number and y times the number is z.  " _
                & " x(n+y*n)=z"
            Case 1024 : Return "The sum of two numbers is y. The larger number is x times " _
                & "the smaller number.  n+(n*x)=y"
            Case 1025 : Return "One of two numbers is a fraction of the other number. The " _
                & "sum of the numbers is y.  n+(f*n)=y"
            Case 1026 : Return "x times the difference of y minus a number is z.  x*(y-n)=z"
            Case 1027 : Return "The sum of two numbers is x. The difference of the same two " _
                & "numbers is y.  n-(x-n)=y"
            Case 1028 : Return "The difference of two numbers is x. The larger number is y " _
                & "more than z times the smaller number.  (z*n+y)-n=z"
            Case 1029 : Return "The greater of two numbers is x less than y times the smaller." _
                & " Their sum is z.  (n*y-x)+n=z"
            Case 1030 : Return "x times a number equals y less than z times the number.  " _
                & " x*n=(z*n)-y"
            Case 1031 : Return "x is equal to the product of y and some number. Find the " _
                & "number.  x=y*n"
            Case 1032 : Return "The difference of a number and x is equal to y. What is the " _
                & "number?  n-x=y"
            Case 1033 : Return "x is equal to the quotient of a number and y. Find the " _
                & "number?  x=n/y"
            Case 1034 : Return "The product of x and some number is equal to the sum of " _
                & "that number and y.  " & _
                " x*n=n+y"
            Case 1035 : Return "One number is x more than another number. The sum of the " _
                & "larger number and twice the smaller number is y.  (n+x)+2n=y"
            Case 1036 : Return "When a number is divided by x, the result is y.  n/x=y"
            Case 1037 : Return "If the product of x and a number is increased by y, the " _
                & "result is z.  x*n+y=z"
            Case 1038 : Return "x more than y times a number is equal to the number " _
                & "increased by z.  " & _
                " y*n+x=n+z"
            Case 1039 : Return "The sum of the first and third of three consecutive numbers " _
                & "is x.  n+(n+2)=x"
            Case 1040 : Return "The sum of the largest and y times the smallest of three " _
                & "consecutive integers is x.  (n+2)+(n*y)=x"
            Case 1041 : Return "Find two consecutive even integers such that y times the " _
                & "smaller decreased by the larger is x.  (n*y)-(n+2)=x"
            Case 1042 : Return "Find two consecutive odd integers such that y times the " _
                & "larger decreased by the smaller is x.  ((n+2)*y)-n=x"
            Case 1043 : Return "x more than the second of three consecutive even integers is " _
                & "the same as the difference between the third and y times the first.  (n+2)+x=(y*n)-(n+4)"
            Case 1044 : Return "One number x more than another number. The sum of y times " _
                & "the larger number and z times the smaller number is w.  " & _
                "(y*(n+12))+(z*n)=w"
            Case 1045 : Return "The sum of three numbers is x. The largest number is y times " _
                & "the smallest, and the smallest is z less than the middle number.   " & _
                "n+(n+z)+(n*y)=x"
            Case Else : Return "A number increased by x is y.  n+x=y"
        End Select
    End Function

    ''' <summary>
    ''' Full regeneration in dependency order: new value sets first, then one exercise per set, then
    ''' each exercise's structure, then the base class step. In another order, exercises would be
    ''' built from stale or empty ValueSets.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' The exercises are built from the problem texts and solutions read from the file; they are
    ''' not recalculated, since some problems draw a new fraction or wording when calculated. The
    ''' structure is then created and refreshed for display.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first. Fonts, answer lines and sizes are then applied again to the
    ''' existing exercises, without drawing new values.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub
#End Region
    ' Third Part
#Region ""
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
#End Region
    ' Fourth Part
#Region ""
    ''' <summary>
    ''' Draws one value set per exercise. Each try picks a random enabled template and two base
    ''' values, solves the problem, and keeps the set unless an earlier set has the same template
    ''' and solution. After 1001 tries (retry 0 to 1000) the duplicate is kept anyway and counted,
    ''' so ValueSets ends with exactly NumberOfExercises entries.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Defaults are loaded here on first use, so a new set gets its templates lazily.
        If Me.Problems.Count = 0 Then LoadDefaultNumberProblems()
        Dim startingValue As Integer
        Dim endingValue As Integer
        Dim generatedNumber As Integer
        Dim tries As Integer
        Dim retry As Integer
        Dim generatedProblemIndex As Integer
        Dim valueSet As NumberProblemsValueSet = Nothing
        startingValue = Me.RangeLow
        endingValue = Me.RangeHigh
        Dim generate As New System.Random
        Dim activeCollection As New TCollection(Of NumberProblem)
        Dim number As NumberProblem
        ' Clones of the active templates form the pool, so this run works on its own copies rather
        ' than the Problems entries.
        For Each number In Me.Problems
            If number.Active Then activeCollection.Add(CType(number.Clone(), NumberProblem))
        Next
        ' With nothing active the first template is used, which requires Problems to hold at least
        ' one entry; the default load above provides that for a new set.
        If activeCollection.Count = 0 Then activeCollection.Add(CType(Me.Problems.Item(0).Clone(), NumberProblem))
        startingValue = Utilities.CheckMinValue(startingValue, endingValue)
        ' Old sets and the duplicate count are reset so that IsDuplicate only compares sets drawn
        ' in this run.
        ValueSets.Clear()
        Me.DuplicateCount = 0
        For tries = 0 To Me.NumberOfExercises - 1
            For retry = 0 To 1000
                valueSet = New NumberProblemsValueSet
                ' Random.Next excludes its upper bound, so Next(0, Count) always yields a valid
                ' pool position.
                generatedProblemIndex = generate.Next(0, activeCollection.Count)
                ' The + 1 makes RangeHigh itself reachable: with the defaults 2 and 10 this is
                ' Next(2, 11), giving values 2 to 10.
                generatedNumber = generate.Next(startingValue, endingValue + 1)
                valueSet.GeneratedValue1 = generatedNumber
                generatedNumber = generate.Next(startingValue, endingValue + 1)
                valueSet.GeneratedValue2 = generatedNumber
                ' Stores the template's Index rather than the pool position, because the pool is a
                ' local list that is discarded when this method ends.
                valueSet.ProblemIndex = activeCollection.Item(generatedProblemIndex).Index
                ' The solution must be computed before IsDuplicate, which compares
                ' ProblemSolution.
                valueSet.CalculateSolution()
                If Me.IsDuplicate(valueSet) Then
                    ' On the final attempt the duplicate is kept so the exercise count is still
                    ' met, and the count below raises ShowDuplicates.
                    If retry = 1000 Then
                        Me.ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                Else
                    Me.ValueSets.Add(valueSet)
                    Exit For
                End If
            Next
        Next
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Linear scan over the sets drawn so far. A match needs both the same template index and an
    ''' equal solution, so the same template with a different answer counts as new.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As NumberProblemsValueSet) As Boolean
        Dim vs As Integer
        For vs = 0 To Me.ValueSets.Count - 1
            If Me.ValueSets.Item(vs).ProblemIndex = valueSet.ProblemIndex And Me.ValueSets.Item(vs).ProblemSolution = valueSet.ProblemSolution Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Recomputes each stored solution in place from the values already in its set.
    ''' </summary>
    Private Sub SetSolutions()
        Dim valueSet As NumberProblemsValueSet
        For Each valueSet In Me.ValueSets
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from ValueSets, one exercise per set. ExerciseIndex is the set's position,
    ''' which EditItem later uses as the answer bank slot.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim ex As Integer
        Dim exercise As NumberProblemsExercise
        For ex = 0 To Me.ValueSets.Count - 1
            exercise = New NumberProblemsExercise(Me.ValueSets.Item(ex))
            exercise.ExerciseIndex = ex
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Asks every item to build its own structure; it must run after CreateExercises, which
    ''' replaces the item list.
    ''' </summary>
    Public Sub CreateStructure()
        Dim n As ZallaLor.MathResourceStudio.Items.Exercise
        For Each n In Me.Items
            n.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Every item must be a NumberProblemsExercise, since both loops convert each item to that
    ''' type. Fonts, colours and numbers are applied first, answer line widths are then equalised,
    ''' and dimensions are calculated with ExpandedWidth last, after those changes.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As NumberProblemsExercise, ex As NumberProblemsExercise
        For Each exercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        Me.SetAnswerLines()
        For Each ex In Me.Items
            ex.CalculateDimensions(Me.ExpandedWidth)
        Next
    End Sub

    ''' <summary>
    ''' Gives every answer line the width of the widest answer label so the lines align: for label
    ''' widths 40, 65 and 52, each line becomes 65. maxWidth starts at zero, so an empty set changes
    ''' nothing. Visibility follows the AnswerLine setting.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim maxWidth As Integer
        Dim width As Integer
        Dim exercise As NumberProblemsExercise
        For Each exercise In Me.Items
            width = exercise.AcquireAnswerLabelWidth()
            If width > maxWidth Then maxWidth = width
        Next
        Dim ex As NumberProblemsExercise
        For Each ex In Me.Items
            ex.AnswerLineWidth = maxWidth
            ex.SetAnswerLineVisibility(AnswerLine)
        Next
    End Sub
#End Region
    ' Fifth Part
#Region ""
    ''' <summary>
    ''' Reorders ValueSets and Items by the same scrambled index list, so position pos receives the
    ''' set and the exercise that were at list(pos), and the two collections stay paired. Clones go
    ''' into temporary lists before both collections are cleared, because the originals are still
    ''' being read by index while the new order is built.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim list As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim temp As New TCollection(Of NumberProblemsValueSet)
        Dim tempItems As New ZallaLor.MathResourceStudio.Items.ItemCollection
        Dim pos,
            index As Integer
        Dim valueSet As NumberProblemsValueSet
        Dim exercise As ZallaLor.MathResourceStudio.Items.Exercise
        For pos = 0 To Me.ValueSets.Count - 1
            index = list.Item(pos)
            temp.Add(CType(Me.ValueSets.Item(index).Clone(), NumberProblemsValueSet))
            tempItems.Add(CType(Me.Items.Item(index).Clone(), ZallaLor.MathResourceStudio.Items.Exercise))
        Next
        Me.ValueSets.Clear()
        Me.Items.Clear()
        For Each valueSet In temp
            Me.ValueSets.Add(CType(valueSet.Clone(), NumberProblemsValueSet))
        Next
        For Each exercise In tempItems
            Me.Items.Add(CType(exercise.Clone(), ZallaLor.MathResourceStudio.Items.Exercise))
        Next
    End Sub
#End Region
    ' Sixth Part
#Region ""
    ''' <summary>
    ''' Writes the whole set under its ElementName: General properties, the base class content, then
    ''' a ValueSets element and a Problems element. ReadElement looks these two elements up by the
    ''' same names and namespace, so renaming either one breaks reading saved files.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        Dim valueSet As NumberProblemsValueSet
        Dim number As NumberProblem
        For Each valueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("Problems", "http://www.zallalor.com")
        For Each number In Me.Problems
            writer = number.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves reusable settings: the same General properties and Problems as WriteElement but no
    ''' ValueSets, so options carry the template choice without any drawn values.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteStartElement("Problems", "http://www.zallalor.com")
        Dim number As NumberProblem
        For Each number In Me.Problems
            writer = number.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Restores the set from a file: properties, base content, then value sets and problems, which
    ''' are appended to the current collections. Each problem's text is rebuilt from its index
    ''' because WriteXml does not store it.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim valueSetNodes As System.Xml.XPath.XPathNodeIterator
            ' SelectDescendants with matchSelf True finds the first ValueSets element. Its element
            ' children are the individual sets, and each set is read from its own child elements.
            valueSetNodes = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valueSetNodes.MoveNext()
            valueSetNodes = valueSetNodes.Current.SelectChildren(XPathNodeType.Element)
            If valueSetNodes.Count > 0 Then
                Dim valueSet As NumberProblemsValueSet
                Dim valueSetIterator As System.Xml.XPath.XPathNodeIterator
                While valueSetNodes.MoveNext()
                    valueSet = New NumberProblemsValueSet
                    valueSetIterator = valueSetNodes.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueSetIterator)
                    Me.ValueSets.Add(valueSet)
                End While
            End If

            Dim problemNodes As System.Xml.XPath.XPathNodeIterator
            problemNodes = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
            ' A file without a Problems element leaves Problems as it is; GenerateNewData later
            ' loads the defaults if it is still empty.
            If problemNodes.Count > 0 Then
                problemNodes.MoveNext()
                problemNodes = problemNodes.Current.SelectChildren(XPathNodeType.Element)
                If problemNodes.Count > 0 Then
                    Dim number As NumberProblem
                    Dim numberIterator As System.Xml.XPath.XPathNodeIterator
                    While problemNodes.MoveNext()
                        number = New NumberProblem
                        numberIterator = problemNodes.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        number.ReadXml(numberIterator)
                        number.Value = NumberProblems.GetProblemValue(number.Index)
                        Me.Problems.Add(number)
                    End While
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads what WriteOptions writes: General properties, base options and the problem choices,
    ''' with the same text rebuild as ReadElement. No value sets are read here.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
            Dim problemNodes As System.Xml.XPath.XPathNodeIterator
            problemNodes = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
            If problemNodes.Count > 0 Then
                problemNodes.MoveNext()
                problemNodes = problemNodes.Current.SelectChildren(XPathNodeType.Element)
                If problemNodes.Count > 0 Then
                    Dim number As NumberProblem
                    Dim numberIterator As System.Xml.XPath.XPathNodeIterator
                    While problemNodes.MoveNext()
                        number = New NumberProblem
                        numberIterator = problemNodes.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        number.ReadXml(numberIterator)
                        number.Value = NumberProblems.GetProblemValue(number.Index)
                        Me.Problems.Add(number)
                    End While
                End If
            End If
        End If
    End Sub
#End Region
    ' Seventh Part
#Region ""
    ''' <summary>
    ''' Opens the exercise's own editor. When the edit is accepted, the answer bank entry at the
    ''' exercise's ExerciseIndex gets the new formatted solution. Returns False for Nothing, for
    ''' items that are not exercises and for a cancelled edit; any exercise item must be a
    ''' NumberProblemsExercise.
    ''' </summary>
    Public Overloads Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim exercise As NumberProblemsExercise
                exercise = CType(item, NumberProblemsExercise)
                If exercise.Edit() Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens the problem selector on the current templates, whatever the property id. On OK, the
    ''' selector's list replaces Problems and the set is fully regenerated, so the earlier value
    ''' sets and any edited exercises are replaced. Returns True even when the dialog is cancelled.
    ''' </summary>
    Public Overloads Overrides Function EditItem(ByVal propertyId As Enums.PropertyIdEnumeration) As Boolean
        Dim res As System.Windows.Forms.DialogResult
        Using dialog As New ProblemSelector(Me.Problems)
            res = dialog.ShowDialog()
            If res = System.Windows.Forms.DialogResult.OK Then
                Me._problems = dialog.Problems
                Me.ExerciseSetGenerate()
            End If
        End Using
        Return True
    End Function
#End Region
    ' Eighth Part
#Region ""
    ''' <summary>
    ''' MemberwiseClone shares every reference, so ValueSets is replaced with its own clone before
    ''' the base class finishes the copy. The Problems field is not replaced, so the copy points at
    ''' the same collection.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim that As NumberProblems
        that = CType(Me.MemberwiseClone(), NumberProblems)
        that._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of NumberProblemsValueSet))
        that = CType(MyBase.Clone(that), NumberProblems)
        Return that
    End Function
#End Region
#End Region

End Class
End Namespace
