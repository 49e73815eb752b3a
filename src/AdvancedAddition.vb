' Builds addition worksheets in which each exercise adds two numbers. GenerateNewData fills
' NumberSet with one two-number group per exercise and has NumberSet generate values from the
' Addend1 and Addend2 ranges and distributions. SetRounding, SetDecimalPlaces and SetFormatting
' then rewrite those numbers in place, and CreateExercises wraps each group in an
' AdvancedAdditionExercise. All of these assume each group holds the first addend at index 0 and
' the second at index 1. Settings are saved and restored through XmlUtilities under the "General",
' "Addend1" and "Addend2" sections. Clone gives the copy its own number set and addend settings.
Option Strict On
Option Explicit On


Imports System
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedAddition
    Inherits AdvancedOperations


#Region " Defined Elements "
    Private _addend1 As New Addend1Properties
    Private _addend2 As New Addend2Properties
    ''' <summary>
    ''' Kept as text rather than a number because SetDecimalPlaces passes it to
    ''' Math.Utilities.GetDecimalPlaces to build its lookup array; the default is "0".
    ''' </summary>
    Private _decimals As String = CStr(0)

    Public Property Addend1() As Addend1Properties
        Get
            Return Me._addend1
        End Get
        Set(ByVal Value As Addend1Properties)
            Me._addend1 = Value
        End Set
    End Property

    Public Property Addend2() As Addend2Properties
        Get
            Return Me._addend2
        End Get
        Set(ByVal Value As Addend2Properties)
            Me._addend2 = Value
        End Set
    End Property

    <Browsable(True), Editor(GetType(EditorDecimals), GetType(UITypeEditor)), TypeConverter(GetType(ConverterGeneric))> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal Value As String)
            Me._decimals = Value
        End Set
    End Property

    ''' <summary>
    ''' When true, SetDecimalPlaces gives every number two places and ignores Decimals, and
    ''' SetFormatting switches on currency formatting.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})> _
    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal Value As Boolean)
            Me._currency = Value
        End Set
    End Property
    Private _currency As Boolean

#End Region

#Region " Method Overrides "
    ' Description:
    '   Retrieves the properties that can be set in the SmartPropertyGrid
    Public Overrides Sub GetProperties( _
     ByVal propGrid As PropertyGrid)

        ' secondary is the parent row returned by the base class; Currency, Decimals and both
        ' addend blocks are added under it in that order.
        Dim secondary As PropertyEnumerator
        Dim currentRef As PropertyEnumerator

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        secondary = Me.GetSecondaryProperties(propGrid)
        currentRef = propGrid.AppendProperty( _
            secondary, PropertyIdEnumeration.CurrencyCheckBox, "Currency", Me, "Currency", String.Empty)
        currentRef.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        currentRef.Property.Value.Look = New PropertyCheckboxLook
        currentRef.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        currentRef.Property.Comment = _
         "Determines whether exercises are formatted as currency."

        ' This row is added with a literal id rather than a PropertyIdEnumeration member.
        currentRef = propGrid.AppendProperty(secondary, 8001, "Decimals", Me, _
         "Decimals", String.Empty)
        currentRef.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        currentRef.Property.Comment = _
         "Sets the number of decimal places in each number."
        ' Decimals has no effect while Currency is on, so the row is disabled. This is checked
        ' only when the grid is built, so changing Currency does not re-enable the row until
        ' GetProperties runs again.
        If Me.Currency = True Then
            propGrid.EnableProperty(currentRef, False)
        End If

        Me.Addend1.GetProperties(propGrid, secondary, "Addend 1")
        Me.Addend2.GetProperties(propGrid, secondary, "Addend 2")
        ' The base class's final rows are added after the addend blocks, so they appear last in
        ' the grid.
        Me.GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Public Constructors "
    Public Sub New()
        MyBase.New()
        ' ElementName becomes the name of the XML element that WriteElement opens.
        Me.ElementName = "AdvancedAddition"
        Me.Name = "Advanced Addition"
        Me.Instructions.Text = My.Resources.InstructionsAddition
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region " Public Methods "
    Public Overrides Sub GenerateNewData()
        Dim i As Integer
        Dim currentNumber1 As Number
        Dim currentNumber2 As Number
        Dim currentGroup As NumberGroup

        ' Old groups are discarded, and one group of two empty Numbers is built per exercise. When
        ' NumberOfExercises is zero, the set is left empty.
        Me.NumberSet.Groups.Clear()
        For i = 0 To Me.NumberOfExercises - 1
            currentGroup = New NumberGroup()
            currentNumber1 = New Number()
            currentGroup.Numbers.Add(currentNumber1)
            currentNumber2 = New Number()
            currentGroup.Numbers.Add(currentNumber2)
            Me.NumberSet.Groups.Add(currentGroup)
        Next i
        ' NumberSet fills each pair from the two addend ranges and returns how many duplicates it
        ' produced.
        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs2( _
         Me.Addend1.RangeLow, _
         Me.Addend1.RangeHigh, _
         Me.Addend1.Distribution, _
         Me.Addend2.RangeLow, _
         Me.Addend2.RangeHigh, _
         Me.Addend2.Distribution)
        ' ShowDuplicates is only ever set to true here, so a true value from an earlier run stays
        ' true even when this run has no duplicates.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    Public Overrides Sub CreateExercises()
        Dim i As Integer
        Dim currentExercise As AdvancedAdditionExercise

        ' remove old exercises
        Me.Items.Clear()

        ' Builds one exercise per group. ExerciseIndex records the group's position so EditItem
        ' can update the matching answer bank entry.
        For i = 0 To Me.NumberSet.Groups.Count - 1
            ' generate exercises
            currentExercise = New AdvancedAdditionExercise(Me.NumberSet.Groups(i))
            currentExercise.CalculateSolution()
            currentExercise.ExerciseIndex = i
            Me.Items.Add(currentExercise)
        Next i
    End Sub

    Public Overrides Sub SetDecimalPlaces()
        Dim i As Integer
        ' The array is built even when Currency is on and goes unused in that case. Which entry
        ' applies each time comes from Math.Utilities.GetDecimalCounter.
        Dim decimalArray As Integer() = _
         Math.Utilities.GetDecimalPlaces(Me.Decimals, 100)
        Dim currentGroup As NumberGroup
        Dim currentNumber As Number

        If Me.Currency = True Then
            For Each currentGroup In Me.NumberSet.Groups
                For Each currentNumber In currentGroup.Numbers
                    currentNumber.DecimalPlaces = 2
                Next
            Next
        Else
            ' In vertical layout there is one lookup per group, so both addends share the same
            ' number of decimal places. In horizontal layout each number gets its own lookup.
            If Me.Orientation = OrientationEnumeration.Vertical Then
                For Each currentGroup In Me.NumberSet.Groups
                    currentGroup.VerticalOrientation = True
                    i = decimalArray(Math.Utilities.GetDecimalCounter())
                    For Each currentNumber In currentGroup.Numbers
                        currentNumber.DecimalPlaces = i
                    Next
                Next
            Else
                For Each currentGroup In Me.NumberSet.Groups
                    currentGroup.VerticalOrientation = False
                    For Each currentNumber In currentGroup.Numbers
                        currentNumber.DecimalPlaces = _
                         decimalArray(Math.Utilities.GetDecimalCounter())
                    Next
                Next
            End If
        End If
    End Sub

    Public Overrides Sub SetRounding()
        Dim currentGroup As NumberGroup

        ' ModifiedValue is always recomputed from GeneratedValue. Calling this again after
        ' clearing Round therefore restores the unrounded value instead of compounding the
        ' rounding.
        For Each currentGroup In Me.NumberSet.Groups
            If Me.Addend1.Round = True Then
                currentGroup.Numbers(0).ModifiedValue = _
                 CDec(Math.Utilities.RoundToHighestValue( _
                 currentGroup.Numbers(0).GeneratedValue))
                currentGroup.Numbers(0).Rounded = True
            Else
                currentGroup.Numbers(0).ModifiedValue = _
                 CDec(currentGroup.Numbers(0).GeneratedValue)
                currentGroup.Numbers(0).Rounded = False
            End If
            If Me.Addend2.Round = True Then
                currentGroup.Numbers(1).ModifiedValue = _
                 CDec(Math.Utilities.RoundToHighestValue( _
                    currentGroup.Numbers(1).GeneratedValue))
                currentGroup.Numbers(1).Rounded = True
            Else
                currentGroup.Numbers(1).ModifiedValue = _
                 CDec(currentGroup.Numbers(1).GeneratedValue)
                currentGroup.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    Public Overrides Sub SetFormatting()
        Dim currentGroup As NumberGroup

        For Each currentGroup In Me.NumberSet.Groups
            ' The flags are set before SetDecimalFormatting, which runs last on each number.
            ' DecimalPadding is on in every branch.
            If Me.Currency = False Then
                currentGroup.Numbers(0).DecimalPadding = True
                currentGroup.Numbers(0).Currency = False
                currentGroup.Numbers(0).SetDecimalFormatting()
                currentGroup.Numbers(1).DecimalPadding = True
                currentGroup.Numbers(1).Currency = False
                currentGroup.Numbers(1).SetDecimalFormatting()
            Else
                currentGroup.Numbers(0).DecimalPadding = True
                currentGroup.Numbers(0).Currency = True
                currentGroup.Numbers(0).SetDecimalFormatting()
                ' In a vertical currency exercise, only the first addend is formatted as currency
                ' and the second stays plain. In horizontal layout, both addends get currency
                ' formatting.
                If Me.Orientation = OrientationEnumeration.Vertical Then
                    currentGroup.Numbers(1).DecimalPadding = True
                    currentGroup.Numbers(1).Currency = False
                    currentGroup.Numbers(1).SetDecimalFormatting()
                Else
                    currentGroup.Numbers(1).DecimalPadding = True
                    currentGroup.Numbers(1).Currency = True
                    currentGroup.Numbers(1).SetDecimalFormatting()
                End If
            End If
        Next
    End Sub

    Public Overrides Function WriteElement( _
     ByVal writer As XmlTextWriter) As XmlTextWriter
        Dim item As AdvancedAdditionExercise
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' Writes, in order: General, Addend1 and Addend2 settings, the base class content, then an
        ' Exercises element. The two closing calls end Exercises and then this element.
        writer.WriteStartElement(Me.ElementName, _
         "http://www.zallalor.com")
        writer = _
         XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", _
         "http://www.zallalor.com")
        ' Each entry in Items is converted to AdvancedAdditionExercise, so an item of any other
        ' type raises InvalidCastException here.
        For Each item In Me.Items
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions( _
     ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' Writes the same settings as WriteElement, wrapped in an Options element, without the
        ' exercises.
        writer.WriteStartElement("Options", _
         "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties( _
         writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Sub ReadElement( _
     ByVal iterator As XPathNodeIterator)
        Dim newitr1 As XPathNodeIterator
        Dim newitr2 As XPathNodeIterator
        Dim currentNumber As Number
        Dim currentNumberGroup As NumberGroup

        ' A Nothing iterator is ignored without error.
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, _
             "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
            MyBase.ReadElement(iterator)

            ' Read Exercise Items
            newitr1 = iterator.Current.SelectDescendants("Exercises", _
             "http://www.zallalor.com", True)
            newitr1.MoveNext()
            newitr1 = newitr1.Current.SelectChildren( _
             XPathNodeType.Element)
            If newitr1.Count > 0 Then
                While newitr1.MoveNext
                    currentNumberGroup = New NumberGroup()
                    newitr2 = newitr1.Current.SelectChildren( _
                     XPathNodeType.Element)
                    While newitr2.MoveNext
                        currentNumber = New Number()
                        ' Attributes are read by position: the first must hold the generated value
                        ' as Int64 and the second the decimal places. Text that does not parse
                        ' raises FormatException.
                        newitr2.Current.MoveToFirstAttribute()
                        currentNumber.GeneratedValue = Int64.Parse( _
                         newitr2.Current.Value, _
                         System.Globalization.CultureInfo.InvariantCulture)
                        newitr2.Current.MoveToNextAttribute()
                        currentNumber.DecimalPlaces = Integer.Parse( _
                         newitr2.Current.Value, _
                         System.Globalization.CultureInfo.InvariantCulture)
                        currentNumberGroup.Numbers.Add(currentNumber)
                        ' Moves the navigator back from the attribute to its element, so the next
                        ' MoveNext continues through the sibling number elements.
                        newitr2.Current.MoveToParent()
                    End While
                    Me.NumberSet.Groups.Add(currentNumberGroup)
                End While
            End If

        End If
    End Sub

    Public Overrides Sub ReadOptions( _
     ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", _
             "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns true only when the item is an exercise and its Edit call reports a change. In that
    ''' case, the answer bank entry at the exercise's index gets the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim exercise As AdvancedAdditionExercise
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                exercise = CType(item, AdvancedAdditionExercise)
                If exercise.Edit = True Then
                    Me.AnswerBank.ChangeAnswerBank( _
                     exercise.ExerciseIndex, _
                     exercise.NumberGroup.Solution.FormattedValue)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim addition As AdvancedAddition
        ' MemberwiseClone copies references, so NumberSet and both addend objects are replaced
        ' with their own clones. Without this, edits to the copy would alter the original. The
        ' result is then passed to the base Clone overload, and its return value is the clone.
        addition = CType(Me.MemberwiseClone(), _
            AdvancedAddition)
        addition.NumberSet = _
            CType(Me.NumberSet.Clone(), NumberSet)
        addition.Addend1 = CType(Me.Addend1.Clone(), _
            Addend1Properties)
        addition.Addend2 = CType(Me.Addend2.Clone(), _
            Addend2Properties)
        addition = CType(MyBase.Clone(addition), AdvancedAddition)

        Return addition
    End Function

#End Region
End Class
