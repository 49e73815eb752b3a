Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MySystem
Imports ZallaLor.MathResourceStudio.Properties


''' <summary>
''' Settings for one axis of a table: an inclusive value range and the order the values are
''' placed in. The defaults give 1 to 9 in random order.
''' </summary>
<Serializable()> _
Public Class TableDrillMultiplicationMultiplier

    Implements ICloneable


#Region "Private Variables"

    Private _rangeHigh As Integer
    Private _rangeLow As Integer
    Private _order As Enums.OrderEnumeration

#End Region


#Region "Constructor"

    Public Sub New()
        Me._rangeHigh = 9
        Me._rangeLow = 1
        Me._order = Enums.OrderEnumeration.Random
    End Sub

#End Region


#Region "Cloneable Interface"

    'Return a deep copy of the object implementing this method.
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As TableDrillMultiplicationMultiplier
        ' A memberwise copy is already a full copy, because every field is an Integer or an
        ' enum.
        copy = DirectCast(MemberwiseClone(), TableDrillMultiplicationMultiplier)
        Return copy
    End Function

#End Region


#Region "Public Properties"

    ''' <summary>
    ''' The setters accept any integer and do not compare low with high. The -99 to 99 limit is
    ''' applied only by the property grid validator.
    ''' </summary>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    <Browsable(True)> _
    Public Property RangeHigh() As Integer
        Set(ByVal value As Integer)
            Me._rangeHigh = value
        End Set
        Get
            Return Me._rangeHigh
        End Get
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)> _
    <Browsable(True)> _
    Public Property RangeLow() As Integer
        Set(ByVal value As Integer)
            Me._rangeLow = value
        End Set
        Get
            Return Me._rangeLow
        End Get
    End Property

    <PropertyValueDisplayedAs("Random", "Ascending", "Descending")> _
    <Browsable(True)> _
    Public Property Order() As Enums.OrderEnumeration
        Set(ByVal value As Enums.OrderEnumeration)
            Me._order = value
        End Set
        Get
            Return Me._order
        End Get
    End Property

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Adds a subcategory under categoryEnum holding Range High, Range Low and Order. All three
    ''' carry the ExerciseSetGenerate tag.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)

        'Validate arguments.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Local variables.
        Dim propEnumMain As PropertyEnumerator = Nothing
        Dim propEnumNew As PropertyEnumerator = Nothing
        Dim range As String

        'Create subcategory.
        propEnumMain = propGrid.AppendSubCategory(categoryEnum, Enums.PropertyIdEnumeration.General, subcategoryName)

        'Create range string.
        range = (-99).ToString("N0", CultureInfo.CurrentCulture) & " to " & (99).ToString("N0", CultureInfo.CurrentCulture)

        'Add range high property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Range High", Me, "RangeHigh", "")
        ' The range text is built from the same -99 and 99 as the validator attributes, so
        ' change both together.
        propEnumNew.Property.Comment = "Sets the high end of the value range. Valid values: " + range
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'Add range low property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Range Low", Me, "RangeLow", "")
        propEnumNew.Property.Comment = "Sets the low end of the value range. Valid values: " + range
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

        'Add order property.
        propEnumNew = propGrid.AppendProperty(propEnumMain, Enums.PropertyIdEnumeration.General, "Order", Me, "Order", "")
        propEnumNew.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnumNew.Property.Comment = "Sets the order of the generated numbers."
        propEnumNew.Property.Tag = Enums.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

End Class
''' <summary>
''' Subtraction table drill. Each exercise is a grid whose header row holds minuends, whose
''' header column holds subtrahends, and whose body holds the differences.
''' </summary>
Public Class TableDrillSubtraction
    Inherits TableActivity

#Region "Properties"

    Public Property Minuend() As TableDrillSubtractionMinuend
        Set(ByVal value As TableDrillSubtractionMinuend)
            Me._minuend = value
        End Set
        Get
            Return Me._minuend
        End Get
    End Property
    ''' <summary>
    ''' Created with the instance, so GetProperties, generation and XML writing find an object
    ''' unless the setter is given Nothing.
    ''' </summary>
    Private _minuend As New TableDrillSubtractionMinuend

    Public Property Subtrahend() As TableDrillSubtractionSubtrahend
        Set(ByVal value As TableDrillSubtractionSubtrahend)
            Me._subtrahend = value
        End Set
        Get
            Return Me._subtrahend
        End Get
    End Property
    Private _subtrahend As New TableDrillSubtractionSubtrahend

#End Region


#Region "GetProperties"

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        'Validate parameters.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        'Local variables.
        Dim catMain As PropertyEnumerator = Nothing

        'Add existing secondary-level properties from the base class, and save the result.
        catMain = GetSecondaryProperties(propGrid)

        'Get all exercise-set generation properties in a tertiary hierarchy below the secondary category,
        'in the order in which they should appear.
        Me.Minuend.GetProperties(propGrid, catMain, "Minuend (Column Values)")
        ' The call order sets the display order: Minuend appears above Subtrahend in the grid.
        Me.Subtrahend.GetProperties(propGrid, catMain, "Subtrahend (Row Values)")

        'Get the rest of the secondary- and tertiary-level properties from the base class.
        GetFinalProperties(propGrid)

    End Sub

#End Region


#Region "Constructor"

    Public Sub New()
        ' ElementName becomes the enclosing element name written by WriteElement.
        MyBase.ElementName = "TableDrillSubtraction"
        MyBase.Name = "Table Drill Subtraction"
        MyBase.NumberOfExercises = 2
        Me.Instructions.Text = My.Resources.InstructionsTable
    End Sub

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Discards every existing table, including any edits made in the editor, and builds
    ''' NumberOfExercises new ones.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        'Local variables.
        Dim valuesTable As ValuesTable

        'Clear values tables and add second dimension of everything—the number of problems per exercise.
        MyValuesTables.Clear()
        For count As Integer = 0 To (MyBase.NumberOfExercises - 1) Step 1
            valuesTable = New ValuesTable
            ' The extra row and column hold the headers. With 10 columns and 10 rows the table
            ' is 11 by 11, and cell 0 is the operator corner.
            valuesTable.Build(Enums.OperationsEnumeration.Subtraction, MyBase.Columns + 1, MyBase.Rows + 1)
            MyValuesTables.Add(valuesTable)
        Next count

        'Call worker function to generate new values.
        GenerateNewValues()

    End Sub
    ''' <summary>
    ''' Expects MyValuesTables to be built already; tables are only filled here, never created.
    ''' </summary>
    Private Sub GenerateNewValues()

        'Local variables.
        Dim rangeLow As Integer
        Dim rangeHigh As Integer
        Dim tempLow As Integer
        Dim tempHigh As Integer
        Dim random As Random

        'Prepare ranges.
        rangeLow = Me.Minuend.RangeLow
        rangeHigh = Me.Minuend.RangeHigh
        tempLow = Me.Subtrahend.RangeLow
        tempHigh = Me.Subtrahend.RangeHigh
        ' A reversed range collapses to the single high value. For example, Low 20 and High 15
        ' both become 15. The stored settings are not changed.
        If rangeLow > rangeHigh Then rangeLow = rangeHigh
        If tempLow > tempHigh Then tempLow = tempHigh

        'Create random object.
        random = New Random

        'Set values in each table.
        For Each table As ValuesTable In MyValuesTables
            ' One Random serves every table. Separate instances created in quick succession
            ' get the same time-based seed and would repeat the same numbers.
            table.SetColumnValues(rangeLow, rangeHigh, random, Me.Minuend.Order)
            ' The row range and the column range are set independently; nothing here compares
            ' them with each other.
            table.SetRowValues(tempLow, tempHigh, random, Me.Subtrahend.Order)
        Next table

    End Sub

    ''' <summary>
    ''' Builds one exercise per values table and gives it its position as ExerciseIndex. Each
    ''' exercise holds the table itself, not a copy.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        'Local variables.
        Dim exercise As TableDrillSubtractionExercise

        'Clear exercise collection.
        Me.Items.Clear()

        'Set up a cycle to loop through the values tables and create the associated exercises.
        For count As Integer = 0 To (MyValuesTables.Count - 1) Step 1

            'Create a new exercise, calculate its solution, and give it its index.
            exercise = New TableDrillSubtractionExercise(MyValuesTables(count))
            ' Writes the differences into the shared table in MyValuesTables.
            exercise.CalculateSolution()
            exercise.ExerciseIndex = count

            'Add the exercise to this exercise list.
            Me.Items.Add(exercise)

        Next count

    End Sub

    ''' <summary>
    ''' The property writes come straight after the start element and before the base class adds
    ''' child elements, since attributes must directly follow a start tag. The namespace string
    ''' must match the one ReadElement searches for.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Dim interWriter As XmlTextWriter

        'Validate parameters.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Local variables.
        Dim exercise As TableDrillSubtractionExercise

        'Create enclosing element.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'Add attributes.
        interWriter = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(interWriter, Me.Minuend, "Minuend")
        XmlUtilities.WriteProperties(interWriter, Me.Subtrahend, "Subtrahend")

        'Call the base class's version of this function to create the child elements and add its content.
        interWriter = MyBase.WriteElement(interWriter)

        'Create another enclosing element.
        interWriter.WriteStartElement("Exercises", "http://www.zallalor.com")

        'Create child elements.
        For Each exercise In Me.Items
            ' Each exercise writes its values table before its hints; ReadElement reads them
            ' back in that order.
            interWriter = exercise.WriteXml(interWriter)
        Next exercise

        'Close enclosing element.
        interWriter.WriteEndElement()

        'Close enclosing element.
        interWriter.WriteEndElement()

        Return interWriter

    End Function

    ''' <summary>
    ''' Writes the same property sets as WriteElement but no exercises. ReadOptions reads them
    ''' back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        'Validate arguments.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Create enclosing element.
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'Add attributes.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")

        'Call the base class's version of this function to create the child elements and add its content.
        writer = MyBase.WriteOptions(writer)

        'Close enclosing element.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Tables and hints are appended to the current collections; they are not cleared here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        'Local variables.
        Dim exerciseIterator As XPathNodeIterator
        Dim dataIterator As XPathNodeIterator
        Dim exercisesIterator As XPathNodeIterator
        Dim hints As Hints
        Dim valuesTable As ValuesTable
        Dim temp As XPathNodeIterator

        'Validate parameters.
        If iterator Is Nothing Then Exit Sub

        'Import attributes.
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")

        'Call the base class's version of this function to create the child elements and add its content.
        MyBase.ReadElement(iterator)

        'Descend to the exercises element.
        exerciseIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Positions on the first Exercises element, searching from the current node itself.
        exerciseIterator.MoveNext()

        'Descend to the individual exercise elements.
        temp = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

        'Read all exercise elements and display the associated exercises.
        If temp.Count > 0 Then
            Do While temp.MoveNext
                dataIterator = temp.Current.SelectChildren(XPathNodeType.Element)
                'First, read the values table data.
                dataIterator.MoveNext()
                exercisesIterator = dataIterator.Current.SelectChildren(XPathNodeType.Element)
                valuesTable = New ValuesTable
                valuesTable.ReadDataFromXml(exercisesIterator)
                ' The table and hints added in one pass share an index, which pairs them to
                ' the same exercise.
                Me.MyValuesTables.Add(valuesTable)
                'Next, read the hints data.
                dataIterator.MoveNext()
                exercisesIterator = dataIterator.Current.SelectChildren(XPathNodeType.Element)
                hints = New Hints
                hints.ReadDataFromXml(exercisesIterator)
                Me.MyHintsCollections.Add(hints)
            Loop
        End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        'Validate parameters.
        If iterator Is Nothing Then Exit Sub

        'Import attributes.
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")

        'Call the base class's version of this function to create the child elements and add its content.
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise and its editor was closed with OK and
    ''' applied.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        'Validate parameters.
        If item Is Nothing Then Return False
        If item.ItemType <> Enums.ItemTypeEnumeration.Exercise Then Return False

        'Local variables.
        Dim exercise As TableDrillSubtractionExercise

        'Display editor dialog based on the exercise that was clicked.
        exercise = DirectCast(item, TableDrillSubtractionExercise)
        If exercise.Edit() Then
            Return True
        End If
        Return False

    End Function

#End Region


#Region "Cloneable Interface"

    Public Overrides Function Clone() As Object

        Dim copy As TableDrillSubtraction
        copy = DirectCast(MemberwiseClone(), TableDrillSubtraction)

        'Take care of referenced objects. Clone if the object implements ICloneable, otherwise new & copy.
        copy.Minuend = DirectCast(Me.Minuend.Clone(), TableDrillSubtractionMinuend)
        copy.Subtrahend = DirectCast(Me.Subtrahend.Clone(), TableDrillSubtractionSubtrahend)

        ' Minuend and Subtrahend are replaced before this call, so the copy passed in no
        ' longer shares them with the original.
        copy = DirectCast(Clone(copy), TableDrillSubtraction)
        Return copy

    End Function

#End Region

End Class
