' Builds and stores "compare two fractions" worksheet exercises. GenerateNewData fills
' FractionGroups with random pairs of fractions, and CreateExercises wraps each group in a
' ComparingFractionsExercise. CreateStructure and RefreshStructure then lay those exercises out.
' The same groups round-trip through XML: WriteElement writes them, and ReadElement rebuilds
' FractionGroups so SetupAfterOpen can recreate the exercises. Generation must run in the order
' data, exercises, structure, because each step reads what the one before it produced.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items

Namespace Fractions
Public Class ComparingFractions
    Inherits ExerciseSet

#Region " Fields & Properties "

    ''' <summary>
    ''' The fraction pairs behind the exercises, one group per exercise. Each group holds two
    ''' fractions, and CreateExercises and WriteElement both read from this collection.
    ''' </summary>
    Public ReadOnly Property FractionGroups() As TCollection(Of FractionGroup)
 	    Get
		    Return _fractionGroups
	    End Get
    End Property
    ''' <summary>
    ''' Stored as bit flags: 1 proper, 2 improper, 4 equivalent, 8 whole numbers.
    ''' GetSelectedIncludeOptions decodes them.
    ''' </summary>
    <PropertyValueDisplayedAs(New String() {"Proper Fractions", "Improper Fractions", "Equivalent Fractions", "Whole Numbers"}), _
    Browsable(True)> _
    Public Property IncludeOptions() As IncludeEnumerations
 	    Get
		    Return _include
	    End Get
	    Set(ByVal Value As IncludeEnumerations)
	        _include = Value
	    End Set
    End Property
    ''' <summary>
    ''' A pipe-separated list of candidate denominators (the default is "3|4|5|6|8"), read by
    ''' GenerateNewData through Math.Utilities.GetRandomIntegerArray.
    ''' </summary>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Browsable(True), Editor(GetType(Properties.Editors.EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
 	    Get
		    Return _denominators
	    End Get
	    Set(ByVal Value As String)
	        _denominators = Value
	    End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"", ""}), _
    Browsable(True)> _
    Public Property CommonDenominators() As Boolean
 	    Get
		    Return _commonDenominators
	    End Get
	    Set(ByVal Value As Boolean)
	        _commonDenominators = Value
	    End Set
    End Property
    ''' <summary>
    ''' The inclusive upper bound for whole-number values in GenerateNewData. The attribute limits
    ''' it to 1 to 99.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99), _
    Browsable(True)> _
    Public Property RangeHigh() As Integer
 	    Get
		    Return _rangeHigh
	    End Get
	    Set(ByVal Value As Integer)
	        _rangeHigh = Value
	    End Set
    End Property
    ''' <summary>
    ''' The lower bound for whole-number values. GenerateNewData passes it through CheckMinValue
    ''' against RangeHigh before using it.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99), _
    Browsable(True)> _
    Public Property RangeLow() As Integer
 	    Get
		    Return _rangeLow
	    End Get
	    Set(ByVal Value As Integer)
	        _rangeLow = Value
	    End Set
    End Property

    Private _fractionGroups As New TCollection(Of FractionGroup)
    Private _include As IncludeEnumerations = IncludeEnumerations.Proper
    Private _denominators As String = "3|4|5|6|8"
    Private _commonDenominators As Boolean
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1


#End Region
#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ElementName = "Fractions.ComparingFractions"
        Name = "Comparing Fractions"
        Instructions.Text = "Compare the fractions."
        HasAnswerBank = True
    End Sub

#End Region
#Region " Public Methods"

    ''' <summary>
    ''' Adds this set's rows to the grid between the shared initial and final rows. Answer Lines is
    ''' tagged DocumentRefresh. The rows that feed GenerateNewData are tagged ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        parent = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        prop.Property.Comment = "Determines whether an answer line is provided for each exercise."

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.CheckBox, "Fraction Formats", Me, "IncludeOptions", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Makes the row tall enough to show one checkbox per displayed value, which is four for
        ' the include options.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets optional fraction values and formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the possible denominator values."

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.CheckBox, "Common Denominators", Me, "CommonDenominators", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Specifies whether denominators are common in each exercise."

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.General, "Whole Number High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty(parent, Enums.PropertyIdEnumeration.General, "Whole Number Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        prop.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' The order matters. CreateExercises needs the new FractionGroups, and CreateStructure needs
    ''' the exercises it creates.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After loading, FractionGroups already comes from ReadElement, so the exercises are rebuilt
    ''' from it rather than regenerated.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    Public Overrides Sub GenerateNewData()
        Dim denoms As Integer()
        Dim fraction1 As Fraction
        Dim fraction2 As Fraction
        Dim group As FractionGroup
        Dim value As String
        Dim factor As Integer
        ' Seeds from the clock. Taking Ticks Mod Int32.MaxValue keeps the seed within Integer
        ' range for CInt.
        Dim generator As New System.Random(CInt(DateTime.Now.Ticks Mod Int32.MaxValue))
        Dim numerator1 As Integer
        Dim denominator1 As Integer
        Dim numerator2 As Integer
        Dim denominator2 As Integer
        Dim rawValue As Integer
        Dim noGroups As Boolean
        Dim selectedIncludeOptions As New ArrayList
        selectedIncludeOptions = GetSelectedIncludeOptions()
        value = String.Empty
        denoms = Math.Utilities.GetRandomIntegerArray(Me.Denominators, 200)
        Dim lowValue As Integer = RangeLow
        Dim highValue As Integer = RangeHigh
        lowValue = Math.Utilities.CheckMinValue(lowValue, highValue)

        ' Clearing the groups and resetting DuplicateCount makes each call start a fresh set.
        FractionGroups.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            group = New FractionGroup
            ' Tries up to 1001 times to build a pair that matches no earlier group. When the last
            ' try still matches, that group is kept anyway and DuplicateCount is incremented.
            For j As Integer = 0 To 1000
                group.Fractions.Clear()
                Dim optionIndex = Math.Utilities.GetRandomInteger(0, selectedIncludeOptions.Count)
                value = selectedIncludeOptions(optionIndex).ToString
                denominator1 = denoms(Math.Utilities.GetRandomCounter200())
                ' Random.Next excludes its upper bound, so the numerator falls in 1 to
                ' denominator-1, which gives a proper fraction. For example, a denominator of 5
                ' gives a numerator of 1 to 4.
                numerator1 = generator.Next(1, denominator1)
                rawValue = 0
                Select Case value
                    Case "proper" : 'don't do anything to numerator
                    Case "improper"
                        ' The factor is 1 or 2, so whole denominators are added to the numerator.
                        ' For example, 3/4 with factor 2 gives 11/4.
                        factor = generator.Next(1, 3)
                        numerator1 = (denominator1 * factor) + numerator1
                    Case "equivalent"
                        ' Scales both parts by a factor from 2 to 6. For example, 2/5 with factor
                        ' 3 gives 6/15.
                        factor = generator.Next(2, 7)
                        numerator1 = numerator1 * factor ' numerator is always<denominator, so can multiply by factors > 1
                        denominator1 = denominator1 * factor
                    Case "wholenumber"
                        ' A whole-number value from lowValue to highValue inclusive. The numerator
                        ' and denominator computed above are still passed to the Fraction as well.
                        rawValue = generator.Next(lowValue, highValue + 1)
                End Select
                fraction1 = New Fraction(numerator1, denominator1, rawValue)
                group.Fractions.Add(fraction1)

                optionIndex = Math.Utilities.GetRandomInteger(0, selectedIncludeOptions.Count)
                value = selectedIncludeOptions(optionIndex).ToString
                If Not CommonDenominators Then
                    denominator2 = denoms(Math.Utilities.GetRandomCounter200())
                Else
                    ' This copies denominator1 after any equivalent scaling. If the first fraction
                    ' became 6/15, the second also gets 15, and its numerator is drawn from 1 to
                    ' 14.
                    denominator2 = denominator1
                End If
                numerator2 = generator.Next(1, denominator2)
                rawValue = 0
                Select Case value
                    Case "proper" : 'don't do anything to numerator
                    Case "improper"
                        factor = generator.Next(1, 3)
                        numerator2 = (denominator2 * factor) + numerator2
                    Case "equivalent"
                        ' With common denominators the second fraction is not scaled, so its
                        ' denominator stays equal to the first fraction's.
                        If Not CommonDenominators Then
                            factor = generator.Next(2, 7)
                            denominator2 = denominator2 * factor
                            numerator2 = numerator2 * factor ' numerator is always<denominator, so can multiply by factors > 1
                        End If
                    Case "wholenumber"
                        rawValue = generator.Next(lowValue, highValue + 1)
                End Select
                fraction2 = New Fraction(numerator2, denominator2, rawValue)
                group.Fractions.Add(fraction2)
                ' CheckForDuplicates returns True when a match was found. So a False result ends
                ' the retry loop and keeps this group.
                noGroups = CheckForDuplicates(i, group)
                If Not noGroups Then Exit For
                If j = 1000 Then DuplicateCount += 1
            Next
            FractionGroups.Add(group)
        Next
        ' Sets ShowDuplicates when at least one exercise could not avoid repeating an earlier
        ' pair.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Turns the IncludeOptions flags into a list of option keywords. For example, 6 (2+4) gives
    ''' "improper" and "equivalent", and 15 gives all four.
    ''' </summary>
    Private Function GetSelectedIncludeOptions() As ArrayList
        Dim includeList As New ArrayList
        Select Case CInt(IncludeOptions)

            Case 1, 3, 5, 7, 9, 11, 13, 15
                includeList.Add("proper")
        End Select
        Select Case CInt(IncludeOptions)
            Case 2, 3, 6, 7, 10, 11, 14, 15
                includeList.Add("improper")
        End Select
        Select Case CInt(IncludeOptions)
            Case 4, 5, 6, 7, 12, 13, 14, 15
                includeList.Add("equivalent")
        End Select
        Select Case CInt(IncludeOptions)
            Case 8, 9, 10, 11, 12, 13, 14, 15
                includeList.Add("wholenumber")
        End Select
        ' When no flag matches (0, or any value these cases do not cover), it falls back to proper
        ' fractions. This keeps the list non-empty, so GenerateNewData always has an option to
        ' index.
        If includeList.Count = 0 Then includeList.Add("proper")
        Return includeList

    End Function
    ''' <summary>
    ''' Compares the candidate with groups 0 to groupIndex-1 only, position by position, using
    ''' Fraction's = operator. A reversed pair does not count as a match. With no match the function
    ''' reaches its end and returns the default False.
    ''' </summary>
    Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean
        For i As Integer = 0 To groupIndex - 1
            If FractionGroups(i).Fractions(0) = currentGroup.Fractions(0) And _
                FractionGroups(i).Fractions(1) = currentGroup.Fractions(1) Then Return True
        Next
    End Function
    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per group. ExerciseIndex records the group's
    ''' position, and EditItem uses it to update the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As ComparingFractionsExercise
        For i As Integer = 0 To FractionGroups.Count - 1
            exercise = New ComparingFractionsExercise(FractionGroups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub
    Private Sub CreateStructure()
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub
    Private Sub CalculateSolutions()
        For Each exercise As Exercise In Me.Items
            exercise.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Styles every exercise, sets the answer lines, and only then calculates dimensions, so sizes
    ''' take the final answer-line width into account.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim smallFont As Font
        Dim masterFont As Font = Appearance.MyFont
        ' The secondary font is 70% of the master size. For example, a 10 pt master font gives 7
        ' pt.
        smallFont = New Font(masterFont.FontFamily, CSng(masterFont.Size * 0.7), masterFont.Style)
        For Each exercise As ComparingFractionsExercise In Me.Items
            exercise.RefreshStructureFormat(masterFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each exercise As ComparingFractionsExercise In Me.Items
            exercise.CalculateDimensions()
        Next
        smallFont.Dispose()
    End Sub
    ''' <summary>
    ''' Works in two passes. The first finds the widest answer label across all exercises (starting
    ''' from 0), and the second gives every exercise that width, so all answer lines match.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim AnswerLineWidth As Integer
        Dim lineWidth As Integer
        Dim currentExercise As Exercise
        Dim showAnswerLine As Boolean = AnswerLine
        For Each currentExercise In Me.Items
            lineWidth = currentExercise.AcquireAnswerLabelWidth()
            If lineWidth > AnswerLineWidth Then AnswerLineWidth = lineWidth
        Next
        For Each currentExercise In Me.Items
            currentExercise.AnswerLineWidth = AnswerLineWidth
            currentExercise.SetAnswerLineVisibility(showAnswerLine)
        Next
    End Sub
    ''' <summary>
    ''' Writes this set's element with its "General" properties and the base content, followed by an
    ''' Exercises element containing each exercise's XML. ReadElement expects this same nesting.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each ex As ComparingFractionsExercise In Me.Items
            writer = ex.WriteXml(writer)
        Next
        writer.WriteEndElement() '/Exercises
        writer.WriteEndElement() '/ComparingFractions
        Return writer
    End Function
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() '/Options
        Return writer
    End Function
    ''' <summary>
    ''' Reads the properties and base content first, then rebuilds FractionGroups from the Exercises
    ''' element. Groups are appended to the current collection, which is not cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim denominator As Integer
        Dim numerator As Integer
        Dim rawValue As Integer
        Dim fraction As Fraction
        Dim group As FractionGroup

        ' Finds the first Exercises descendant, then iterates over its element children, one per
        ' exercise.
        Dim iterExercises As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        iterExercises.MoveNext()
        iterExercises = iterExercises.Current.SelectChildren(XPathNodeType.Element)

        If iterExercises.Count > 0 Then
            While iterExercises.MoveNext()
                group = New FractionGroup
                Dim iterFractions As XPathNodeIterator = iterExercises.Current.SelectChildren(XPathNodeType.Element)
                While iterFractions.MoveNext()
                    ' The attributes are read by position, not by name: the first is the raw
                    ' value, the second the numerator, the third the denominator. Changing the
                    ' attribute order that exercises write would break loading.
                    iterFractions.Current.MoveToFirstAttribute()
                    rawValue = Math.Utilities.IntegerStringToInvariantInteger(iterFractions.Current.Value)
                    iterFractions.Current.MoveToNextAttribute()
                    numerator = Math.Utilities.IntegerStringToInvariantInteger(iterFractions.Current.Value)
                    iterFractions.Current.MoveToNextAttribute()
                    denominator = Math.Utilities.IntegerStringToInvariantInteger(iterFractions.Current.Value)
                    fraction = New Fraction(numerator, denominator, rawValue)
                    group.Fractions.Add(fraction)
                    ' Returns the navigator from the attribute to its element so the iterator's
                    ' next MoveNext continues from the element.
                    iterFractions.Current.MoveToParent()
                End While
                FractionGroups.Add(group)
            End While
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise and its Edit reports a change. In that case
    ''' the answer bank entry at its ExerciseIndex is replaced with the new solution text. In every
    ''' other case the function returns the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
            Dim exercise As ComparingFractionsExercise
            exercise = DirectCast(item, ComparingFractionsExercise)
            If exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString())
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one group collection, so the copy gets its
    ''' own cloned collection before the base class clones its state into it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim obj As ComparingFractions = DirectCast(MemberwiseClone(), ComparingFractions)
        obj._fractionGroups = DirectCast(Me.FractionGroups.Clone(), TCollection(Of FractionGroup))
        obj = DirectCast(MyBase.Clone(obj), ComparingFractions)
        Return obj
    End Function
#End Region 
End Class
End Namespace
