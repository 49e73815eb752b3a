' Builds multiplication exercises from pairs of numbers: index 0 of each group is the multiplicand
' and index 1 the multiplier, each driven by its own settings object. GenerateNewData creates the
' groups and fills their values; SetDecimalPlaces, SetRounding and SetFormatting then adjust the
' same two Number objects in each group, and CreateExercises wraps each group in an exercise item.
' The Currency flag is read by several of these steps and only ever affects the multiplicand.
' Settings and generated values are written to and read back from XML in a matching element order,
' and Clone deep-copies the number set and both settings objects.
Option Explicit On
Option Strict On

Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Public Class AdvancedMultiplication
    Inherits AdvancedOperations

#Region "Properties"
    ''' <summary>
    ''' Supplies the range, distribution, decimals and rounding choice that the generation and
    ''' adjustment methods apply to the first number of every group.
    ''' </summary>
    Private _multiplicand As New MultiplicandProperties
    Public Property Multiplicand() As MultiplicandProperties
        Get
            Return Me._multiplicand
        End Get
        Set(ByVal value As MultiplicandProperties)
            Me._multiplicand = value
        End Set
    End Property

    Private _multiplier As New MultiplierProperties
    Public Property Multiplier() As MultiplierProperties
        Get
            Return Me._multiplier
        End Get
        Set(ByVal value As MultiplierProperties)
            Me._multiplier = value
        End Set
    End Property

    ''' <summary>
    ''' In this class the flag only changes the first number of each group; the multiplier is always
    ''' formatted with Currency set to False.
    ''' </summary>
    Private _currency As Boolean
    ''' <summary>
    ''' Gets or sets a value indicating whether to the first number is formatted as currency.
    ''' </summary>
    <PropertyValueDisplayedAs("", ""), Browsable(True)> _
    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal value As Boolean)
            Me._currency = value
        End Set
    End Property


    ''' <summary>
    ''' Appends the Currency checkbox, the multiplicand rows and the multiplier rows under the same
    ''' parent row returned by GetSecondaryProperties, then lets GetFinalProperties add whatever
    ''' follows them.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then _
            Throw New ArgumentNullException("propGrid")

        Dim pe As PropertyEnumerator = Nothing
        Dim pi As PropertyEnumerator = Nothing

        pe = Me.GetSecondaryProperties(propGrid)
        pi = propGrid.AppendProperty(pe, Enums.PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", "")
        pi.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pi.Property.Value.Look = New PropertyCheckboxLook
        pi.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetUpdate
        pi.Property.Comment = "Determines whether exercises are formatted as currency."

        ' Only the multiplicand receives the current Currency value, matching the rule that only
        ' the first number can be shown as currency.
        Me.Multiplicand.GetProperties(propGrid, pe, "Multiplicand", Me.Currency)
        Me.Multiplier.GetProperties(propGrid, pe, "Multiplier")

        Me.GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Methods"

    Public Sub New()
        MyBase.New()
        Me.ElementName = "AdvancedMultiplication"
        Me.Name = "Advanced Multiplication"
        Me.Instructions.Text = My.Resources.InstructionsMultiplication
        Me.HasAnswerBank = True
    End Sub
    ''' <summary>
    ''' Clearing first keeps groups from an earlier run from piling up; each new group gets exactly
    ''' two empty Number objects, so 20 exercises give 20 groups and 40 numbers before the values
    ''' are filled in.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        ' Add empty groups into the NumberSet
        Me.NumberSet.Groups.Clear()
        Dim nGroup As Math.NumberGroup
        Dim n As Math.Number
        For i As Integer = 0 To Me.NumberOfExercises - 1
            nGroup = New Math.NumberGroup
            n = New Math.Number
            nGroup.Numbers.Add(n)
            n = New Math.Number
            nGroup.Numbers.Add(n)
            Me.NumberSet.Groups.Add(nGroup)
        Next

        ' Set numbers in the number groups.
        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs2( _
       Me.Multiplicand.RangeLow, Me.Multiplicand.RangeHigh, Me.Multiplicand.Distribution, _
       Me.Multiplier.RangeLow, Me.Multiplier.RangeHigh, Me.Multiplier.Distribution)
        ' ShowDuplicates is only ever switched on here, never back to False, so a run with no
        ' duplicates leaves an earlier True in place.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub
    ''' <summary>
    ''' Each item computes its solution at once, and ExerciseIndex records its position so EditItem
    ''' can later update the matching answer bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        ' Clear all items from previous exercises.
        Me.Items.Clear()

        ' Add new exercise items.
        Dim ex As AdvancedMultiplicationExercise

        For i As Integer = 0 To Me.NumberSet.Groups.Count - 1
            ex = New AdvancedMultiplicationExercise(Me.NumberSet.Groups(i))
            ex.CalculateSolution()
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next

    End Sub
    ''' <summary>
    ''' Decimal places come from an entry in each array picked by GetDecimalCounter; the counter is
    ''' called twice per group normally, but only once when Currency is on, because the multiplicand
    ''' then skips its call.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        Dim decimalsMultiplicand() As Integer = Math.Utilities.GetDecimalPlaces(Me.Multiplicand.Decimals, 100)
        Dim decimalsMultiplier() As Integer = Math.Utilities.GetDecimalPlaces(Me.Multiplier.Decimals, 100)

        For Each nGroup As Math.NumberGroup In Me.NumberSet.Groups
            If Not Me.Currency Then
                ' Set multiplicand (first number)
                nGroup.Numbers(0).DecimalPlaces = decimalsMultiplicand(Math.Utilities.GetDecimalCounter())
            Else
                ' Currency always uses two decimal places, whatever Multiplicand.Decimals says.
                nGroup.Numbers(0).DecimalPlaces = 2
            End If
            ' Set multiplier (second number)
            nGroup.Numbers(1).DecimalPlaces = decimalsMultiplier(Math.Utilities.GetDecimalCounter())
        Next

    End Sub
    ''' <summary>
    ''' ModifiedValue is always rebuilt from GeneratedValue, so calling this again never rounds an
    ''' already rounded value; the Rounded flag records which path was taken for each number.
    ''' </summary>
    Public Overrides Sub SetRounding()

        For Each nGroup As Math.NumberGroup In Me.NumberSet.Groups
            If Me.Multiplicand.Round Then
                nGroup.Numbers(0).ModifiedValue = Math.Utilities.RoundToHighestValue(nGroup.Numbers(0).GeneratedValue)
                nGroup.Numbers(0).Rounded = True
            Else
                nGroup.Numbers(0).ModifiedValue = nGroup.Numbers(0).GeneratedValue
                nGroup.Numbers(0).Rounded = False
            End If

            If Me.Multiplier.Round Then
                nGroup.Numbers(1).ModifiedValue = Math.Utilities.RoundToHighestValue(nGroup.Numbers(1).GeneratedValue)
                nGroup.Numbers(1).Rounded = True
            Else
                nGroup.Numbers(1).ModifiedValue = nGroup.Numbers(1).GeneratedValue
                nGroup.Numbers(1).Rounded = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' The two multiplicand branches differ only in the Currency value; both flags are set on each
    ''' number before SetDecimalFormatting runs.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        For Each nGroup As Math.NumberGroup In Me.NumberSet.Groups
            If Not Me.Currency Then
                ' Set multiplicand (first number)
                nGroup.Numbers(0).DecimalPadding = True
                nGroup.Numbers(0).Currency = False
                nGroup.Numbers(0).SetDecimalFormatting()
            Else
                nGroup.Numbers(0).DecimalPadding = True
                nGroup.Numbers(0).Currency = True
                nGroup.Numbers(0).SetDecimalFormatting()
            End If

            ' Set multiplier (second number)
            nGroup.Numbers(1).DecimalPadding = True
            nGroup.Numbers(1).Currency = False
            nGroup.Numbers(1).SetDecimalFormatting()
        Next

    End Sub

    ''' <summary>
    ''' Order of output is general properties, multiplicand, multiplier, base content, then one
    ''' Exercises element holding every item; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the category options.
        Properties.XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        Properties.XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")

        writer = MyBase.WriteElement(writer)

        ' Write all of the exercise items.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' Every item in Items must be an AdvancedMultiplicationExercise, otherwise the loop throws
        ' InvalidCastException.
        For Each ex As AdvancedMultiplicationExercise In Me.Items
            writer = ex.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Closes the element opened with ElementName at the start of the method.
        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Writes the same settings as WriteElement, wrapped in an Options element and without any
    ''' exercise data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement("Options", "http://www.zallalor.com")

        ' Write properties.
        writer = Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the category options.
        Properties.XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        Properties.XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")

        ' Write the options for subitems.
        writer = MyBase.WriteOptions(writer)

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' A Nothing iterator returns silently; otherwise the settings sections are read in the order
    ''' WriteElement wrote them, and the stored exercises are appended to NumberSet, which this
    ''' method does not clear first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Read in properties
        Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        ' Read in the category options.
        Properties.XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")

        ' Read options for subitems.
        MyBase.ReadElement(iterator)

        ' READ EXERCISES
        ' ==============
        ' Descendant iterator from Exercises element
        Dim descendantNodes As System.Xml.XPath.XPathNodeIterator
        ' Passing True lets the match include the current node itself, and only the first
        ' Exercises element found is used.
        descendantNodes = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

        ' Move to Exercises
        descendantNodes.MoveNext()

        ' Select all child elements of Exercises, the exercises.
        descendantNodes = descendantNodes.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' When the Exercises element has no child elements, no groups are added.
        If descendantNodes.Count > 0 Then

            ' For each exercise, read data.
            Dim grp As Math.NumberGroup
            Dim n As Math.Number
            Dim nodes As System.Xml.XPath.XPathNodeIterator
            ' Each exercise element becomes one NumberGroup, with one Number per child element in
            ' document order.
            While descendantNodes.MoveNext()

                ' Create new number pair
                grp = New Math.NumberGroup

                ' Select the number nodes, children of an exercise.
                nodes = descendantNodes.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                ' For each number element, create a number object and set attributes.
                While nodes.MoveNext()
                    ' Create new number object.
                    n = New Math.Number

                    ' Read attributes; move to first attribute (Value).
                    nodes.Current.MoveToFirstAttribute()
                    ' Attribute order matters: the first attribute is parsed as the generated
                    ' value and the second as the decimal places, so attributes "1250" and "2"
                    ' give GeneratedValue 1250 and DecimalPlaces 2; invariant culture keeps
                    ' parsing the same on every machine, and a non-numeric value throws
                    ' FormatException.
                    n.GeneratedValue = Long.Parse(nodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)
                    nodes.Current.MoveToNextAttribute()
                    n.DecimalPlaces = Integer.Parse(nodes.Current.Value, System.Globalization.CultureInfo.InvariantCulture)

                    ' Add to NumberGroup
                    grp.Numbers.Add(n)

                    ' Move back to parent element (Exercise)
                    nodes.Current.MoveToParent()
                End While

                ' Add pair to NumberSet
                Me.NumberSet.Groups.Add(grp)
            End While
        End If

    End Sub
    ''' <summary>
    ''' Reads the same sections WriteOptions writes, then lets the base class read its own options.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        ' Read in category options.
        Properties.XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        Properties.XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadOptions(iterator)

    End Sub
    ''' <summary>
    ''' Returns False for Nothing or for any item that is not an exercise, without opening an
    ''' editor.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False
        If item.ItemType <> Enums.ItemTypeEnumeration.Exercise Then Return False

        ' Cast to access custom properties.
        Dim x As AdvancedMultiplicationExercise = CType(item, AdvancedMultiplicationExercise)

        ' Use the exercise view to edit the exercise values.
        If x.Edit() Then

            ' Update AnswerBank
            Me.AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.NumberGroup.Solution.FormattedValue)
            ' The answer bank slot is chosen by the ExerciseIndex set in CreateExercises, so the
            ' edited solution replaces the answer at that same position.
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' MemberwiseClone shares every reference field, so NumberSet and both settings objects are
    ''' replaced with their own clones to keep the copy's edits away from this instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clone1 As AdvancedMultiplication = CType(Me.MemberwiseClone, AdvancedMultiplication)
        clone1 = CType(MyBase.Clone(clone1), AdvancedMultiplication)

        ' Set values for reference types.
        clone1.NumberSet = CType(Me.NumberSet.Clone, Math.NumberSet)
        clone1.Multiplicand = CType(Me.Multiplicand.Clone, MultiplicandProperties)
        clone1.Multiplier = CType(Me.Multiplier.Clone, MultiplierProperties)
        Return clone1
    End Function

#End Region


End Class
