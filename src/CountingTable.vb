' Generates and saves worksheet activities where each exercise is a table filled with a counting
' sequence. A start value and a step are drawn at random from user-set ranges, and the table's
' cells receive successive values. The four range properties are shown in a property grid through
' GetProperties, and are written and read as XML alongside the base activity's settings.
' GenerateNewData fills MyValuesTables with one table per exercise, avoiding repeats where it can.
' CreateExercises must run afterwards to wrap each table in a CountingTableExercise inside Items.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MySystem

Public Class CountingTable
    Inherits TableActivity

    ''' <summary>
    ''' Both ranges default to 1 through 9, so a new activity counts by 1 to 9, starting from 1 to
    ''' 9.
    ''' </summary>
    Private _startAtLow As Integer = 1
    Private _startAtHigh As Integer = 9
    Private _countByHigh As Integer = 9
    Private _countByLow As Integer = 1

    ''' <summary>
    ''' The -1000 to 1000 bounds in this validator attribute are repeated as display text in
    ''' GetProperties, so change both together.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)> _
    Public Property StartAtLow() As Integer
        Get
            Return _startAtLow
        End Get
        Set(ByVal value As Integer)
            _startAtLow = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)> _
    Public Property StartAtHigh() As Integer
        Get
            Return _startAtHigh
        End Get
        Set(ByVal value As Integer)
            _startAtHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)> _
    Public Property CountByHigh() As Integer
        Get
            Return _countByHigh
        End Get
        Set(ByVal value As Integer)
            _countByHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -1000, 1000), Browsable(True)> _
    Public Property CountByLow() As Integer
        Get
            Return _countByLow
        End Get
        Set(ByVal value As Integer)
            _countByLow = value
        End Set
    End Property

    ''' <summary>
    ''' Adds "Start At" and "Count By" sub-categories under the category returned by the base class,
    ''' then lets the base class append its closing properties. Each grid entry is bound by a
    ''' property-name string, so renaming a range property without updating the matching string
    ''' breaks that entry.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim myCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim mySubCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim myProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        myCategory = MyBase.GetSecondaryProperties(propGrid)

        mySubCategory = propGrid.AppendSubCategory(myCategory, PropertyIdEnumeration.General, "Start At")

        ' Uses the current culture's group separator, so under en-US this reads "-1,000 to 1,000".
        Dim rangeOfStartAt As String = CInt(-1000).ToString("N0", CultureInfo.CurrentCulture) & " to " & CInt(1000).ToString("N0", CultureInfo.CurrentCulture)

        'Set the Start At High
        myProperty = propGrid.AppendProperty(mySubCategory, PropertyIdEnumeration.General, "Range High", Me, "StartAtHigh", "")
        myProperty.Property.Comment = "Sets the high end of the start-at value range. Valid values: " & rangeOfStartAt
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Set the Start At Low
        myProperty = propGrid.AppendProperty(mySubCategory, PropertyIdEnumeration.General, "Range Low", Me, "StartAtLow", "")
        myProperty.Property.Comment = "Sets the low end of the start-at value range. Valid values: " & rangeOfStartAt
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Sub-category Count By
        mySubCategory = propGrid.AppendSubCategory(myCategory, PropertyIdEnumeration.General, "Count By")

        'Set the Count By High
        Dim rangeOfCountBy As String = CInt(-1000).ToString("N0", CultureInfo.CurrentCulture) & " to " & CInt(1000).ToString("N0", CultureInfo.CurrentCulture)
        myProperty = propGrid.AppendProperty(mySubCategory, PropertyIdEnumeration.General, "Range High", Me, "CountByHigh", "")
        myProperty.Property.Comment = "Sets the high end of the count-by value range. Valid values: " & rangeOfCountBy
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Set the Count By Low
        myProperty = propGrid.AppendProperty(mySubCategory, PropertyIdEnumeration.General, "Range Low", Me, "CountByLow", "")
        myProperty.Property.Comment = "Sets the low end of the count-by value range. Valid values: " & rangeOfCountBy
        myProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        MyBase.GetFinalProperties(propGrid)
    End Sub


    ''' <summary>
    ''' New activities start with two exercises and the table instructions from resources.
    ''' </summary>
    Sub New()
        ElementName = "CountingTable"
        Name = "Counting Table"
        NumberOfExercises = 2
        Instructions.Text = My.Resources.InstructionsTable
        OkToPrintForEvaluation = True
    End Sub

    ''' <summary>
    ''' Regenerates every table from scratch, clearing earlier tables and resetting DuplicateCount
    ''' first. For each exercise it makes up to 1001 draws to find a start and step pair not already
    ''' used. If all draws collide, the last duplicate is kept and counted, which turns
    ''' ShowDuplicates on at the end.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'Get the property values
        Dim lowCountBy As Integer = CountByLow
        Dim highCountBy As Integer = CountByHigh
        Dim lowStartAt As Integer = StartAtLow
        Dim highStartAt As Integer = StartAtHigh
        Dim instructionText As String = String.Empty

        'Check low and high values
        lowCountBy = Utilities.CheckMinValue(lowCountBy, highCountBy)
        ' Each low bound goes through Utilities.CheckMinValue together with its high bound before
        ' use, because Random.Next throws when its lower bound exceeds its upper bound.
        lowStartAt = Utilities.CheckMinValue(lowStartAt, highStartAt)

        'Clear out the table storage
        MyValuesTables.Clear()

        'Reset to zero
        DuplicateCount = 0

        'Create a random object to generate random numbers
        Dim rand As New Random

        Dim cbTemp As Integer
        Dim sfTemp As Integer
        ' Holds the last value in the table. cellCount * step + start - step equals start +
        ' (cellCount - 1) * step; for example, 3 columns by 4 rows counting by 5 from 2 gives
        ' 12*5+2-5 = 57, the twelfth term.
        Dim cfTemp As Integer
        Dim cellCount As Integer
        Dim e As Integer
        Dim tempValuesTable As ValuesTable

        Dim dupCount As Integer
        For e = 0 To NumberOfExercises - 1

            dupCount = 0

            ' dupCount counts attempts. The loop ends with Exit Do on a unique table, or after the
            ' pass where dupCount is 1000 (the 1001st attempt).
            Do
                tempValuesTable = New ValuesTable

                'Get the operation parameters for this table
                cbTemp = rand.Next(lowCountBy, highCountBy + 1)
                ' The upper bound of Random.Next is exclusive, hence the + 1: a range of 1 to 9
                ' calls Next(1, 10), which returns 1 through 9.
                sfTemp = rand.Next(lowStartAt, highStartAt + 1)

                'Build a table of values
                tempValuesTable.Build(Enums.OperationsEnumeration.Addition, Columns, Rows)

                'Get the size of the table
                cellCount = Columns * Rows

                'Compute the ending count of the table
                cfTemp = cellCount * cbTemp + sfTemp - cbTemp

                'Create the instructions
                instructionText = "Count by " & cbTemp & " from " & sfTemp & " to " & cfTemp

                'Fill the table with counting values
                tempValuesTable.SetCountingValues(sfTemp, cbTemp, instructionText)

                'Check for duplicates
                If Not IsDuplicate(tempValuesTable) Then
                    MyValuesTables.Add(tempValuesTable)
                    Exit Do
                Else
                    ' On the final attempt the duplicate is accepted so the exercise still gets a
                    ' table; dupCount then becomes 1001, and the loop ends.
                    If dupCount = 1000 Then
                        MyValuesTables.Add(tempValuesTable)
                        DuplicateCount += 1
                    End If
                End If

                dupCount += 1
            Loop Until (dupCount > 1000)
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Two tables count as duplicates when their start and step both match, whatever their
    ''' instructions. Only tables already in MyValuesTables are compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal table As ValuesTable) As Boolean
        Dim e As Integer
        'Loop through the tables
        For e = 0 To (MyValuesTables.Count - 1)
            If MyValuesTables(e).CountFrom = table.CountFrom And MyValuesTables(e).CountBy = table.CountBy Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from MyValuesTables, one exercise per table in the same order, with
    ''' ExerciseIndex set to the table's position.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim e As Integer
        Dim mce As CountingTableExercise
        Items.Clear()
        For e = 0 To (MyValuesTables.Count - 1)
            mce = New CountingTableExercise(MyValuesTables.Item(e))
            mce.ExerciseIndex = e
            Items.Add(mce)
        Next
    End Sub

    ''' <summary>
    ''' Writes this class's General properties, then the base class content, then an Exercises
    ''' element holding each exercise's XML. ReadElement reads back in this same order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        Dim ie As CountingTableExercise
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'Properties
        writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

        'Base class properties
        writer = MyBase.WriteElement(writer)

        'Exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each ie In Items
            writer = ie.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes settings only, with no exercise data: this class's properties, followed by the base
    ''' options, inside one Options element.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        Else

            writer.WriteStartElement("Options", "http://www.zallalor.com")

            'Write the properties
            writer = ZallaLor.MathResourceStudio.Properties.XmlUtilities.WriteProperties(writer, Me, "General")

            'Base class properties
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement()
            Return writer
        End If
    End Function

    ''' <summary>
    ''' After properties and base data, walks the first Exercises descendant. Each child is expected
    ''' to hold two element children: first the values table data, then the hints, matching
    ''' CountingTableExercise.WriteXml. Tables and hints are appended at matching positions, and a
    ''' Nothing iterator changes nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then

            'Properties
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            'Read the base class
            MyBase.ReadElement(iterator)

            Dim exerciseHints As Hints
            Dim iDescendants As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            iDescendants.MoveNext()

            Dim siChildren As XPathNodeIterator = iDescendants.Current.SelectChildren(XPathNodeType.Element)
            If siChildren.Count > 0 Then
                Dim iChildren As XPathNodeIterator
                Dim riChildren As XPathNodeIterator
                Dim table As ValuesTable

                While siChildren.MoveNext
                    iChildren = siChildren.Current.SelectChildren(XPathNodeType.Element)

                    'Read the table, add it to the list, and move on
                    iChildren.MoveNext()
                    riChildren = iChildren.Current.SelectChildren(XPathNodeType.Element)
                    table = New ValuesTable
                    table.ReadDataFromXml(riChildren)
                    MyValuesTables.Add(table)

                    'Read the hints, add them to the hints collection, and move on
                    iChildren.MoveNext()
                    riChildren = iChildren.Current.SelectChildren(XPathNodeType.Element)
                    exerciseHints = New Hints
                    exerciseHints.ReadDataFromXml(riChildren)
                    MyHintsCollections.Add(exerciseHints)
                End While
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then

            'Properties
            ZallaLor.MathResourceStudio.Properties.XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            MyBase.ReadOptions(iterator)

        End If
    End Sub

    ''' <summary>
    ''' Opens the edit dialog only for exercise items and returns True when the dialog applied
    ''' changes; otherwise it ends with the default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio.Items.Item) As Boolean
        If Not item Is Nothing AndAlso item.ItemType = ZallaLor.MathResourceStudio.Enums.ItemTypeEnumeration.Exercise Then
            Dim ex As CountingTableExercise = DirectCast(item, CountingTableExercise)
            If ex.Edit Then Return True
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim clonedActivity As CountingTable = DirectCast(MemberwiseClone(), CountingTable)

        'Clone the collections
        clonedActivity = DirectCast(Clone(clonedActivity), CountingTable)

        Return clonedActivity
    End Function
End Class
