' Defines a multiplication table-drill activity: the multiplicand range supplies the column
' operands and the multiplier range supplies the row operands of each generated table.
' GenerateNewData builds NumberOfExercises tables and fills their operands, and CreateExercises
' then wraps each table in a TableDrillMultiplicationExercise and computes its products, so
' generation must run first. The two range objects are also pushed into the property grid, written
' to and read from XML beside the base activity's settings, and deep-copied on Clone. Saved
' exercises are read back into MyValuesTables and MyHintsCollections in file order.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.Properties
Imports VisualHint.SmartPropertyGrid

Public Class TableDrillMultiplication
    Inherits TableActivity

    ''' <summary>
    ''' Each activity owns its own range objects, and Clone replaces them with copies so a cloned
    ''' activity does not share them.
    ''' </summary>
    Private _multiplicand As New TableDrillMultiplicationMultiplicand
    Private _multiplier As New TableDrillMultiplicationMultiplier

#Region " Properties "

    Public Property Multiplicand() As TableDrillMultiplicationMultiplicand
        Get
            Return _multiplicand
        End Get
        Set(ByVal value As TableDrillMultiplicationMultiplicand)
            _multiplicand = value
        End Set
    End Property

    Public Property Multiplier() As TableDrillMultiplicationMultiplier
        Get
            Return _multiplier
        End Get
        Set(ByVal value As TableDrillMultiplicationMultiplier)
            _multiplier = value
        End Set
    End Property


#End Region

#Region " Properties "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Local variables
        Dim categoryEnum As PropertyEnumerator = Nothing

        ' The base class supplies the category the two subcategories go under; GetFinalProperties
        ' runs last so its entries come after them.
        categoryEnum = GetSecondaryProperties(propGrid)

        ' The subcategory labels tie the multiplicand to columns and the multiplier to rows,
        ' matching how GenerateNewValues uses them.
        Multiplicand.GetProperties(propGrid, categoryEnum, "Multiplicand (Column Values)")

        Multiplier.GetProperties(propGrid, categoryEnum, "Multiplier (Row Values)")

        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        ElementName = "TableDrillMultiplication"

        Name = "Table-Drill Multiplication"

        ' A new activity starts with two tables.
        NumberOfExercises = 2

        'Set default instructions text
        Instructions.Text = My.Resources.InstructionsTable

        OkToPrintForEvaluation = True

    End Sub

#End Region

#Region " Main "

    Public Overrides Sub GenerateNewData()
        MyValuesTables.Clear()

        Dim i As Integer
        For i = 0 To NumberOfExercises - 1
            Dim myValuesTable As New ValuesTable
            ' Each table is one larger than Columns by Rows in both directions, because the first
            ' row and first column hold the operands as the editor lays them out; for 10 by 10
            ' answers the table is 11 by 11.
            myValuesTable.Build(Enums.OperationsEnumeration.Multiplication, Me.Columns + 1, Rows + 1)
            MyValuesTables.Add(myValuesTable)
        Next

        GenerateNewValues()
    End Sub

    Private Sub GenerateNewValues()
        Dim intLowColumn As Integer = Multiplicand.RangeLow
        Dim intLowRow As Integer = Multiplier.RangeLow
        Dim intHighColumn As Integer = Multiplicand.RangeHigh
        Dim intHighRow As Integer = Multiplier.RangeHigh

        ' A low end above the high end is pulled down to it rather than raising an error; for
        ' example low 12 and high 9 becomes 9 to 9, so every operand in that direction is 9.
        If intLowColumn > intHighColumn Then
            intLowColumn = intHighColumn
        End If

        If intLowRow > intHighRow Then
            intLowRow = intHighRow
        End If

        'Create a new instance of System.Random because it contains the clock
        Dim myRandom As New Random

        ' All tables draw from the single Random created above, because Random objects created in
        ' quick succession can get the same clock-based seed and would give identical tables.
        For Each itemValuesTable As ValuesTable In MyValuesTables
            itemValuesTable.SetColumnValues(intLowColumn, intHighColumn, myRandom, Me.Multiplicand.Order)
            itemValuesTable.SetRowValues(intLowRow, intHighRow, myRandom, Me.Multiplier.Order)
        Next

    End Sub

    Public Overrides Sub CreateExercises()
        ' Earlier exercises are discarded, and each exercise's ExerciseIndex equals its table's
        ' position in MyValuesTables.
        Items.Clear()

        'Create new drill problem from every table values table
        Dim i As Integer
        For i = 0 To MyValuesTables.Count - 1
            Dim myTableDrillMultiplicationExercise As New TableDrillMultiplicationExercise(MyValuesTables(i))
            myTableDrillMultiplicationExercise.CalculateSolution()
            myTableDrillMultiplicationExercise.ExerciseIndex = i
            Items.Add(myTableDrillMultiplicationExercise)
        Next

    End Sub

#End Region

#Region " XML Read-Write "

    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Add activity bookmark.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write class properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' The Multiplicand and Multiplier section names must match those read back in ReadElement
        ' and ReadOptions.
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")

        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        writer = MyBase.WriteElement(writer)

        'Add exercise set (option) bookmark.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' Each exercise writes one Exercise element holding its values table and then its hints,
        ' the layout ReadElement expects.
        Dim myExercise As TableDrillMultiplicationExercise
        For Each myExercise In Items
            writer = myExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'Close activity bookmark.
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the same settings as WriteElement but no exercises, so an Options block restores the
    ''' setup without any generated tables.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Add activity bookmark.
        writer.WriteStartElement("Options", "http://www.zallalor.com")

        'Write class properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")

        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        writer = MyBase.WriteOptions(writer)

        'Close activity bookmark.
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Read class properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand")

            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier")

            'Read base class properties.
            MyBase.ReadElement(iterator)

            'Create a new iterator to sort out local exercisegroup nodes.
            Dim exercisenodes As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

            'Loop thru local exercisegroup nodes.
            exercisenodes.MoveNext()

            'Select the children of the children of the node.
            Dim exerciseNodes2 As XPathNodeIterator = exercisenodes.Current.SelectChildren(XPathNodeType.Element)

            ' Each child of the first Exercises element is one saved exercise; its first child
            ' element holds the values table and its second holds the hints, the order written by
            ' TableDrillMultiplicationExercise.WriteXml.
            If exerciseNodes2.Count > 0 Then
                Do While exerciseNodes2.MoveNext

                    'Select the children of the children of the node.
                    Dim exerciseEntries As XPathNodeIterator = exerciseNodes2.Current.SelectChildren(XPathNodeType.Element)

                    exerciseEntries.MoveNext()

                    'Select the children of the children of the node.
                    Dim exerciseTypeEntries As XPathNodeIterator = exerciseEntries.Current.SelectChildren(XPathNodeType.Element)

                    'Read ValuesTable
                    Dim myValuesTable As New ValuesTable
                    myValuesTable.ReadDataFromXml(exerciseTypeEntries)
                    ' Tables and hints are both appended, so MyValuesTables and MyHintsCollections
                    ' stay in step by position.
                    MyValuesTables.Add(myValuesTable)

                    ' Moves to the exercise's second child, the hints element.
                    exerciseEntries.MoveNext()

                    'Read Hints Collection
                    Dim myTableDrillMultiplicationHints As MySystem.Hints
                    exerciseTypeEntries = exerciseEntries.Current.SelectChildren(XPathNodeType.Element)
                    myTableDrillMultiplicationHints = New MySystem.Hints
                    myTableDrillMultiplicationHints.ReadDataFromXml(exerciseTypeEntries)
                    Me.MyHintsCollections.Add(myTableDrillMultiplicationHints)

                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Read class properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand")

            XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier")

            'Read base class properties.
            MyBase.ReadOptions(iterator)
        End If
    End Sub

#End Region

#Region " Edit "

    ''' <summary>
    ''' Only Exercise items are edited; for any other item, a null item or an edit that fails, the
    ''' function ends without Return and yields the Boolean default False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = Enums.ItemTypeEnumeration.Exercise Then
                Dim myExercise As TableDrillMultiplicationExercise = CType(item, TableDrillMultiplicationExercise)
                If myExercise.Edit() Then
                    Return True
                End If
            End If
        End If
    End Function

#End Region

#Region " ICloneable "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing the range objects, so they are replaced with
        ' their own clones before the base Clone overload is applied to the copy.
        Dim myClone As TableDrillMultiplication = CType(MyBase.MemberwiseClone(), TableDrillMultiplication)

        myClone.Multiplicand = CType(Multiplicand.Clone(), TableDrillMultiplicationMultiplicand)

        myClone.Multiplier = CType(Multiplier.Clone(), TableDrillMultiplicationMultiplier)

        myClone = CType(Clone(myClone), TableDrillMultiplication)

        Return myClone
    End Function

#End Region

End Class
