Imports System
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Components
Imports ZallaLor


Namespace Geometry

''' <summary>
''' An exercise set of lines to measure. ValueSets and Items are kept in step by index: item i is
''' built from value set i, and its ExerciseIndex is i.
''' </summary>
Public Class MeasuringLines
    Inherits ZallaLor.MathResourceStudio.DocData.ExerciseSet

#Region "Declarations"
    Private _valueSets As New TCollection(Of MeasuringLinesValueSet)
    Private _measureToNearest As String = "cm"
    ''' <summary>
    ''' Lengths are in hundredths of an inch, so the defaults give lines from 1 to 7 inches.
    ''' </summary>
    Private _maxLength As Integer = 700
    Private _minLength As Integer = 100
#End Region

    Public ReadOnly Property ValueSets() As TCollection(Of MeasuringLinesValueSet)
        Get
            Return _valueSets
        End Get
    End Property
#Region "Properties"
    ''' <summary>
    ''' The chosen display string itself is what gets stored, and it is copied into every value set.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("cm", "mm", "1""", "1/2""", "1/4""", "1/8""", "1/16""")> _
    Public Property MeasureToNearest() As String
        Get
            Return _measureToNearest
        End Get
        Set(ByVal value As String)
            _measureToNearest = value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator limits each bound only to 25..1300 and does not compare MinLength with
    ''' MaxLength. GenerateNewData puts the two in order.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 1300)> _
    Public Property MaxLength() As Integer
        Get
            Return _maxLength
        End Get
        Set(ByVal value As Integer)
            _maxLength = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 25, 1300)> _
    Public Property MinLength() As Integer
        Get
            Return _minLength
        End Get
        Set(ByVal value As Integer)
            _minLength = value
        End Set
    End Property

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pe As PropertyEnumerator = Nothing, pi As PropertyEnumerator = Nothing

        'Get the initial properties (name, columns, appearance, etc.)
        pe = GetInitialProperties(propGrid)

        '===General Exercise Properties===

        pi = propGrid.AppendProperty(pe, PropertyIdEnumeration.General, "Measure to Nearest", Me, "MeasureToNearest", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("list")
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pi.Property.Comment = "Sets the measuring task."

        pi = propGrid.AppendProperty(pe, PropertyIdEnumeration.UpDownButton5, "Minimum Line Length", Me, "MinLength", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pi.Property.Comment = "Sets the minimum length of the lines in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        pi = propGrid.AppendProperty(pe, PropertyIdEnumeration.UpDownButton5, "Maximum Line Length", Me, "MaxLength", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pi.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pi.Property.Comment = "Sets the maximum length of the lines in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 to 1300"

        GetFinalProperties(propGrid)

    End Sub

    Public Sub New()

        ElementName = "Geometry.MeasuringLines"

        Name = "Measuring Lines"
        Instructions.Text = "Measure the lines."
        HasAnswerBank = True

    End Sub

#Region "Overrides"

    ''' <summary>
    ''' The order matters: value sets first, then exercises built from them, then their structure,
    ''' then the base.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        'Make the values
        GenerateNewData()

        'Pass those values to their respective exercises
        CreateExercises()

        'Create the structure of the exercise set that we've added
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' Loaded value sets are recalculated with the current MeasureToNearest before exercises
        ' are built from them.
        SetSolutions()

        'Pass those values to their respective exercises
        CreateExercises()

        'Create the structure of the exercise set that we've added
        CreateStructure()

        RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub

    Public Overrides Sub Refresh()

        MyBase.Refresh()

        RefreshStructure()

    End Sub

    Public Overrides Sub ExerciseSetUpdate()

        MyBase.ExerciseSetUpdate()

    End Sub

    Public Overrides Sub GenerateNewData()

        Dim i As Integer
        Dim y As Integer   'Generates a random number within the set limits.
        Dim oRan As New Random()
        Dim min As Integer = Me.MinLength
        Dim max As Integer = Me.MaxLength
        Dim dupTries As Integer

        'Make sure the min is less than the max
        min = Math.Utilities.CheckMinValue(min, max)

        Me.ValueSets.Clear()
        ' ShowDuplicates is only ever switched on here, never reset.
        Me.DuplicateCount = 0

        For i = 0 To Me.NumberOfExercises - 1

            dupTries = 0

            Do

                Dim oVS As New MeasuringLinesValueSet
                'Generate the line length
                y = oRan.Next(min, max + 1)

                oVS.MeasureToNearest = Me.MeasureToNearest
                oVS.RawLineLength = y

                'Calculate the solution
                oVS.CalculateSolution()

                ' Each exercise gets up to 1001 tries. On the try where dupTries is 1000, the
                ' duplicate is added anyway and counted. The counter then passes 1000 and the loop
                ' ends. This happens when NumberOfExercises exceeds the number of distinct
                ' lengths.
                If IsDuplicate(oVS) = False Then
                    ValueSets.Add(oVS)
                    Exit Do 'Make sure we don't add to the collection again.
                ElseIf dupTries = 1000 Then
                    ValueSets.Add(oVS)
                    Me.DuplicateCount += 1
                End If

                dupTries += 1
                If dupTries > 1000 Then Exit Do 'Make sure we don't add to the collection again.

            Loop

        Next

        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub



    ''' <summary>
    ''' Duplicates are judged on LineLength, not on the raw random value.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As MeasuringLinesValueSet) As Boolean

        'This checks to see if the given value already exists in the collection
        '
        'If so, abort so we do not add it to the collection
        '

        Dim i As Integer

        For i = 0 To ValueSets.Count - 1
            If ValueSets(i).LineLength = valueSet.LineLength Then
                Return True
            End If
        Next i

        Return False

    End Function

    Private Sub SetSolutions()

        For Each oVS As MeasuringLinesValueSet In ValueSets
            oVS.MeasureToNearest = Me.MeasureToNearest
            oVS.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' EditItem uses ExerciseIndex to find the matching answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()

        Me.Items.Clear()

        For i As Integer = 0 To Me.ValueSets.Count - 1
            Dim oExercise As New MeasuringLinesExercise(ValueSets(i))

            oExercise.ExerciseIndex = i

            Me.Items.Add(oExercise)
        Next

    End Sub

    Public Sub CreateStructure()

        For Each oExercise As Exercise In Me.Items
            oExercise.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        Dim oFont As Font = Me.Appearance.MyFont
        ' The key font is 70% of the worksheet font, so 12 pt becomes 8.4 pt. It is disposed after
        ' the loop, so exercises must not keep it past this call.
        Dim reducedFont As New Font(oFont.FontFamily, CType(oFont.Size * 0.7, Single), oFont.Style)

        ' Every item must be a MeasuringLinesExercise, or the loop throws InvalidCastException.
        For Each oExercise As MeasuringLinesExercise In Me.Items
            oExercise.RefreshStructureFormat(oFont, reducedFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            oExercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
            oExercise.CalculateDimensions()
        Next

        reducedFont.Dispose()

    End Sub

    Public Overloads Overrides Sub Shuffle()
        'Randomize the objects.

        Dim oValues As New TCollection(Of MeasuringLinesValueSet)
        Dim oItems As New ItemCollection
        ' The same permutation is applied to value sets and items, so pairs stay matched. This
        ' needs Items.Count to equal ValueSets.Count.
        Dim oRan As TCollection(Of Integer) = Math.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'Copy the values and exercises to our temp area
        For i As Integer = 0 To Me.ValueSets.Count - 1
            oValues.Add(CType(Me.ValueSets(oRan(i)).Clone, MeasuringLinesValueSet))
            oItems.Add(CType(Me.Items(oRan(i)).Clone, Exercise))
        Next

        'Now add them back based on the random pattern
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each oValueSet As MeasuringLinesValueSet In oValues
            Me.ValueSets.Add(CType(oValueSet.Clone, MeasuringLinesValueSet))
        Next

        For Each oItem As Exercise In oItems
            Me.Items.Add(CType(oItem.Clone, Exercise))
        Next

    End Sub

    ''' <summary>
    ''' Element layout: own properties, then base properties, then a ValueSets element with one
    ''' child per value set. ReadElement expects this layout.
    ''' </summary>
    Public Overloads Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        'Write the Element data to the XmlTextWriter specified in the arguments.

        'Make sure we do have a writer
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write the beginning of the element
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'Now write the element's properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write properties from the base
        writer = MyBase.WriteElement(writer)

        'Now write the values
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each oValueSet As MeasuringLinesValueSet In ValueSets
            writer = oValueSet.WriteXml(writer)
        Next

        'Write the end of the ValueSets element
        writer.WriteEndElement()

        'Write the end of the Element element
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Options hold settings only; no value sets are written.
    ''' </summary>
    Public Overloads Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'Write the Options data to the XmlTextWriter specified in the arguments.

        'Make sure we do have a writer
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write the beginning of the options element
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'Now write the element's properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write properties from the base
        writer = MyBase.WriteOptions(writer)

        'Write the end of the Options element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        'Called externally.

        If iterator Is Nothing Then Exit Sub

        'Read the element properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read the base properties
        MyBase.ReadElement(iterator)

        'Read the values in the "ValueSets" area

        'Get the iterator for the Values
        Dim tmpIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        tmpIterator.MoveNext()

        'Select all children
        tmpIterator = tmpIterator.Current.SelectChildren(XPathNodeType.Element)

        ' Each child element of ValueSets becomes one value set, read from its own child elements.
        ' They are appended to whatever ValueSets already holds.
        If tmpIterator.Count > 0 Then
            Do While tmpIterator.MoveNext()
                Dim oItem As New MeasuringLinesValueSet
                Dim propertiesIterator As XPathNodeIterator = tmpIterator.Current.SelectChildren(XPathNodeType.Element)

                oItem.ReadXml(propertiesIterator)

                ValueSets.Add(oItem)

            Loop

        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        'Read the element properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        'Read the base properties
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns False (the default) when the item is Nothing, is not an exercise, or the dialog was
    ''' cancelled.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean

        If item Is Nothing = False AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim oEx As MeasuringLinesExercise = CType(item, MeasuringLinesExercise)

            If oEx.Edit Then
                ' Replaces only this exercise's answer, at its ExerciseIndex.
                Me.AnswerBank.ChangeAnswerBank(oEx.ExerciseIndex, oEx.AcquireFormattedSolution)
                Return True
            End If
        End If

    End Function

    Public Overrides Function Clone() As Object

        Dim oNewDoc As MeasuringLines

        'Shallow copy
        oNewDoc = CType(Me.MemberwiseClone, MeasuringLines)

        'Deep copy.
        oNewDoc._valueSets = CType(Me.ValueSets.Clone, TCollection(Of MeasuringLinesValueSet))

        oNewDoc = CType(MyBase.Clone(oNewDoc), MeasuringLines)

        Return oNewDoc

    End Function

#End Region

End Class

End Namespace
