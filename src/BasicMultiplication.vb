Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.MyCollections
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Enums
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Multiplication worksheet. Each exercise is a NumberGroup of exactly two Numbers, drawn from the
''' ranges of Factor1 and Factor2.
''' </summary>
Public Class BasicMultiplication
    Inherits BasicOperations

#Region " Properties "

    ''' <summary>
    ''' Each factor gets its own settings object, so changing one factor's range in the grid leaves
    ''' the other unchanged.
    ''' </summary>
    Private _factor1 As BasicMultiplicationFactor = New BasicMultiplicationFactor
    Private _factor2 As BasicMultiplicationFactor = New BasicMultiplicationFactor

    Public Property Factor1() As BasicMultiplicationFactor
        Get
            Return _factor1
        End Get
        Set(ByVal value As BasicMultiplicationFactor)
            _factor1 = value
        End Set
    End Property

    Public Property Factor2() As BasicMultiplicationFactor
        Get
            Return _factor2
        End Get
        Set(ByVal value As BasicMultiplicationFactor)
            _factor2 = value
        End Set
    End Property

#End Region

#Region " GetProperties "

    ''' <summary>
    ''' The properties are appended in order: the secondary properties, then both factors under the
    ''' same category enumerator with the labels "Factor 1" and "Factor 2", then the final
    ''' properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim specialCategoryEnumerator As PropertyEnumerator = GetSecondaryProperties(propGrid)

        Factor1.GetProperties(propGrid, specialCategoryEnumerator, "Factor 1")
        Factor2.GetProperties(propGrid, specialCategoryEnumerator, "Factor 2")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        ElementName = "BasicMultiplication"
        Name = "Basic Multiplication"
        Instructions.Text = My.Resources.InstructionsMultiplication
        HasAnswerBank = True
    End Sub

#End Region

#Region " GenerateNewData "

    ''' <summary>
    ''' Replaces every group with a new pair. As in BasicAddition, a pair is redrawn up to 1001
    ''' times until it repeats no earlier group; one still repeated after that is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Each factor's low end is checked against its high end before its digit ranges are built.
        ' The same checked low value is then used for SetRanges and for every GetRandomLong call,
        ' so the drawn values match the ranges.
        Dim low1 As Long = NumberSet.CheckMinValue(Factor1.RangeLow, Factor1.RangeHigh)
        Dim low2 As Long = NumberSet.CheckMinValue(Factor2.RangeLow, Factor2.RangeHigh)
        Dim ranges1 As TCollection(Of DigitRange) = Utilities.SetRanges(low1, Factor1.RangeHigh)
        Dim ranges2 As TCollection(Of DigitRange) = Utilities.SetRanges(low2, Factor2.RangeHigh)
        Dim group As NumberGroup

        ' Clearing the groups and the count first means each call builds a new set. DuplicateCount
        ' therefore covers only this run.
        NumberSet.Groups.Clear()
        DuplicateCount = 0

        ' When NumberOfExercises is zero, the loop does not run and Groups stays empty.
        For index As Integer = 0 To NumberOfExercises - 1
            group = New NumberGroup
            group.Numbers.Add(New Number)
            group.Numbers.Add(New Number)
            For tryCount As Integer = 0 To 1000
                ' Numbers(0) always comes from Factor1 and Numbers(1) from Factor2. Exercises that
                ' read the group by position depend on this order.
                group.Numbers(0).GeneratedValue = Utilities.GetRandomLong(low1, Factor1.RangeHigh, Factor1.Distribution, ranges1)
                group.Numbers(1).GeneratedValue = Utilities.GetRandomLong(low2, Factor2.RangeHigh, Factor2.Distribution, ranges2)
                ' Compares with the groups added before this one only.
                If Not NumberSet.CheckForDuplicates(index, group) Then Exit For
                ' This test comes after the duplicate check, so it is reached with tryCount at
                ' 1000 only when the last draw still repeats an earlier group. For example, a
                ' range of 1 to 1 for both factors gives 1 × 1 every time, so every group after
                ' the first is counted.
                If tryCount = 1000 Then DuplicateCount += 1
            Next
            ' The group is added only after its retries end. This is why CheckForDuplicates(index,
            ' group) never compares a group with itself.
            NumberSet.Groups.Add(group)
        Next

        ' ShowDuplicates is only switched on here, never off.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

#End Region

#Region " CreateExercises "

    ''' <summary>
    ''' ExerciseIndex is the position in NumberSet.Groups; EditItem uses it for the answer bank.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        ' Items is rebuilt from NumberSet.Groups, so the groups must be generated or read first.
        ' An empty Groups gives an empty Items.
        Items.Clear()
        For index As Integer = 0 To NumberSet.Groups.Count - 1
            ' The loop calls the overridable CreateExercise, so a subclass supplies its own
            ' exercise type while keeping this indexing.
            Dim exercise As BasicMultiplicationExercise = CreateExercise(NumberSet.Groups(index))
            ' The solution is computed once here. Later it changes only through an edit.
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' BasicDivision builds its own exercises on the same groups.
    ''' </summary>
    Protected Overridable Function CreateExercise(ByVal group As NumberGroup) As BasicMultiplicationExercise
        ' The exercise is built on the group object itself, not on a copy made here.
        Return New BasicMultiplicationExercise(group)
    End Function

#End Region

#Region " Write "

    ''' <summary>
    ''' Same layout as BasicAddition: General, the two factors, the base element output, Exercises
    ''' and HiddenValues.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        ' The settings come before the base output. WriteSettings and ReadSettings use the same
        ' three section names, General, Factor1 and Factor2, so a saved file reads back into the
        ' same properties.
        writer = WriteSettings(writer)
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each item As Item In Items
            ' Every item must be a BasicMultiplicationExercise, or the cast throws an
            ' InvalidCastException.
            writer = CType(item, BasicMultiplicationExercise).WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        ' Each hidden value is written as its own value element, in collection order.
        For Each number As Integer In HiddenValues
            writer.WriteElementString("value", CStr(number))
        Next
        writer.WriteEndElement()

        ' This closes the ElementName element opened at the start.
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Options carries the same settings as the full element but no exercises or hidden values.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = WriteSettings(writer)
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    Private Function WriteSettings(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = XmlUtilities.WriteProperties(writer, Factor1, "Factor1")
        Return XmlUtilities.WriteProperties(writer, Factor2, "Factor2")
    End Function

#End Region

#Region " Read "

    ''' <summary>
    ''' Groups and hidden values are appended to the existing collections. Numbers are read by
    ''' attribute position: the value first, then the decimal places.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        Dim descendantIterator As XPathNodeIterator
        Dim childIterator As XPathNodeIterator

        ' With no iterator, nothing is read and nothing changes.
        If iterator Is Nothing Then Exit Sub

        ' The settings are read first, then the base data, then the groups and hidden values.
        ReadSettings(iterator)
        MyBase.ReadElement(iterator)

        ' Because matchSelf is True, the current node itself can match. Only the first Exercises
        ' element found is used.
        descendantIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        If descendantIterator.MoveNext Then
            ' Each element child of Exercises is one exercise, and each element child of an
            ' exercise is one number.
            descendantIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While descendantIterator.MoveNext
                Dim group As NumberGroup = New NumberGroup
                childIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
                Do While childIterator.MoveNext
                    Dim number As Number = New Number
                    ' The parse depends on the attribute order. If the order differs, the value
                    ' and the decimal places swap. A missing or non-numeric attribute makes
                    ' Long.Parse or Integer.Parse throw.
                    childIterator.Current.MoveToFirstAttribute()
                    number.GeneratedValue = Long.Parse(childIterator.Current.Value, CultureInfo.InvariantCulture)
                    childIterator.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(childIterator.Current.Value, CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                    ' Back from the attribute to the number element before the next MoveNext.
                    childIterator.Current.MoveToParent()
                Loop
                NumberSet.Groups.Add(group)
            Loop
        End If

        ' The exercise search used its own iterator, so iterator.Current is still the element
        ' passed in. This search therefore starts from the same node.
        descendantIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If descendantIterator.MoveNext Then
            descendantIterator = descendantIterator.Current.SelectChildren(XPathNodeType.Element)
            Do While descendantIterator.MoveNext
                ' The values are appended in document order, matching the order in which
                ' WriteElement wrote them.
                HiddenValues.Add(Utilities.IntegerStringToInvariantInteger(descendantIterator.Current.Value))
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' Only the settings and the base options are read, so the groups and hidden values stay as
        ' they are.
        ReadSettings(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    Private Sub ReadSettings(ByVal iterator As XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Factor1, "Factor1", "Factor1Properties")
        XmlUtilities.ReadProperties(iterator, Factor2, "Factor2", "Factor2Properties")
    End Sub

#End Region

#Region " EditItem "

    ''' <summary>
    ''' Only a confirmed edit updates the answer bank.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' A Nothing item or any item that is not an exercise returns False without opening an
        ' editor.
        If item Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False

        Dim exercise As BasicMultiplicationExercise = CType(item, BasicMultiplicationExercise)
        If exercise.Edit() Then
            ' ExerciseIndex, set in CreateExercises, chooses the answer bank entry, and it
            ' receives the solution as recalculated by the edit.
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
            Return True
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone keeps the run-time type, so BasicDivision is copied here too.
        Dim copy As BasicMultiplication = CType(MyBase.MemberwiseClone(), BasicMultiplication)
        ' MemberwiseClone copies only references. NumberSet and both factors are replaced with
        ' clones; without that step, the copy would share them with this worksheet.
        copy.NumberSet = CType(NumberSet.Clone(), NumberSet)
        copy.Factor1 = CType(Factor1.Clone(), BasicMultiplicationFactor)
        copy.Factor2 = CType(Factor2.Clone(), BasicMultiplicationFactor)

        ' The partly built copy is passed to the Clone overload that takes a target object, and
        ' its result is returned as the clone.
        Return CType(Me.Clone(copy), BasicMultiplication)
    End Function

#End Region

End Class
