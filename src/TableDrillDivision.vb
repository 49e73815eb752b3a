' Holds the settings for a division table drill and turns them into exercises. GenerateNewData
' builds one ValuesTable per exercise and fills its header values from the Dividend and Divisor
' ranges. CreateExercises then wraps each table in a TableDrillDivisionExercise and computes its
' answers. Dividend and Divisor feed the property grid, the options XML and the saved document, so
' the General, Dividend and Divisor categories are written and read in matching order. Clone gives
' the copy its own Dividend and Divisor.
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio.Enums
Imports ZallaLor.MathResourceStudio.Items
Imports ZallaLor.MathResourceStudio.Properties
Imports ZallaLor.MathResourceStudio.Math
Imports ZallaLor.MathResourceStudio.MySystem
Imports VisualHint.SmartPropertyGrid

''' <summary>Contains the information about the Table Drill Division activity selected by the user</summary>
Public Class TableDrillDivision
    Inherits TableActivity

    ''' <summary>
    ''' Dividend supplies the column values and Divisor the row values, as the sub-category labels
    ''' in GetProperties state.
    ''' </summary>
    Private _dividend As New TableDrillDivisionDividend
    Private _divisor As New TableDrillDivisionDivisor

    Public Property Dividend() As TableDrillDivisionDividend
      Get
        Return _dividend
      End Get
      Set(ByVal Value As TableDrillDivisionDividend)
        _dividend = Value
      End Set
    End Property

    Public Property Divisor() As TableDrillDivisionDivisor
      Get
        Return _divisor
      End Get
      Set(ByVal Value As TableDrillDivisionDivisor)
        _divisor = Value
      End Set
    End Property

    ''' <summary>This method returns to the calling method this class' properties </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

      If (propGrid Is Nothing) Then
        Throw New ArgumentNullException("propGrid")
      End If

      Dim subEnum As PropertyEnumerator = Nothing
      ' The dividend and divisor sub-categories go under the enumerator returned for the secondary
      ' properties, so they appear before the final properties.
      subEnum = GetSecondaryProperties(propGrid)
      Dividend.GetProperties(propGrid, subEnum, "Dividend (Column Values)")
      Divisor.GetProperties(propGrid, subEnum, "Divisor (Row Values)")
      GetFinalProperties(propGrid)

    End Sub

    Public Sub New()
      MyBase.New()
      ElementName = "TableDrillDivision"
      Name = "Table Drill Division"
      NumberOfExercises = 2 'Default for this activity
      Instructions.Text = My.Resources.InstructionsTable
    End Sub

    Public Overrides Sub GenerateNewData()
      MyValuesTables.Clear()
      ' Each exercise gets one table with one extra column and row beyond Columns and Rows for the
      ' header values, so Columns 5 and Rows 4 give a 6 by 5 table.
      For x As Integer = 0 To NumberOfExercises - 1
        Dim valuesTable As New ValuesTable
        valuesTable.Build(OperationsEnumeration.Division, Columns + 1, Rows + 1)
        MyValuesTables.Add(valuesTable)
      Next
      ' Values are filled only after every table exists, since GenerateNewValues walks
      ' MyValuesTables.
      GenerateNewValues()
    End Sub

    Private Sub GenerateNewValues()
      Dim columnHigh As Integer = Dividend.RangeHigh
      Dim columnLow As Integer = Dividend.RangeLow
      Dim rowHigh As Integer = Divisor.RangeHigh
      Dim rowLow As Integer = Divisor.RangeLow

      ' A low bound above the high one is pulled down to it, so RangeLow 50 with RangeHigh 30
      ' passes 30 as both bounds.
      If (columnLow > columnHigh) Then
        columnLow = columnHigh
      End If

      If (rowLow > rowHigh) Then
        rowLow = rowHigh
      End If

      ' One generator serves every table, so all tables draw successive values from a single
      ' sequence.
      Dim numberGenerator As New Random()
      For Each valuesTable As ValuesTable In MyValuesTables
        valuesTable.SetColumnValues(columnLow, columnHigh, numberGenerator, Dividend.Order)
        valuesTable.SetRowValues(rowLow, rowHigh, numberGenerator, Divisor.Order)
      Next
    End Sub

    Public Overrides Sub CreateExercises()
      Items.Clear()
      ' Exercise n is built over table n and keeps n as its index, so Items follows the order of
      ' MyValuesTables, and each solution is calculated as its exercise is created.
      For n As Integer = 0 To MyValuesTables.Count - 1
        Dim tableDrillExercise As New TableDrillDivisionExercise(MyValuesTables(n))
        tableDrillExercise.CalculateSolution()
        tableDrillExercise.ExerciseIndex = n
        Items.Add(tableDrillExercise)
      Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

      If (writer Is Nothing) Then
        Throw New ArgumentNullException("writer")
      End If

      ' The order here is General, Dividend, Divisor, the base content, then the Exercises list.
      ' ReadElement expects the same order.
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
      XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
      writer = MyBase.WriteElement(writer)
      writer.WriteStartElement("Exercises", "http://www.zallalor.com")
      ' For Each casts every item to TableDrillDivisionExercise, so Items must hold only that type
      ' when saving.
      For Each item As TableDrillDivisionExercise In Items
        writer = item.WriteXml(writer)
      Next
      writer.WriteEndElement() 'End exercises element

      writer.WriteEndElement() 'End main node

      Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
      Try
        If (writer Is Nothing) Then
          Throw New ArgumentNullException("writer")
        End If

        ' Writes the same settings as WriteElement but no exercises. An InvalidOperationException
        ' is handed to Handle, and the writer is returned as far as it got.
        writer.WriteStartElement("Options", "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        writer.WriteEndElement() 'options

        Return writer

      Catch exception As InvalidOperationException
        Handle(exception)
        Return writer
      End Try
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

      ' A missing iterator is ignored here, while the write methods throw on a null writer.
      If (iterator Is Nothing) Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General")
      XmlUtilities.ReadProperties(iterator, Dividend, "Dividend")
      XmlUtilities.ReadProperties(iterator, Divisor, "Divisor")
      MyBase.ReadElement(iterator)

      ' The search includes the current node itself. The first Exercises element found holds one
      ' child per saved exercise.
      Dim hintsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
      hintsIterator.MoveNext()
      Dim nodeIterator As XPathNodeIterator = hintsIterator.Current.SelectChildren(XPathNodeType.Element)

      If Not (nodeIterator.Count > 0) Then
        Exit Sub
      End If
      ' Each exercise element, as WriteXml lays it out, has the values table as its first child
      ' and the hints as its second. Both are appended to the existing collections.
      While nodeIterator.MoveNext()
        Dim itemIterator As XPathNodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
        itemIterator.MoveNext()

        'Now read the ValuesTable data
        Dim valuesTableIterator As XPathNodeIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
        Dim valuesTable As New ValuesTable
        valuesTable.ReadDataFromXml(valuesTableIterator)
        MyValuesTables.Add(valuesTable)

        itemIterator.MoveNext()

        'Read hints
        Dim ht As XPathNodeIterator = itemIterator.Current.SelectChildren(XPathNodeType.Element)
        Dim myHints As New Hints
        myHints.ReadDataFromXml(ht)
        MyHintsCollections.Add(myHints)
      End While
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

      If (iterator Is Nothing) Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General")
      XmlUtilities.ReadProperties(iterator, Dividend, "Dividend")
      XmlUtilities.ReadProperties(iterator, Divisor, "Divisor")
      MyBase.ReadOptions(iterator)

    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
      If (Not item Is Nothing) Then
        ' Only exercise items are edited. Any other item, or an edit that returns False, reaches
        ' the end of the function and returns the default False.
        If (item.ItemType = ItemTypeEnumeration.Exercise) Then
          Dim exercise As TableDrillDivisionExercise = DirectCast(item, TableDrillDivisionExercise)
          If (exercise.Edit()) Then
            Return True
          End If
        End If
      End If
    End Function

    Public Overrides Function Clone() As Object
      ' MemberwiseClone shares Dividend and Divisor with the original, so each is replaced by its
      ' own copy before the result goes through the one-argument Clone overload.
      Dim newTableDrillDivision As TableDrillDivision = DirectCast(Me.MemberwiseClone(), TableDrillDivision)
      newTableDrillDivision.Dividend = DirectCast(Me.Dividend.Clone(), TableDrillDivisionDividend)
      newTableDrillDivision.Divisor = DirectCast(Me.Divisor.Clone(), TableDrillDivisionDivisor)
      newTableDrillDivision = DirectCast(Clone(newTableDrillDivision), TableDrillDivision)
      Return newTableDrillDivision
    End Function

  End Class
