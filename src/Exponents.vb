' Builds and maintains a set of exercises, each pairing a randomly drawn integer base with an
' exponent. It also exposes the settings that drive generation to a property grid and saves and
' restores the set as XML. Generation fills ValueSets first, then computes each value set's
' solution, wraps each value set in an ExponentsExercise held in Items, and builds each exercise's
' structure. ValueSets and Items are parallel: index a in one matches index a in the other.
' Shuffle, CreateExercises and the XML read and write keep that alignment.
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math

''' <summary>Converts numbers to exponents.</summary>
Public Class Exponents : Inherits DocData.ExerciseSet

#Region " Class Variables "
    ''' <summary>
    ''' Source data for every exercise; Items is rebuilt from it, so it is the part that is saved
    ''' and restored.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of ExponentsValueSet)
#End Region
#Region " Properties "
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of ExponentsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
     ComponentModel.Browsable(True), _
     ComponentModel.Editor(GetType(Properties.Editors.EditorExponents2), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Exponents() As String = 2
    <ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                    -999, 999)> _
    Public Property RangeHigh() As Integer = 99
    <ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), _
                                                    -999, 999)> _
    Public Property RangeLow() As Integer = 1
    <ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enums.DistributionEnumeration = Enums.DistributionEnumeration.Balanced
#End Region
#Region " Public Methods "
    ''' <summary>
    ''' Each property is appended after the anchor returned by GetInitialProperties, between the
    ''' base class's initial and final properties; the tags mark which changes call for regenerating
    ''' the set rather than only refreshing the document.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim pBefore As VisualHint.SmartPropertyGrid.PropertyEnumerator
        Dim pAfter As VisualHint.SmartPropertyGrid.PropertyEnumerator
        pBefore = MyBase.GetInitialProperties(propGrid)
        pAfter = propGrid.AppendProperty(pBefore, Enums.PropertyIdEnumeration.CheckBox, "Answer Lines", Me, "AnswerLine", "")
        pAfter.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pAfter.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pAfter.Property.Tag = Enums.PropertyTagEnumeration.DocumentRefresh
        pAfter.Property.Comment = "Determines whether an answer line is provided for each exercise."
        ' Gives text such as "-999 to 999" in the current culture's number format, matching the
        ' bounds on the RangeHigh and RangeLow validators.
        Dim RangeString As String = (-999).ToString("N0", _
                                                    System.Globalization.CultureInfo.CurrentCulture) & _
                                    " to " & _
                                    CInt(999).ToString("N0", _
                                                       System.Globalization.CultureInfo.CurrentCulture)
        pAfter = propGrid.AppendProperty(pBefore, Enums.PropertyIdEnumeration.General, "Exponents", Me, "Exponents", "")
        pAfter.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        pAfter.Property.Comment = "Sets the number of exponents."
        pAfter = propGrid.AppendProperty(pBefore, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        pAfter.Property.Comment = "Sets the high end of the value range. Valid values: " & RangeString
        pAfter.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        pAfter = propGrid.AppendProperty(pBefore, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        pAfter.Property.Comment = "Sets the low end of the value range. Valid values: " & RangeString
        pAfter.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        pAfter = propGrid.AppendProperty(pBefore, Enums.PropertyIdEnumeration.RadioButton, "Distribution", Me, "Distribution", "")
        pAfter.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pAfter.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Makes the row as tall as the number of radio options, so each option gets its own line.
        pAfter.Property.HeightMultiplier = pAfter.Property.Value.GetDisplayedValues.Length()
        pAfter.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pAfter.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate
        MyBase.GetFinalProperties(propGrid)
    End Sub

    Sub New()
        MyBase.New()
        ElementName = "Exponents"
        Name = "Exponents"
        Instructions.Text = "Convert the values."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: solutions need the new value sets, exercises are built from those value sets,
    ''' and structures need the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Loaded data is rebuilt the same way as after generation, but with the loaded value sets
    ''' instead of new ones, and then formatted with the current appearance settings.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Draws one base and one exponent per exercise, retrying when the pair already appears in an
    ''' earlier value set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim ExpArr() As Integer
        Dim Low As Integer = RangeLow
        Dim High As Integer = RangeHigh
        ' Exponents are read from this array cyclically through PwrIndex, which wraps at 100 and
        ' carries across exercises.
        ExpArr = GetExponents(Exponents, 100)
        ' Low may be adjusted against High before the distribution ranges are built from the pair.
        Low = CheckMinValue(Low, High)
        Dim Ranges As MyCollections.TCollection(Of Math.DigitRange) = SetRanges(Low, High)
        Dim Dup As Boolean
        Dim SolCount As Integer
        Dim Pwr As Integer
        Dim PwrIndex As Integer
        Dim Base As Integer
        Dim vs As ExponentsValueSet
        ValueSets.Clear()
        DuplicateCount = 0
        ' Each exercise gets up to 1,001 draws. A unique pair is added at once. If the first 1,000
        ' draws are all duplicates, the 1,001st is still added, DuplicateCount is raised, and the
        ' loop ends because SolCount reaches 1,001.
        For a As Integer = 0 To NumberOfExercises - 1
            SolCount = 0
            Do
                Base = GetDistributedRandomInteger(Low, High, Distribution, Ranges)
                Pwr = ExpArr(PwrIndex)
                PwrIndex += 1
                If PwrIndex = 100 Then PwrIndex = 0
                ' Only the a value sets already added are compared, so the first exercise never
                ' counts as a duplicate.
                For i As Integer = 0 To a - 1
                    If Base = ValueSets(i).Base And _
                       Pwr = ValueSets(i).Exponent Then
                        Dup = True
                        Exit For
                    Else
                        Dup = False
                    End If
                Next i
                If Not Dup Then
                    vs = New ExponentsValueSet
                    vs.Base = Base
                    vs.Exponent = Pwr
                    ValueSets.Add(vs)
                    Exit Do
                Else
                    If SolCount = 1000 Then
                        vs = New ExponentsValueSet
                        vs.Base = Base
                        vs.Exponent = Pwr
                        ValueSets.Add(vs)
                        DuplicateCount += 1
                    End If
                    SolCount += 1
                End If
            Loop While SolCount <= 1000
        Next a
        ' Flags the set so that the duplicates forced in by the retry limit can be reported.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub
#End Region
#Region " Private Methods "
    ''' <summary>
    ''' Each value set computes its own solution from its base and exponent; this must run before
    ''' CreateExercises so exercises see current solutions.
    ''' </summary>
    Private Sub SetSolutions()
        For Each vs As ExponentsValueSet In ValueSets
            vs.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Discards the existing exercises and creates one per value set, storing its position so later
    ''' edits can update the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For a As Integer = 0 To ValueSets.Count - 1
            Dim EX As New ExponentsExercise(ValueSets(a))
            EX.ExerciseIndex = a
            Items.Add(EX)
        Next a
    End Sub

    Public Sub CreateStructure()
        For Each ex As Exercise In Items
            ex.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        ' The loop casts every item to ExponentsExercise, so Items must hold only exercises made
        ' by CreateExercises.
        For Each ex As ExponentsExercise In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ex.CalculateDimensions()
            ex.SetAnswerLineVisibility(AnswerLine)
        Next
    End Sub

    ''' <summary>
    ''' The same scrambled index map reorders both collections, so each exercise stays paired with
    ''' its value set. Clones are taken into temporary collections first because the originals are
    ''' cleared before refilling.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim vsCollection As New MyCollections.TCollection(Of ExponentsValueSet)
        Dim exCollection As New Items.ItemCollection
        Dim IndexMap As MyCollections.TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)
        For i As Integer = 0 To ValueSets.Count - 1
            vsCollection.Add(CType(ValueSets.Item(IndexMap.Item(i)).Clone, ExponentsValueSet))
            exCollection.Add(CType(Items.Item(IndexMap.Item(i)).Clone, Exercise))
        Next i
        ValueSets.Clear()
        Items.Clear()
        For Each vs As ExponentsValueSet In vsCollection
            ValueSets.Add(CType(vs.Clone, ExponentsValueSet))
        Next
        For Each ex As Exercise In exCollection
            Items.Add(CType(ex.Clone, Exercise))
        Next
    End Sub

    ''' <summary>
    ''' The layout is the element with its general properties, then base class content, then a
    ''' ValueSets child holding one entry per value set; ReadElement expects this order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs As ExponentsValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Appends the value sets found to ValueSets without clearing it first; exercises are rebuilt
    ''' from them later in SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Dim ci As System.Xml.XPath.XPathNodeIterator
        Dim ti As System.Xml.XPath.XPathNodeIterator
        ' Only the first ValueSets element below the current node is used.
        ci = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ci.MoveNext()
        ti = ci.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If ti.Count > 0 Then
            While ti.MoveNext
                Dim vs As New ExponentsValueSet
                ' Each child of ValueSets is one value set; its own child elements are handed to
                ' ReadXml.
                ci = ti.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                vs.ReadXml(ci)
                ValueSets.Add(vs)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when an exercise edit is accepted. In that case, the answer bank entry at
    ''' the exercise's index is replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If Not item Is Nothing Then
            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim ex As ExponentsExercise = CType(item, ExponentsExercise)
                If ex.Edit Then
                    AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        ' Nothing in a Boolean function converts to False, so any other item or a cancelled edit
        ' reports no change.
        Return Nothing
    End Function

    Public Overrides Function Clone() As Object
        Dim c As Exponents = CType(MemberwiseClone(), Exponents)
        ' MemberwiseClone copies the reference to the collection, so the copy is given its own
        ' cloned collection to avoid sharing value sets with the original.
        c._valueSets = CType(ValueSets.Clone, MyCollections.TCollection(Of ExponentsValueSet))
        c = CType(MyBase.Clone(c), Exponents)
        Return c
    End Function
#End Region

End Class
