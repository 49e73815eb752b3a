' Generates, lays out, saves, loads, shuffles and clones a set of clock-reading exercises.
' GenerateNewData draws random hour and minute pairs into ValueSets, SetOptions stamps the current
' face, clock type, format and conversion onto each pair, CreateExercises wraps each pair in a
' TellingTimeExercise in Items, and CreateStructure and RefreshStructure build and size those
' exercises. ValueSets and Items are kept in step by position, and Shuffle keeps that pairing by
' reordering both with one index list. After a file is opened the value sets come from
' ReadElement, so SetupAfterOpen rebuilds exercises without drawing new times.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
imports ZallaLor.MathResourceStudio.Math

Partial Public Class TellingTime
    Inherits ExerciseSet

#Region "New"

    ''' <summary>
    ''' ElementName is the tag WriteElement opens with; this set has no answer bank.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "TellingTime"
        Name = "Telling Time"
        Instructions.Text = "Show the time for each clock."
        HasAnswerBank = False
    End Sub

#End Region

#Region "EventHandlers"

#Region "Overrides"

    ''' <summary>
    ''' Order matters: times must exist before SetOptions can stamp options on them, and exercises
    ''' are built from the value sets only after those options are set, then given structure before
    ''' the base generate runs.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetOptions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' No new data or options here, because ValueSets already holds what ReadElement loaded,
    ''' including each value set's own options; only exercises, structure and sizing are rebuilt.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Reapplies the current options to the existing value sets without drawing new times, so the
    ''' same clocks keep their hours and minutes.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
        SetOptions()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

#End Region

#End Region

#Region "UI Interface"

    ''' <summary>
    ''' Fills NumberOfExercises slots, trying up to 1001 draws per slot (i2 from 0 to 1000) to find
    ''' a time not already used. If every try collides, the last draw is kept anyway and
    ''' DuplicateCount goes up. Example: 15-minute steps on a 12-hour clock allow 4 x 12 = 48 times,
    ''' so asking for 50 exercises leaves 2 duplicates and sets ShowDuplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        '   Clear the collection
        ValueSets.Clear()

        '   Reset this
        DuplicateCount = 0

        Dim IsDuplicate As Boolean
        Dim i2, HourValue, i3 As Integer
        Dim BaseRandom As New Random()
        Dim StartAt As Integer = 0
        Dim TTVS As TellingTimeValueSet
        Dim i1 As Integer

        '   Fill the collection
        For i1 = StartAt To NumberOfExercises - 1
            For i2 = 0 To 1000
                ' Minutes are a random multiple of the increment below 60, e.g. Minutes10 gives
                ' one of 0, 10, 20, 30, 40 or 50; Minutes60 always gives 0.
                Select Case Increments
                    Case TellingTimeIncrementEnumeration.Minute1
                        i3 = BaseRandom.Next(60)
                    Case TellingTimeIncrementEnumeration.Minutes5
                        i3 = BaseRandom.Next(12) * 5
                    Case TellingTimeIncrementEnumeration.Minutes10
                        i3 = BaseRandom.Next(6) * 10
                    Case TellingTimeIncrementEnumeration.Minutes15
                        i3 = BaseRandom.Next(4) * 15
                    Case TellingTimeIncrementEnumeration.Minutes30
                        i3 = BaseRandom.Next(2) * 30
                    Case TellingTimeIncrementEnumeration.Minutes60
                        i3 = 0
                End Select
                ' Random.Next upper bounds are exclusive, so 24-hour clocks get hours 0 to 23 and
                ' 12-hour clocks 1 to 12.
                If ClockType = TimeClockEnumeration.Hour24 Then
                    HourValue = BaseRandom.Next(0, 24)
                Else
                    HourValue = BaseRandom.Next(1, 13)
                End If

                '   Check for duplicates
                For i4 As Integer = 0 To i1 - 1
                    ' Compares only against the i1 value sets already added; for the first slot
                    ' the loop is empty and IsDuplicate keeps its initial False.
                    If i3 = ValueSets(i4).Minutes And HourValue = ValueSets(i4).Hour Then
                        IsDuplicate = True
                        Exit For
                    Else
                        IsDuplicate = False
                    End If
                Next

                '   Deal with a successful addition
                If Not IsDuplicate Then
                    TTVS = New TellingTimeValueSet
                    TTVS.Minutes = i3
                    TTVS.Hour = HourValue
                    ValueSets.Add(TTVS)
                    Exit For

                    '   Deal with being unable to find a unique time
                ElseIf i2 = 1000 Then
                    TTVS = New TellingTimeValueSet
                    TTVS.Minutes = i3
                    TTVS.Hour = HourValue
                    ValueSets.Add(TTVS)
                    DuplicateCount += 1
                End If
            Next
        Next

        '   Display a message about the duplicates
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Each value set gets a face index picked from those enabled in ClockFace plus the set-wide
    ''' clock type and 24-hour format. Conversion is copied as is, except Mixed, which picks per
    ''' value set with Rng.Next(2), storing 0 or 1 as the enumeration's underlying value.
    ''' </summary>
    Private Sub SetOptions()
        Dim Rng As Random
        Dim ConversionInt32 As Integer
        Dim RandomIndex As Integer
        Dim ClockFaceIndex As Integer
        Dim ClockFaceArray As New ArrayList
        Rng = New Random()
        ClockFaceArray = SelectedClockFaceArray()
        For Each TTVS As tellingtimevalueset In ValueSets
            RandomIndex = GetRandomInteger(0, ClockFaceArray.Count)
            ClockFaceIndex = CInt(ClockFaceArray(RandomIndex))
            TTVS.ClockFace = ClockFaceIndex
            TTVS.ClockType = ClockType
            TTVS.Format24Hour = Format24Hour
            Select Case Conversion
                Case TellingTimeConversionEnumeration.DigitalToAnalog
                    TTVS.Conversion = TellingTimeConversionEnumeration.DigitalToAnalog
                Case TellingTimeConversionEnumeration.AnalogToDigital
                    TTVS.Conversion = TellingTimeConversionEnumeration.AnalogToDigital
                Case TellingTimeConversionEnumeration.Mixed
                    ConversionInt32 = Rng.Next(2)
                    TTVS.Conversion = ConversionInt32
            End Select
        Next
    End Sub

    ''' <summary>
    ''' One exercise per value set, in the same order; ExerciseIndex records the position that
    ''' EditItem later uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i1 As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New TellingTimeExercise(ValueSets(i1))
            exercise.ExerciseIndex = i1
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each e As Exercise In Items
            e.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' ClockDiameter sets both the analog diameter and the digital width so the two styles share a
    ''' size; dimensions are computed last so they reflect the size, fonts and numbering set before.
    ''' Every item is cast to TellingTimeExercise, which holds for Items filled by CreateExercises.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each e As TellingTimeExercise In Items
            e.AnalogClock.Diameter = ClockDiameter
            e.DigitalClock.Width = ClockDiameter
            e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            e.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Treats ClockFace as bit flags: 1 enables face 0, 2 face 1, 4 face 2 and 8 face 3, and each
    ''' Select Case lists every value from 1 to 15 with that bit set. Example: ClockFace = 5 (1 + 4)
    ''' yields {0, 2}. With no bits set the list falls back to face 0, so SetOptions always has a
    ''' face to pick.
    ''' </summary>
    Private Function SelectedClockFaceArray() As ArrayList
        Dim FaceValue As Integer
        Dim A As New ArrayList

        FaceValue = CInt(ClockFace)
        Select Case FaceValue
            Case 1, 3, 5, 7, 9, 11, 13, 15
                A.Add(0)
        End Select
        Select Case FaceValue
            Case 2, 3, 6, 7, 10, 11, 14, 15
                A.Add(1)
        End Select
        Select Case FaceValue
            Case 4, 5, 6, 7, 12, 13, 14, 15
                A.Add(2)
        End Select
        Select Case FaceValue
            Case 8, 9, 10, 11, 12, 13, 14, 15
                A.Add(3)
        End Select

        If A.Count = 0 Then A.Add(0)
        Return A
    End Function


#End Region

#Region "Xml"

    ''' <summary>
    ''' Randomizes the Exercises collection
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' Both collections are reordered with the same index list so each exercise still sits
        ' beside its value set; the new lists are filled before clearing because entries are read
        ' from the old ones.
        Dim list As TCollection(Of Integer)
        Dim newExercises As ItemCollection
        Dim newValueSets As New TCollection(Of TellingTimeValueSet)
        newExercises = New ItemCollection

        '   Fill newValueSets with ValueSets and new Exercises
        list = GetScrambledIntegers(ValueSets.Count)
        For i1 As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(ValueSets(list(i1)))
            newExercises.Add(CType(Items(list(i1)), Exercise))
        Next

        '   Clear Values and Exercises
        ValueSets.Clear()
        Items.Clear()

        '   Replace Values
        For Each v As TellingTimeValueSet In newValueSets
            ValueSets.Add(v)
        Next

        '   Replace Exercises
        For Each e As Exercise In newExercises
            Items.Add(e)
        Next
    End Sub

#Region "Write Xml"

    ''' <summary>
    ''' Writes this element
    ''' </summary>
    ''' <param name="writer">writer used to write this element</param>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Writes General properties, then base content, then a ValueSets element with one child
        ' per value set; ReadElement reads in this same order and namespace.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        '   Write the Time Values
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As TellingTimeValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        '   Finish the element
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        '   Finish the Options
        writer.WriteEndElement()
        Return writer
    End Function

#End Region

#Region "Read Xml"

    ''' <summary>
    ''' Reads this element
    ''' </summary>
    ''' <param name="iterator">the iterator used to select the element</param>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        '   Read the Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        '   Create iterator
        Dim valuesIterator As XPathNodeIterator
        ' Finds the ValueSets element, matching the current node itself too, steps onto it, and
        ' reads each child element as one value set by passing that child's own elements to
        ' ReadXml. Loaded value sets are appended to whatever ValueSets already holds.
        Dim iterator2 As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator2.MoveNext()

        iterator2 = iterator2.Current.SelectChildren(XPathNodeType.Element)
        If iterator2.Count > 0 Then
            While iterator2.MoveNext
                Dim valueSet As New TellingTimeValueSet
                valuesIterator = iterator2.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valuesIterator)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        '   Read the Properties
        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#End Region

#Region "Editing"

    ''' <summary>
    ''' After a confirmed edit, the answer bank entry at the exercise's ExerciseIndex gets the new
    ''' formatted solution. A Nothing item, a non-exercise item or a cancelled edit reaches the end
    ''' without Return, which yields False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As TellingTimeExercise = CType(item, TellingTimeExercise)
            If exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
    End Function

#End Region

#Region "Cloning"

    ''' <summary>
    ''' MemberwiseClone copies field references, so the value set collection is cloned separately to
    ''' keep the copy from sharing it; the result then goes through the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim new1 As TellingTime
        new1 = CType(MemberwiseClone(), TellingTime)
        new1._valueSets = CType(ValueSets.Clone, TCollection(Of TellingTimeValueSet))
        new1 = CType(Clone(new1), TellingTime)
        Return new1
    End Function

#End Region

End Class
