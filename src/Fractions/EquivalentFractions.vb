' Generates and manages a set of equivalent-fraction exercises: each exercise comes from a value
' set holding a random proper base fraction plus its equivalents, with some numerators or
' denominators hidden. GenerateNewData fills ValueSets, UpdateValueSets applies the hiding choice,
' CreateExercises turns each set into an exercise in Items, and CreateStructure and
' RefreshStructure build, format and measure those exercises. ValueSets and Items stay
' index-aligned, and Shuffle reorders both with one permutation to keep them so. Sets are saved to
' and read back from XML, and SetupAfterOpen rebuilds the exercises from the loaded sets without
' drawing new random data.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Math.Utilities
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Enums

Namespace Fractions

Public Class EquivalentFractions
    Inherits ExerciseSet

#Region " Private Fields "

    ''' <summary>
    ''' Source data for the exercises; position x here matches exercise x in Items, and ReadElement
    ''' appends to it rather than replacing it.
    ''' </summary>
    Private _valueSets As New TCollection(Of EquivalentFractionsValueSet)
    Private _equivalentFractions As NumberOfFractionsEnumeration = NumberOfFractionsEnumeration.One
    Private _hiddenValues As HiddenValuesEnumeration = HiddenValuesEnumeration.Numerators
    ''' <summary>
    ''' Pipe-separated list of candidate denominators handed to GetRandomIntegerArray when new data
    ''' is generated.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"

#End Region

#Region " Public Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of EquivalentFractionsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"1 Fraction", "2 Fractions", "3 Fractions"}), Browsable(True)> _
    Public Property NumberOfEquivalentFractions() As NumberOfFractionsEnumeration
        Get
            Return _equivalentFractions
        End Get
        Set(ByVal Value As NumberOfFractionsEnumeration)
            _equivalentFractions = Value
        End Set
    End Property

    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Numerators", "Denominators", "Mixed"})> _
    Public Property HiddenValues() As HiddenValuesEnumeration
        Get
            Return _hiddenValues
        End Get
        Set(ByVal Value As HiddenValuesEnumeration)
            _hiddenValues = Value
        End Set
    End Property

    <Browsable(True), Editor(GetType(Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(TypeConverters.ConverterGeneric))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Sub New()

        Me.ElementName = "Fractions.EquivalentFractions"
        Me.Name = "Equivalent Fractions"
        Me.Instructions.Text = "Complete the equivalent fractions."
        Me.HasAnswerBank = True

    End Sub

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim groupEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pi As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        groupEnumerator = GetInitialProperties(propGrid)

        ' This property and Denominators are tagged for a full regeneration, while HiddenValues is
        ' tagged only for an update, because changing which values are hidden does not need new
        ' fractions.
        pi = propGrid.AppendProperty(groupEnumerator, PropertyIdEnumeration.RadioButton, "Equivalent Fractions", Me, "NumberOfEquivalentFractions", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pi.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The row height is set to the number of displayed values, so each of the three radio
        ' options gets its own row.
        pi.Property.HeightMultiplier = pi.Property.Value.GetDisplayedValues.Length
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pi.Property.Comment = "Sets the number of equivalent fractions in each exercise."

        pi = propGrid.AppendProperty(groupEnumerator, PropertyIdEnumeration.RadioButton, "Hidden Values", Me, "HiddenValues", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pi.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        pi.Property.HeightMultiplier = pi.Property.Value.GetDisplayedValues.Length
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        pi.Property.Comment = "Determines which values are hidden."

        pi = propGrid.AppendProperty(groupEnumerator, PropertyIdEnumeration.General, "Denominators", Me, "Denominators", "")
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pi.Property.Comment = "Sets the possible denominator values."

        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Order matters: new sets must exist before hiding is applied to them, and exercises must
    ''' exist before their structure can be built.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    ''' <summary>
    ''' Keeps the current fractions and only reapplies the hidden-value choice to each set.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()

        UpdateValueSets()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Builds exercises from the sets already in ValueSets rather than generating new ones, then
    ''' formats and measures them before the base class setup runs.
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

        '  Creates new values.

        Dim gGen As New Random(CInt(DateTime.Now.Ticks Mod 2147483647L))
        '  Generates new random number type random object
        Dim numProperties As Integer() = GetRandomIntegerArray(Denominators, 200)
        '  Array of random integers 
        Dim minimum As Integer
        Dim noGood As Boolean
        Dim answer As Fraction
        Dim myValueSet As EquivalentFractionsValueSet

        ' Previous sets and the duplicate count are discarded before generating.
        ValueSets.Clear()
        DuplicateCount = 0

        Dim x As Integer
        ' For each exercise, up to 1001 random candidates are tried; a candidate whose fractions
        ' equal, position by position, those of any earlier set is rejected, and on the attempt
        ' where Count reaches 1000 the duplicate is accepted anyway and counted in DuplicateCount.
        For x = 0 To NumberOfExercises - 1
            Dim Count As Integer = 0
            Do
                minimum = numProperties(GetRandomCounter200)
                ' Random.Next excludes its upper bound, so the numerator runs from 1 to one less
                ' than the chosen denominator, giving a proper fraction; a denominator of 5 gives
                ' a numerator of 1 to 4.
                Dim numerator As Integer = gGen.Next(1, minimum)
                Dim whole As Integer = 0
                ' minimum holds the chosen denominator, and the whole part is always 0.
                answer = New Fraction(numerator, minimum, whole)

                myValueSet = New EquivalentFractionsValueSet
                myValueSet.BaseFraction = answer.Clone
                myValueSet.NumberOfEquivalents = NumberOfEquivalentFractions
                myValueSet.AddEquivalents()

                Dim y As Integer
                ' For x = 0 this loop does not run, so noGood keeps its initial False and the
                ' first set is accepted on its first attempt.
                For y = 0 To x - 1
                    Dim m As Integer
                    Dim match As Boolean = True
                    For m = 0 To myValueSet.Fractions.Count - 1
                        If myValueSet.Fractions(m) <> ValueSets(y).Fractions(m) Then match = False : Exit For
                    Next
                    If match Then
                        noGood = True
                        Exit For
                    Else
                        noGood = False
                    End If
                Next
                If noGood = False Then
                    ValueSets.Add(myValueSet.Clone) : Exit Do
                Else
                    If Count = 1000 Then
                        ValueSets.Add(myValueSet.Clone)
                        DuplicateCount += 1
                    End If
                End If

                Count += 1
            Loop Until Count > 1000
        Next

        ' Any forced duplicate turns on ShowDuplicates.
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Copies the set-level HiddenValues choice into every value set and lets each set work out
    ''' which of its own values to hide.
    ''' </summary>
    Private Sub UpdateValueSets()

        Dim eq As EquivalentFractionsValueSet

        For Each eq In ValueSets
            eq.HiddenValues = HiddenValues
            eq.SetHiddenValues()
        Next

    End Sub

    Public Sub CreateExercises()

        '  Creates the exercise objects and stores them in Items.
        Me.Items.Clear()

        Dim x As Integer

        For x = 0 To ValueSets.Count - 1
            ' ExerciseIndex records the position in ValueSets, which EditItem later uses to
            ' address the answer bank entry.
            Dim ex As New EquivalentFractionsExercise(ValueSets(x))
            ex.ExerciseIndex = x
            Me.Items.Add(ex)
        Next

    End Sub

    Private Sub CreateStructure()

        Dim Ex As EquivalentFractionsExercise

        '  Create structure hierarchy and visibility
        For Each Ex In Items
            Ex.CreateStructure()
        Next

    End Sub

    ''' <summary>
    ''' Formats every exercise with the appearance and numbering fonts, equalizes answer lines, then
    ''' measures each exercise; measuring comes last so dimensions reflect the new formatting.
    ''' </summary>
    Private Sub RefreshStructure()

        '  Sets up font and then updates the item.

        '  Create the item fonts
        Dim smallFont As Font = Appearance.MyFont
        Dim bigFont As Font
        ' The second font is 0.7 times the appearance font size, so a 12 pt appearance font gives
        ' 8.4 pt.
        Dim largeSize As Single = smallFont.Size * 0.7
        bigFont = New Font(smallFont.FontFamily, largeSize, smallFont.Style)

        Dim Ex As EquivalentFractionsExercise

        For Each Ex In Items
            Ex.RefreshStructureFormat(smallFont, bigFont, Appearance.MyColor, Appearance.MyKeyColor)
            Ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        '  Set the answer line width.
        SetAnswerLines()

        '  Measure exercises
        For Each Ex In Items
            Ex.CalculateDimensions()
        Next

        ' Only the font created in this method is disposed; the appearance font is not disposed
        ' here.
        bigFont.Dispose()

    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest answer label, which stays 0 when Items is empty, and
    ''' the second gives every exercise that width so the answer lines line up and applies the
    ''' AnswerLine visibility setting.
    ''' </summary>
    Private Sub SetAnswerLines()

        '  Find the widest answer label.
        Dim w As Integer
        Dim e As Exercise
        Dim maxWidth As Integer
        Dim vis As Boolean = Me.AnswerLine

        For Each e In Items
            w = e.AcquireAnswerLabelWidth
            If w > maxWidth Then maxWidth = w
        Next

        '  Set the width of all the answer lines.
        For Each e In Items
            e.AnswerLineWidth = maxWidth
            e.SetAnswerLineVisibility(vis)
        Next

    End Sub

    Public Overrides Sub Shuffle()

        '  Shuffles the questions

        Dim vs As New TCollection(Of EquivalentFractionsValueSet)
        Dim newItemsCollection As New ItemCollection
        ' One permutation is applied to both collections so each value set stays paired with its
        ' exercise; with three sets and an order of 2,0,1, the old third set and its exercise both
        ' move to the front.
        Dim randomOrder As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)

        '  Shuffles the questions
        Dim x As Integer
        For x = 0 To ValueSets.Count - 1
            vs.Add(ValueSets(randomOrder(x)))
            newItemsCollection.Add(Me.Items(randomOrder(x)))
        Next

        ' The reordered entries are copied back into the existing collections instead of replacing
        ' the collection objects.
        ValueSets.Clear()
        Me.Items.Clear()

        Dim newVS As EquivalentFractionsValueSet
        For Each newVS In vs
            ValueSets.Add(newVS)
        Next

        Dim item As Exercise
        For Each item In newItemsCollection
            Me.Items.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Writes the set element, its General properties, the base class content, then a ValueSets
    ''' element with one child per set; ReadElement expects this same nesting.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        With writer

            .WriteStartElement(Me.ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            .WriteStartElement("ValueSets", "http://www.zallalor.com")
            Dim vs As EquivalentFractionsValueSet
            For Each vs In ValueSets
                writer = vs.WriteXml(writer)
            Next
            .WriteEndElement()

            .WriteEndElement()

        End With

        Return writer

    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' ArgumentNullException is not an InvalidOperationException, so a null writer reaches the
        ' caller; only InvalidOperationException is handled, and the writer is returned as it
        ' stands.
        Try
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement("Options", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            writer.WriteEndElement()
            Return writer

        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            Return writer

        Finally

        End Try

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        With iterator

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            ' Takes the first ValueSets element below the current node; each of its child elements
            ' becomes one value set, read from that element's own children and appended after any
            ' sets already present.
            Dim i As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            i.MoveNext()
            Dim j As System.Xml.XPath.XPathNodeIterator
            i = i.Current().SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If i.Count > 0 Then
                While i.MoveNext
                    Dim vs As New EquivalentFractionsValueSet
                    j = i.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    vs.ReadXml(j)
                    ValueSets.Add(vs)
                End While
            End If

        End With

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns False by default when the item is Nothing, is not an exercise, or the edit is not
    ''' confirmed; on a confirmed edit the answer bank entry at the exercise's index is replaced
    ''' with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Exit Function

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim ex As EquivalentFractionsExercise = item
            If ex.Edit = True Then
                AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                Return True
            End If
        End If

    End Function

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies field references, so the value set field is replaced with the
        ' result of ValueSets.Clone before the base class finishes the copy.
        Dim copy As EquivalentFractions = CType(MemberwiseClone(), EquivalentFractions)
        copy._valueSets = ValueSets.Clone
        copy = MyBase.Clone(copy)
        Return copy

    End Function

#End Region

End Class

End Namespace
