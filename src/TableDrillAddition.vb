' Defines the addition table drill activity, which keeps two option objects: Addend1 for the
' column values and Addend2 for the row values. GenerateNewData builds one ValuesTable per
' exercise and fills its header column and row within the addend ranges. CreateExercises then
' wraps each table in a TableDrillAdditionExercise and computes its sums, so GenerateNewData must
' run first. Options and exercises go out to XML through WriteElement and WriteOptions and come
' back through ReadElement and ReadOptions, which use the same group names. ReadElement adds the
' tables and hint sets it reads to MyValuesTables and MyHintsCollections without clearing either.
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.MySystem
Imports ZallaLor.MathResourceStudio.Properties

<Serializable()> _
Public Class TableDrillAddition
    Inherits TableActivity

#Region "Class Properties"

    'ADDEND 1 ***************************************************************************************
    Private _addend1 As New TableDrillAdditionAddend1

    'ADDEND 1
    Public Property Addend1() As TableDrillAdditionAddend1
        Get
            Return _addend1
        End Get
        Set(ByVal value As TableDrillAdditionAddend1)
            _addend1 = value
        End Set
    End Property

    'ADDEND 2 ***************************************************************************************
    Private _addend2 As New TableDrillAdditionAddend2

    'ADDEND 2
    Public Property Addend2() As TableDrillAdditionAddend2
        Get
            Return _addend2
        End Get
        Set(ByVal value As TableDrillAdditionAddend2)
            _addend2 = value
        End Set
    End Property

#End Region

    ' GETPROPERTIES *********************************************************************************
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        ' Each addend subcategory is appended beneath the enumerator returned by
        ' GetSecondaryProperties, so that call must come before the addend calls; the answer
        ' properties are appended last.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Create additional property strings for spinner props
        Dim secondaryEnum As PropertyEnumerator = Nothing

        ' Get general and heading properties
        secondaryEnum = GetSecondaryProperties(propGrid)

        ' Get range properties
        Addend1.GetProperties(propGrid, secondaryEnum, "Addend 1 (Column Values)")
        ' Both addends share the parent category and are appended in this order, Addend 1 first.
        Addend2.GetProperties(propGrid, secondaryEnum, "Addend 2 (Row Values)")

        ' Get answer properties
        GetFinalProperties(propGrid)
    End Sub

#Region "Overrides / Overloads"

#Region "Public Overridable Sub New()"
    Public Sub New()
        ' ElementName is also the name of the root element that WriteElement opens.
        Me.ElementName = "TableDrillAddition"
        Me.Name = "Table Drill Addition"
        ' By default each generate pass builds two tables and therefore two exercises.
        Me.NumberOfExercises = 2
        Me.Instructions.Text = My.Resources.InstructionsTable
        Me.OkToPrintForEvaluation = True
    End Sub
#End Region
#Region "Public Overrides Sub GenerateNewData()"
    ''' <summary>
    ''' Discards the existing tables and builds NumberOfExercises new ones; when NumberOfExercises
    ''' is 0 or less, the loop does not run and the collection stays empty.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim newTable As ValuesTable

        'Clear items...just in case...
        Me.MyValuesTables.Clear()

        'Go through the number of exercises
        For i As Integer = 0 To Me.NumberOfExercises - 1
            'Call to base class
            newTable = New ValuesTable

            ' The extra column and row hold the addends that GenerateNewValues sets. For example,
            ' Columns 5 and Rows 3 are passed as 6 and 4.
            newTable.Build(OperationsEnumeration.Addition, Me.Columns + 1, Me.Rows + 1)

            'Add to the values tables collection
            Me.MyValuesTables.Add(newTable)
        Next

        ' Values are filled only after every table exists, so one pass and one Random instance
        ' cover them all.
        GenerateNewValues()
    End Sub
#End Region
#Region "Private Sub GenerateNewValues()"
    ''' <summary>
    ''' Fills each table's header column values from Addend1 and its row values from Addend2, using
    ''' each addend's range and order.
    ''' </summary>
    Private Sub GenerateNewValues()
        Dim addend1Low As Integer
        Dim addend1High As Integer
        Dim addend2Low As Integer
        Dim addend2High As Integer
        Dim rand As Random

        'Grab the ranges
        addend1Low = Me.Addend1.RangeLow
        addend1High = Me.Addend1.RangeHigh
        addend2Low = Me.Addend2.RangeLow
        addend2High = Me.Addend2.RangeHigh

        'Keep the low end from exceeding the high end
        If addend1Low > addend1High Then
            ' A low end above the high end is not swapped but raised to it. For example, low 12
            ' and high 9 become 9 to 9, so every generated value is 9.
            addend1Low = addend1High
        End If

        If addend2Low > addend2High Then
            addend2Low = addend2High
        End If

        ' A single time-seeded Random serves every table and both axes; separate instances created
        ' in quick succession could share a seed and produce identical tables.
        rand = New Random

        'Go through all values tables and add values
        For Each table As ValuesTable In Me.MyValuesTables
            ' Columns take Addend1 and rows take Addend2, which matches the "Column Values" and
            ' "Row Values" captions in GetProperties.
            table.SetColumnValues(addend1Low, addend1High, rand, Me.Addend1.Order)
            table.SetRowValues(addend2Low, addend2High, rand, Me.Addend2.Order)
        Next
    End Sub
#End Region

#Region "Public Overrides Sub CreateExercises()"
    ''' <summary>
    ''' Rebuilds Items from MyValuesTables, one exercise per table, so tables must already exist
    ''' through GenerateNewData or ReadElement.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Dim drillExercise As TableDrillAdditionExercise

        'Clear the collection of items
        Me.Items.Clear()

        For i As Integer = 0 To Me.MyValuesTables.Count - 1
            ' The exercise receives this table itself, and CalculateSolution computes the sums on
            ' it through AddValues.
            drillExercise = New TableDrillAdditionExercise(Me.MyValuesTables(i))
            drillExercise.CalculateSolution()
            ' ExerciseIndex equals the table's position in MyValuesTables.
            drillExercise.ExerciseIndex = i

            Me.Items.Add(drillExercise)
        Next
    End Sub
#End Region

#Region "Xml Input/Output Sub Routines"

#Region "Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter)"
    'WRITEXML
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The root element takes the activity's ElementName in the application namespace and stays
        ' open until the final WriteEndElement.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'WRITE THE EXERCISE OPTIONS
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' The group names written here ("General", "Addend1", "Addend2") are the ones ReadElement
        ' and ReadOptions look up.
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")

        'Call to base class
        writer = MyBase.WriteElement(writer)

        'WRITE EACH EXERCISE ITEM XML
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        ' The typed loop variable converts every item; an item of any other type in Items raises
        ' InvalidCastException.
        For Each exerciseItem As TableDrillAdditionExercise In Me.Items
            writer = exerciseItem.WriteXml(writer)
        Next

        ' The first close ends Exercises and the second ends the root element opened at the top,
        ' so the two must stay in this order.
        writer.WriteEndElement() 'Exercises

        writer.WriteEndElement() 'ExerciseSet element

        Return writer
    End Function
#End Region

#Region "Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter)"
    'WRITEXMLOPTIONS
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Writes the same three property groups as WriteElement, wrapped in an Options element,
        ' without any exercises.
        Try
            ' This ArgumentNullException is not an InvalidOperationException, so the Catch below
            ' does not take it and it reaches the caller.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            writer.WriteStartElement("Options", "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
            XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")

            ' Call to base class
            writer = MyBase.WriteOptions(writer)

            writer.WriteEndElement()

            Return writer
        Catch ex As InvalidOperationException
            ' A writer in the wrong state raises InvalidOperationException; it is handled here and
            ' the writer is returned as it is.
            Exceptions.Handle(ex)
            Return writer
        End Try
    End Function
#End Region

#Region "Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)"
    'READXML
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' Reads the option groups first, then the base data, then each exercise under Exercises.
        Dim childIterator As XPathNodeIterator
        Dim hintSet As Hints

        'Make sure we have something
        If iterator Is Nothing Then
            Exit Sub
        End If

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")

        'Call to base class
        MyBase.ReadElement(iterator)

        'Read the exercises
        Dim XPathIter As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Only the first Exercises descendant is used.
        XPathIter.MoveNext()

        Dim iter As XPathNodeIterator = XPathIter.Current.SelectChildren(XPathNodeType.Element)

        ' When Exercises has no child elements, no tables or hint sets are added.
        If iter.Count > 0 Then
            'Go through the child nodes (Exercises)
            While iter.MoveNext()
                ' Grab the answers element
                childIterator = iter.Current.SelectChildren(XPathNodeType.Element)
                ' The first child element of an exercise is the answer key, which
                ' TableDrillAdditionExercise.WriteXml writes before the hints.
                childIterator.MoveNext()

                ' Cycle through answer children
                Dim answers As XPathNodeIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
                Dim answerTable As New ValuesTable

                ' The table is rebuilt from the answer elements and appended to MyValuesTables in
                ' document order.
                answerTable.ReadDataFromXml(answers)
                Me.MyValuesTables.Add(answerTable)

                'Go on to the problems and hints
                childIterator.MoveNext()

                'Grab the problems element
                Dim problems As XPathNodeIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)

                'Load the hints
                hintSet = New Hints
                ' The second child element holds the problems and hints, read into their own Hints
                ' set.
                hintSet.ReadDataFromXml(problems)
                Me.MyHintsCollections.Add(hintSet)
            End While
        End If
    End Sub
#End Region

#Region "Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)"
    'READXMLOPTIONS
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        ' Reads the same group names that WriteOptions writes and then hands off to the base.
        If iterator Is Nothing Then Exit Sub

        'READ OPTIONS
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")

        'Read base class data
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

#End Region

#Region "Public Overrides Function EditItem(ByVal item As Item) As Boolean"
    'EDITITEM
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        ' Returns True only when an exercise item's editor reports success; a Nothing item, a
        ' non-exercise item or a cancelled edit falls through to the Boolean default of False.
        Dim drillExercise As TableDrillAdditionExercise

        If Not item Is Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            ' An exercise-type item that is not a TableDrillAdditionExercise makes this CType
            ' throw InvalidCastException.
            drillExercise = CType(item, TableDrillAdditionExercise)

            If drillExercise.Edit() Then
                Return True
            End If
        End If
    End Function
#End Region

#Region "Public Overrides Function Clone() As Object"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy pointing at this activity's addend objects, so the next
        ' two lines give it its own copies; range edits on the copy then leave this activity
        ' unchanged.
        Dim tblAdd As TableDrillAddition = CType(MemberwiseClone(), TableDrillAddition)

        tblAdd.Addend1 = CType(Addend1.Clone, TableDrillAdditionAddend1)
        tblAdd.Addend2 = CType(Addend2.Clone, TableDrillAdditionAddend2)

        ' The copy, with its separate addends, is passed to the Clone overload that takes an
        ' object, and its result is returned.
        tblAdd = CType(Clone(tblAdd), TableDrillAddition)

        Return tblAdd

    End Function
#End Region

#End Region

End Class
