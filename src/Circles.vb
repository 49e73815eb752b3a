' Builds a set of circle exercises that ask for the circumference, the area or both.
' GenerateNewData draws distinct radii into ValueSets. SetSolutions gives each value set a unit, a
' shown radius or diameter, the task and pi, and then solves it. CreateExercises wraps each value
' set in an exercise at the same index, and CreateStructure and RefreshStructure lay those
' exercises out. GetProperties lists the settings in a property grid and tags each one by whether
' a change needs new radii, new solutions or only a redraw. Settings and value sets go to and from
' XML in matching order, and after loading the exercises are rebuilt from the stored values rather
' than regenerated.
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class Circles
    Inherits ExerciseSet

#Region "Constructor"
    Public Sub New()
        MyBase.New()

        ' WriteElement opens the saved element with this name, so changing it changes what gets
        ' written to the file.
        ElementName = "Circles"

        Name = "Circles" 'default name
        Instructions.Text = "Calculate the circumference and area of each circle."
        HasAnswerBank = True

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Holds one entry per exercise in exercise order; CreateExercises, Shuffle and EditItem rely
    ''' on index i here matching exercise index i.
    ''' </summary>
    Private _valueSets As TCollection(Of CirclesValueSet) = New TCollection(Of CirclesValueSet)

    Public ReadOnly Property ValueSets() As TCollection(Of CirclesValueSet)
        Get
            Return _valueSets
        End Get
    End Property


    Private _task As CirclesTaskEnumeration = CirclesTaskEnumeration.CircumferenceAndArea
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String(2) {"Circumference", "Area", "Circumference and Area"})>
    Public Property Task() As CirclesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As CirclesTaskEnumeration)
            _task = Value
        End Set
    End Property

    ''' <summary>
    ''' Pi is kept as text chosen from the four listed labels, and SetSolutions hands it unchanged
    ''' to every value set before solving.
    ''' </summary>
    Private _piValue As String = "3.14"
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String(3) {"3.14", "3.142", "3.1416", "3.14159"})>
    Public Property PiValue() As String
        Get
            Return _piValue
        End Get
        Set(ByVal Value As String)
            _piValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The validator checks RangeHigh and RangeLow separately, each within 1 to 999;
    ''' GenerateNewData passes the pair through Utilities.CheckMinValue before drawing.
    ''' </summary>
    Private _rangeHigh As Integer = 20
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    Private _distribution As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String(1) {"Normal", "Balanced"})>
    Public Property Distribution() As Enums.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enums.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

    ''' <summary>
    ''' The text is passed to Utilities.AcquireDecimalMultipliers, which supplies the multipliers
    ''' that GenerateNewData applies to each drawn whole number.
    ''' </summary>
    Private _decimals As String = 0
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal Value As String)
            _decimals = Value
        End Set
    End Property


    ''' <summary>
    ''' The size is in hundredths of an inch and is passed to every exercise in RefreshStructure;
    ''' the validator keeps it within 50 to 500.
    ''' </summary>
    Private _circleDisplaySize As Integer = 160
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)>
    Public Property CircleDisplaySize() As Integer
        Get
            Return _circleDisplaySize
        End Get
        Set(ByVal Value As Integer)
            _circleDisplaySize = Value
        End Set
    End Property

    Private _displayedValues As CirclesDisplayedValuesEnumeration = CirclesDisplayedValuesEnumeration.Radius
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String(2) {"Radius", "Diameter", "Radius and Diameter"})>
    Public Property DisplayedValues() As CirclesDisplayedValuesEnumeration
        Get
            Return _displayedValues
        End Get
        Set(ByVal Value As CirclesDisplayedValuesEnumeration)
            _displayedValues = Value
        End Set
    End Property


    ''' <summary>
    ''' The text may hold several units separated by "|". AcquireRandomMeasurementUnits picks one
    ''' unit per circle, so "cm|m" gives each circle either cm or m at random.
    ''' </summary>
    Private _measurementUnits As String = "cm"
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(Editors.EditorMeasurementUnits), GetType(Drawing.Design.UITypeEditor))>
    Public Property MeasurementUnits() As String
        Get
            Return _measurementUnits
        End Get
        Set(ByVal Value As String)
            _measurementUnits = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Adds this set's rows between the base class's initial and final rows. Each row binds to a
    ''' property of this object by its name string, so renaming a property means changing the
    ''' matching string here.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim ptye_general As PropertyEnumerator = Nothing
        Dim ptye_refresh As PropertyEnumerator
        Dim ptye_update As PropertyEnumerator
        Dim ptye_generate As PropertyEnumerator

        ptye_general = GetInitialProperties(propGrid)

        ' Answer lines only change the layout (SetAnswerLines reads AnswerLine), so this row
        ' carries the refresh tag.
        ptye_refresh = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine")
        ptye_refresh.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        ptye_refresh.Property.Value.Look = New PropertyCheckboxLook
        ptye_refresh.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        ptye_refresh.Property.Comment = "Determines whether an answer line is provided for each exercise."


        ptye_update = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.RadioButton, "Task", Me, "Task")
        ptye_update.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        ptye_update.Property.Value.Look = New PropertyRadioButtonLook
        ' HeightMultiplier equals the number of choice labels, for example 3 for Task, so each
        ' radio button gets its own line.
        ptye_update.Property.HeightMultiplier = ptye_update.Property.Value.GetDisplayedValues.Length
        ptye_update.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        ptye_update.Property.Comment = "Sets the specific task for this activity."

        ptye_update = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.General, "Value of Pi", Me, "PiValue")
        ptye_update.Property.Feel = propGrid.GetRegisteredFeel("list")
        ptye_update.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        ptye_update.Property.Comment = "Sets the value of Pi."


        Dim validNumbers As String
        ' The limits are formatted in the current culture, so the row comments show 1 and 999 in
        ' local number style, matching the validators on RangeLow and RangeHigh.
        validNumbers = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        ' GenerateNewData reads the range, the distribution and the decimals, so these rows carry
        ' the generate tag; changing them needs new radii.
        ptye_generate = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.General, "Radius Range High", Me, "RangeHigh")
        ptye_generate.Property.Comment = "Sets the high end of the value range. Valid values: " & validNumbers
        ptye_generate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ptye_generate = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.General, "Radius Range Low", Me, "RangeLow")
        ptye_generate.Property.Comment = "Sets the low end of the value range. Valid values: " & validNumbers
        ptye_generate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ptye_generate = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution")
        ptye_generate.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        ptye_generate.Property.Value.Look = New PropertyRadioButtonLook
        ptye_generate.Property.HeightMultiplier = ptye_generate.Property.Value.GetDisplayedValues.Length
        ptye_generate.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        ptye_generate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ptye_generate = propGrid.AppendProperty(ptye_general, 8001, "Decimals", Me, "Decimals")
        ptye_generate.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ptye_generate.Property.Comment = "Sets the number of decimal places in each number."

        ' The display size only affects drawing, so this row is tagged for a refresh rather than
        ' new data.
        ptye_refresh = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.UpDownButton5, "Circle Display Size", Me, "CircleDisplaySize")
        ptye_refresh.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ptye_refresh.Property.Tag = PropertyTagEnumeration.DocumentRefresh
        ptye_refresh.Property.Comment = "Sets the size of the space in which the circle is drawn in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        ' SetSolutions reads the displayed values and the units, so these rows carry the update
        ' tag: new solutions, same radii.
        ptye_update = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.RadioButton, "Displayed Values", Me, "DisplayedValues")
        ptye_update.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        ptye_update.Property.Value.Look = New PropertyRadioButtonLook
        ptye_update.Property.HeightMultiplier = ptye_update.Property.Value.GetDisplayedValues.Length
        ptye_update.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        ptye_update.Property.Comment = "Sets the displayed values."

        ptye_update = propGrid.AppendProperty(ptye_general, PropertyIdEnumeration.General, "Measurement Units", Me, "MeasurementUnits")
        ptye_update.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        ptye_update.Property.Comment = "Sets the unit of measurement."

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' The order matters. Solutions need the new ValueSets, exercises wrap those solved sets, and
    ''' the structure is built from the new exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After opening a file, ValueSets already holds the stored values, so no new data is drawn.
    ''' Only the exercises and their layout are rebuilt, before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub


    ''' <summary>
    ''' The base refresh runs first, and then every exercise is reformatted with the current
    ''' appearance settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the radii but reruns SetSolutions, which also draws the units again and, with
    ''' RadiusAndDiameter, the radius-or-diameter choice.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        SetSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub


    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises radii. Each radius is a distributed random whole
    ''' number in the range, scaled by a decimal multiplier, and redrawn until it differs from all
    ''' earlier radii.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim lowVal As Integer = RangeLow
        Dim highVal As Integer = RangeHigh

        lowVal = Utilities.CheckMinValue(lowVal, highVal)

        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(lowVal, highVal)
        ' Utilities.GetRandomCounter100 indexes this multiplier array, choosing which multiplier
        ' scales each drawn number.
        Dim multiplier As Decimal() = Utilities.AcquireDecimalMultipliers(Decimals, 100)

        Dim equationFound As Boolean
        Dim count As Integer
        Dim rValue As Decimal

        ' Earlier values and the duplicate count are discarded, so each generate starts fresh.
        ValueSets.Clear()
        DuplicateCount = 0

        Dim ct As CirclesValueSet

        For i As Integer = 0 To NumberOfExercises - 1
            count = 0
            ' Allows up to 1001 draws per exercise, with count running from 0 to 1000. A unique
            ' radius is added and the loop exits early.
            Do
                rValue = Utilities.GetDistributedRandomInteger(lowVal, highVal, Distribution, digitRanges)
                rValue = rValue * multiplier(Utilities.GetRandomCounter100)

                ' When i is 0 there are no earlier radii, so this loop does not run and
                ' equationFound keeps its initial False, which accepts the first draw.
                For j As Integer = 0 To i - 1
                    If rValue = ValueSets(j).Radius Then
                        equationFound = True
                        Exit For
                    Else
                        equationFound = False
                    End If
                Next
                If equationFound = False Then
                    ct = New CirclesValueSet
                    ct.Radius = rValue
                    ValueSets.Add(ct)
                    Exit Do
                End If
                ' On the last allowed draw (count = 1000) the radius is kept even if it repeats
                ' and is counted as a duplicate. The following increment to 1001 then ends the
                ' loop.
                If count = 1000 Then
                    ct = New CirclesValueSet
                    ct.Radius = rValue
                    ValueSets.Add(ct)
                    DuplicateCount = DuplicateCount + 1
                End If
                count = count + 1
            Loop While count <= 1000

        Next
        ' ShowDuplicates is only set here, never cleared, and only when at least one repeated
        ' radius was kept.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' One shared generator serves both SetSolutions and AcquireRandomMeasurementUnits instead of a
    ''' new Random per call.
    ''' </summary>
    Private Shared ReadOnly _random As New Random

    ''' <summary>
    ''' Units are assigned first. Then each value set gets its displayed value, task and pi, and
    ''' calculates its solution.
    ''' </summary>
    Private Sub SetSolutions()
        Dim rnd As Random = _random

        AcquireRandomMeasurementUnits()

        Dim testValue As Integer

        For Each ct As CirclesValueSet In ValueSets
            ' With RadiusAndDiameter, rnd.Next(2) returns 0 or 1, so each circle independently
            ' shows its diameter (0) or its radius (1).
            If DisplayedValues = CirclesDisplayedValuesEnumeration.RadiusAndDiameter Then
                testValue = rnd.Next(2)
                If testValue = 0 Then
                    ct.DisplayedValue = CirclesDisplayedValuesEnumeration.Diameter
                Else
                    ct.DisplayedValue = CirclesDisplayedValuesEnumeration.Radius
                End If
            Else
                ct.DisplayedValue = DisplayedValues
            End If
            ' SetDisplayValue runs after DisplayedValue is set, and CalculateSolution runs after
            ' Task and PiValue are set, because each step depends on the one before it.
            ct.SetDisplayValue()
            ct.Task = Task
            ct.PiValue = PiValue
            ct.CalculateSolution()
        Next
    End Sub

    Private Sub AcquireRandomMeasurementUnits()
        Dim sepChar As Char = "|"c
        Dim rnd As Random = _random

        Dim unitArray As String() = MeasurementUnits.Split(sepChar)

        Dim unitCount As Integer = unitArray.Length
        Dim index As Integer

        For Each ct As CirclesValueSet In ValueSets
            index = rnd.Next(unitCount)
            ct.MeasurementUnit = unitArray(index)
        Next
    End Sub

    ''' <summary>
    ''' Replaces all items with one exercise per value set, built in ValueSets order.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()

        Dim ic As CirclesExercise

        For i As Integer = 0 To ValueSets.Count - 1
            ic = New CirclesExercise(ValueSets(i))
            ' EditItem uses this index to update the matching answer-bank entry.
            ic.ExerciseIndex = i
            Items.Add(ic)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim ex As Exercise

        For Each ex In Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' SetAnswerLines runs after the loop because it needs the width of every exercise's label
    ''' before it sets any answer line.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim ex As CirclesExercise

        For Each ex In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDisplaySize)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ex.CalculateDimensions()
        Next

        SetAnswerLines()
    End Sub

    ''' <summary>
    ''' Uses two passes. The first finds the widest answer label, and the second gives every line
    ''' that width so all answer lines align. With no items the width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()

        Dim alw As Integer
        Dim wAnswer As Boolean = AnswerLine
        Dim maxLabelWidth As Integer
        Dim ex As Exercise

        For Each ex In Items
            alw = ex.AcquireAnswerLabelWidth
            If alw > maxLabelWidth Then
                maxLabelWidth = alw
            End If
        Next

        For Each ex In Items
            ex.AnswerLineWidth = maxLabelWidth
            ex.SetAnswerLineVisibility(wAnswer)
        Next
    End Sub

    ''' <summary>
    ''' The same scrambled index ranID(i) picks both the value set and the exercise, so each
    ''' exercise stays paired with its own values at the new position.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim ranID As TCollection(Of Integer)
        Dim ranVS As New TCollection(Of CirclesValueSet)
        Dim ranExs As New ItemCollection

        ranID = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            ranVS.Add(DirectCast(ValueSets(ranID(i)).Clone, CirclesValueSet))
            ranExs.Add(DirectCast(Me.Items(ranID(i)).Clone, Exercise))
        Next

        ' Both collections are emptied only after the reordered copies are complete, because the
        ' copies read from the originals.
        ValueSets.Clear()
        Items.Clear()

        For Each vs As CirclesValueSet In ranVS
            ValueSets.Add(DirectCast(vs.Clone, CirclesValueSet))
        Next

        For Each ex As Exercise In ranExs
            Items.Add(DirectCast(ex.Clone, Exercise))
        Next
    End Sub


    ''' <summary>
    ''' Writes the element, then the General properties, then the base content, then a ValueSets
    ''' wrapper holding each value set in order. ReadElement reads them back in the same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each vs As CirclesValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Reads the General properties and the base content, then finds the first ValueSets element.
    ''' Each child element becomes a CirclesValueSet read from that child's own elements. Loaded
    ''' sets are appended to whatever ValueSets already holds.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim ctciter As XPathNodeIterator
            Dim childNodes As XPathNodeIterator

            ' Passing True includes the current node itself in the descendant search, and MoveNext
            ' positions the iterator on the first match.
            ctciter = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ctciter.MoveNext()

            childNodes = ctciter.Current.SelectChildren(XPathNodeType.Element)

            If childNodes.Count > 0 Then
                While childNodes.MoveNext()
                    Dim vs As New CirclesValueSet

                    ctciter = childNodes.Current.SelectChildren(XPathNodeType.Element)

                    vs.ReadXml(ctciter)

                    ValueSets.Add(vs)
                End While
            End If
        End If
    End Sub


    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

        End If
    End Sub

    ''' <summary>
    ''' Only exercise items are edited. When the edit returns True, the answer-bank entry at the
    ''' exercise's index gets the new formatted solution; in every other case the function ends
    ''' without Return and yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As CirclesExercise = DirectCast(item, CirclesExercise)

                If ex.Edit Then
                    AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If

    End Function

#Region "IClonable"
    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing the same ValueSets collection, so the copy gets
    ''' its own cloned collection before the base class clones the items.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExerciseSet As Circles = DirectCast(MyBase.MemberwiseClone, Circles)

        newExerciseSet._valueSets = DirectCast(ValueSets.Clone, TCollection(Of CirclesValueSet))

        Return DirectCast(MyBase.Clone(newExerciseSet), Circles) 'clones item properties

    End Function

#End Region

End Class
